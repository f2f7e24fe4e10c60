' Holds the metadata of one InfoObject for the selector: its fixed technical name, texts,
' attributes, hierarchies, the operators allowed per presentation format, and many behaviour flags
' and read modes. The constructor sets the technical name, which is also the collection key and
' never changes afterwards, and it creates the attribute, text, hierarchy and operator containers;
' every other member keeps its default until assigned. FillOperators and FillTextTypes turn
' deserialized metadata into the operator table and the allowed text types. GetAllowedOperators,
' SupportsSelectionOperators and AllowedSelectionFormats then read that table. Most remaining
' members only store and return a value, without validation or cross-checks.
Imports com.sap.bi.et.selector.xbase

Friend Class SelInfoObject
  Inherits SelCollectionEntryBase
  Implements ISelInfoObject

#Region "Member variables"

  ''' <summary>
  ''' Starts at Default, unlike pReadMode and the two query read modes, which are not initialized
  ''' and so take the zero value of SELTReadMode until assigned.
  ''' </summary>
  Private pUserSetReadMode As SELTReadMode = SELTReadMode.Default
  Private pUserSetPresType As SELTPresentation = SELTPresentation.Default
  Private pTechName As String
  Private pAttributes As SelAttributes
  Private pTextObject As SelTextObject
  Private pHierarchies As SelHierarchies
  ''' <summary>
  ''' Maps a SELTPresFormat to the SelAllowedOperators for that format. A format counts as supported
  ''' exactly when it is a key here, and FillOperators rebuilds the whole table.
  ''' </summary>
  Private pAllowedOperators As Hashtable
  Private pAllowDisplaySettings As Boolean
  Private pAllowFavourites As Boolean
  Private pAllowHistory As Boolean
  Private pAllowDirectInput As Boolean
  Private pSelectionConditions As ISelSelectionConditions
  Private pValues As SelSelectionValues
  Private pCharVariableValues As ISelVariables
  Private pUseConcatenatedValue As Boolean
  Private pInfoProviderName As String
  ''' <summary>
  ''' Assigned only by FillTextTypes, because the AllowedTextTypes property has no setter.
  ''' </summary>
  Private pAllowedTextTypes As SelAllowedTextTypes
  Private pVisible As Boolean
  Private pPosition As Integer
  Private pMaxRows As Integer
  Private pAllowExcludeOption As Boolean
  Private pPresentationType As SELTPresentation
  Private pTextType As SELTTextType
  Private pRole As String
  Private pAllowRestrictions As Boolean
  Private pAllowVariables As Boolean
  Private pAllowValues As Boolean
  Private pAllowValueHelp As Boolean
  Private pMetaDataLoaded As Boolean
  Private pDisplayType As SELTDisplayType
  Private pValueMultiplicity As SELTMultiplicity
  Private pHierMultiplicity As SELTMultiplicity
  Private pRangeMultiplicity As SELTMultiplicity
  Private pReadMode As SELTReadMode
  Private pQueryDesignTimeReadMode As SELTReadMode
  Private pQueryRuntimeReadMode As SELTReadMode
  ''' <summary>
  ''' AllowedReadModes hands this array out and takes it in by reference. Changing an element
  ''' through either side therefore changes what the other side sees.
  ''' </summary>
  Private pAllowedReadModes As SELTReadMode()
  Private pStartMode As SELTStartMode
  Private pAllowTrex As Boolean
  Private pSessionHandle As String
  Private pIsHierarchyActive As Boolean
  Private pPresentationHierarchy As ISelHierarchy
  Private pVHParameters As SelVHParameters
  Private pVariableType As SELTVariableType
  Private pVariableEditor As ISelVariableEditor
  Private pAllowHierarchies As Boolean
  Private pIsTempHierJoinAllowed As Boolean
  Private pAllowVariableOffset As Boolean
  Private pIsStructureTimeDependent As Boolean
  Private pIsTimeDependent As Boolean
  Private pIsVersionDependent As Boolean
  Private pCompoundCharacteristic As Boolean
  Private pShowOnlyAuthorizedValues As Boolean
  Private pBaseCharName As String
  Private pAllowLowerCase As Boolean
  Private pUserEntryInInternalFormat As Boolean
  Private pAllowTextSearch As Boolean
  Private pIsInVariableScreen As Boolean
  Private pActiveHierarchy As ISelHierarchy
  Private pAllowOnlyHierarchies As Boolean
  Private pAllowHierarchyVariables As Boolean
  Private pAllowVariableMaintenance As Boolean
  Private pDataType As String

#End Region

#Region "Konstruktors / Destructor"

  ''' <summary>
  ''' Only the technical name comes from the caller. The four containers are created here so the
  ''' members that read them work right away, while values, selection conditions, variables and
  ''' allowed text types stay Nothing until assigned or filled.
  ''' </summary>
  Friend Sub New(ByVal iTechname As String)
    pTechName = iTechname
    pAttributes = New SelAttributes("")
    ' Assigned through the Friend property. DisplayText, LongText, MediumText and ShortText all
    ' dereference TextObject, so it must not later be set to Nothing.
    Me.TextObject = New SelTextObject
    pHierarchies = New SelHierarchies("dummy")
    pAllowedOperators = New Hashtable
  End Sub

#End Region

#Region "Friend Member und Properties"

  Friend Property TextObject() As SelTextObject
    Get
      Return pTextObject
    End Get
    Set(ByVal Value As SelTextObject)
      ' Replaces the text object as a whole, so texts set earlier through LongText, MediumText or
      ' ShortText are not carried over.
      pTextObject = Value
    End Set
  End Property

  Friend Property AllowSettings() As Boolean Implements ISelInfoObject.AllowSettings
    Get
      ' Alias for the display-settings flag; it implements ISelInfoObject.AllowSettings.
      Return pAllowDisplaySettings
    End Get
    Set(ByVal iAllowDisplaySettings As Boolean)
      pAllowDisplaySettings = iAllowDisplaySettings
    End Set
  End Property

#End Region

#Region "ISelInfoObject Implementation"

  Public Property AllowFavourites() As Boolean Implements ISelInfoObject.AllowFavourites
    Get
      Return pAllowFavourites
    End Get
    Set(ByVal Value As Boolean)
      pAllowFavourites = Value
    End Set
  End Property


  Public Property AllowHistory() As Boolean Implements ISelInfoObject.AllowHistory
    Get
      Return pAllowHistory
    End Get
    Set(ByVal Value As Boolean)
      pAllowHistory = Value
    End Set
  End Property


  Public Property AllowDirectInput() As Boolean Implements ISelInfoObject.AllowDirectInput
    Get
      Return pAllowDirectInput
    End Get
    Set(ByVal Value As Boolean)
      pAllowDirectInput = Value
    End Set
  End Property


  ' Selection Conditions of the InfoObject
  Public Property SelectionConditions() As ISelSelectionConditions Implements ISelInfoObject.SelectionConditions
    Get
      Return pSelectionConditions
    End Get
    Set(ByVal Value As ISelSelectionConditions)
      pSelectionConditions = Value
    End Set
  End Property

  ' List of values of the IO
  Friend Property Values() As ISelSelectionValues
    Get
      Return pValues
    End Get
    Set(ByVal Value As ISelSelectionValues)
      ' The cast means any ISelSelectionValues implementation other than SelSelectionValues raises
      ' InvalidCastException, while Nothing passes through and clears the list.
      pValues = CType(Value, SelSelectionValues)
    End Set
  End Property

  ' List of Variable values of the IO
  Friend Property CharVariableValues() As ISelVariables
    Get
      Return pCharVariableValues
    End Get
    Set(ByVal Value As ISelVariables)
      pCharVariableValues = Value
    End Set
  End Property

  ' Key is technical name of info object
  Protected Overrides ReadOnly Property _Key() As String
    Get
      ' The technical name fixed in the constructor is the key, and TechName reads it through
      ' here. No member assigns pTechName after construction.
      Return pTechName
    End Get
  End Property

  ''' <summary> Returns the UseConcatenatedValue property of the selection force's InfoObject</summary>
  Friend Property UseConcatenatedValue() As Boolean
    Get
      Return pUseConcatenatedValue
    End Get
    Set(ByVal Value As Boolean)
      pUseConcatenatedValue = Value
    End Set
  End Property

  Public Property InfoProviderName() As String Implements ISelInfoObject.InfoProviderName
    Get
      Return pInfoProviderName
    End Get
    Set(ByVal Value As String)
      pInfoProviderName = Value
    End Set
  End Property

  Public ReadOnly Property DisplayText() As String Implements ISelInfoObject.DisplayText
    Get
      ' Computed on each read by asking the current text object for its longest available text, so
      ' the result follows later changes to LongText, MediumText or ShortText.
      Return TextObject.GetLongestAvailableText()
    End Get
  End Property

  Public ReadOnly Property Hierarchies() As ISelHierarchies Implements ISelInfoObject.Hierarchies
    Get
      Return pHierarchies
    End Get
  End Property

  Public ReadOnly Property Attributes() As com.sap.bi.et.selector.api.ISelAttributes Implements com.sap.bi.et.selector.api.ISelInfoObject.Attributes
    Get
      Return pAttributes
    End Get
  End Property


  Public ReadOnly Property AllowedTextTypes() As SelAllowedTextTypes Implements ISelInfoObject.AllowedTextTypes
    Get
      Return pAllowedTextTypes
    End Get
  End Property


  Public Property Visible() As Boolean Implements ISelInfoObject.Visible
    Get
      Return pVisible
    End Get
    Set(ByVal Value As Boolean)
      pVisible = Value
    End Set
  End Property


  Public Property Position() As Integer Implements ISelInfoObject.Position
    Get
      Return pPosition
    End Get
    Set(ByVal Value As Integer)
      pPosition = Value
    End Set
  End Property


  Public Property MaxRows() As Integer Implements ISelInfoObject.MaxRows
    Get
      Return pMaxRows
    End Get
    Set(ByVal Value As Integer)
      pMaxRows = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the live key collection of the operator table, so it reflects later FillOperators
  ''' calls. Its enumeration order follows the hashtable, not the order in which FillOperators adds
  ''' the formats.
  ''' </summary>
  Public ReadOnly Property AllowedSelectionFormats() As System.Collections.ICollection Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowedSelectionFormats
    Get
      Return pAllowedOperators.Keys
    End Get
  End Property

  ''' <summary>
  ''' Starts from an object built with nine False arguments, and returns that object for any format
  ''' not in the table. For a supported format it returns the stored entry instead. For example,
  ''' after FillOperators marks only InternalFormat with "X", SELTPresFormat.External yields the
  ''' all-False object while SELTPresFormat.Internal yields the converted operators.
  ''' </summary>
  Public Function GetAllowedOperators(ByVal iFormat As SELTPresFormat) As SelAllowedOperators Implements com.sap.bi.et.selector.api.ISelInfoObject.GetAllowedOperators
    Dim lAllowedOpts As New SelAllowedOperators(False, False, False, False, False, False, False, False, False)
    If SupportsSelectionOperators(iFormat) Then
      Dim lAllowedOperators As Object
      lAllowedOperators = pAllowedOperators.Item(iFormat)
      ' An entry can be Nothing only if SELConvert.ToAllowedOperators returned Nothing. The
      ' parameterless constructor then supplies its own defaults, which need not match the
      ' all-False object above.
      If lAllowedOperators Is Nothing Then
        lAllowedOpts = New SelAllowedOperators()
      Else
        lAllowedOpts = CType(lAllowedOperators, SelAllowedOperators)
      End If
    End If
    Return lAllowedOpts
  End Function

  Public Function SupportsSelectionOperators(ByVal iFormat As SELTPresFormat) As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.SupportsSelectionOperators
    ' Only key membership decides support, and the stored operators are not inspected. A format
    ' whose converted set allows nothing still counts as supported.
    Return pAllowedOperators.ContainsKey(iFormat)
  End Function

  Public Property AllowExcludeOption() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowExcludeOption
    Get
      Return pAllowExcludeOption
    End Get
    Set(ByVal iValue As Boolean)
      pAllowExcludeOption = iValue
    End Set
  End Property

  Public Property PresentationType() As SELTPresentation Implements com.sap.bi.et.selector.api.ISelInfoObject.PresentationType
    Get
      Return pPresentationType
    End Get
    Set(ByVal Value As SELTPresentation)
      pPresentationType = Value
    End Set
  End Property

  Public ReadOnly Property TechName() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.TechName
    Get
      Return _Key
    End Get
  End Property

  Public Property TextType() As SELTTextType Implements com.sap.bi.et.selector.api.ISelInfoObject.TextType
    Get
      Return pTextType
    End Get
    Set(ByVal Value As SELTTextType)
      pTextType = Value
    End Set
  End Property

  Public Property Role() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.Role
    Get
      Return pRole
    End Get
    Set(ByVal Value As String)
      pRole = Value
    End Set
  End Property

  ''' <summary>
  ''' Casts to the concrete SelAttribute, so other ISelAttribute implementations raise
  ''' InvalidCastException. The result is True only when Count grew, so an Add that leaves the count
  ''' unchanged reports False instead of failing here.
  ''' </summary>
  Public Function AddAttribute(ByVal iAttribute As ISelAttribute) As Boolean Implements ISelInfoObject.AddAttribute
    Dim lCount As Integer = pAttributes.Count
    pAttributes.Add(CType(iAttribute, SelAttribute))
    Return pAttributes.Count > lCount
  End Function

  ''' <summary>
  ''' Same pattern as AddAttribute: it requires a SelHierarchy and reports success by comparing
  ''' Count before and after the Add.
  ''' </summary>
  Public Function AddHierarchy(ByVal iHierarchy As ISelHierarchy) As Boolean Implements ISelInfoObject.AddHierarchy
    Dim lCount As Integer = pHierarchies.Count
    pHierarchies.Add(CType(iHierarchy, SelHierarchy))
    Return pHierarchies.Count > lCount
  End Function

  Public Property AllowRestrictions() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowRestrictions
    Get
      Return pAllowRestrictions
    End Get
    Set(ByVal Value As Boolean)
      pAllowRestrictions = Value
    End Set
  End Property

  Public Property AllowVariables() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowVariables
    Get
      Return pAllowVariables
    End Get
    Set(ByVal Value As Boolean)
      pAllowVariables = Value
    End Set
  End Property

  Public Property AllowValues() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowValues
    Get
      Return pAllowValues
    End Get
    Set(ByVal Value As Boolean)
      pAllowValues = Value
    End Set
  End Property

  Public Property AllowValueHelp() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowValueHelp
    Get
      Return pAllowValueHelp
    End Get
    Set(ByVal Value As Boolean)
      pAllowValueHelp = Value
    End Set
  End Property

  ''' <summary>Returns True if metadata was loaded for that Info Object already.</summary>
  Public Property MetaDataLoaded() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.MetaDataLoaded
    Get
      ' Only stored here. Nothing in this class sets it, FillOperators and FillTextTypes included,
      ' so the code that loads the metadata must set it itself.
      Return pMetaDataLoaded
    End Get
    Set(ByVal Value As Boolean)
      pMetaDataLoaded = Value
    End Set
  End Property

  Public Function CreateAttribute() As ISelAttribute Implements com.sap.bi.et.selector.api.ISelInfoObject.CreateAttribute
    ' Returns a detached attribute with an empty key; it becomes part of this object only when
    ' passed to AddAttribute.
    Return New SelAttribute(String.Empty)
  End Function

  Public Function CreateHierarchy() As ISelHierarchy Implements com.sap.bi.et.selector.api.ISelInfoObject.CreateHierarchy
    ' Passes Nothing for all three arguments to the hierarchy collection's factory, which decides
    ' the new hierarchy's initial state.
    Return pHierarchies.CreateHierarchy(Nothing, Nothing, Nothing)
  End Function

  Public Property DisplayType() As SELTDisplayType Implements com.sap.bi.et.selector.api.ISelInfoObject.DisplayType
    Get
      Return pDisplayType
    End Get
    Set(ByVal Value As SELTDisplayType)
      pDisplayType = Value
    End Set
  End Property

  Public Property ValueMultiplicity() As SELTMultiplicity Implements com.sap.bi.et.selector.api.ISelInfoObject.ValueMultiplicity
    Get
      Return pValueMultiplicity
    End Get
    Set(ByVal Value As SELTMultiplicity)
      pValueMultiplicity = Value
    End Set
  End Property

  Public Property HierMultiplicity() As SELTMultiplicity Implements com.sap.bi.et.selector.api.ISelInfoObject.HierMultiplicity
    Get
      Return pHierMultiplicity
    End Get
    Set(ByVal Value As SELTMultiplicity)
      pHierMultiplicity = Value
    End Set
  End Property

  Public Property RangeMultiplicity() As SELTMultiplicity Implements com.sap.bi.et.selector.api.ISelInfoObject.RangeMultiplicity
    Get
      Return pRangeMultiplicity
    End Get
    Set(ByVal Value As SELTMultiplicity)
      pRangeMultiplicity = Value
    End Set
  End Property

  ''' <summary>
  ''' ReadMode, QueryDesignTimeReadMode, QueryRunTimeReadMode and UserSetReadMode are independent
  ''' fields. Nothing here derives one from another or checks any of them against AllowedReadModes.
  ''' </summary>
  Public Property ReadMode() As SELTReadMode Implements com.sap.bi.et.selector.api.ISelInfoObject.ReadMode
    Get
      Return pReadMode
    End Get
    Set(ByVal Value As SELTReadMode)
      pReadMode = Value
    End Set
  End Property

  Public Property QueryDesignTimeReadMode() As SELTReadMode Implements com.sap.bi.et.selector.api.ISelInfoObject.QueryDesignTimeReadMode
    Get
      Return pQueryDesignTimeReadMode
    End Get
    Set(ByVal Value As SELTReadMode)
      pQueryDesignTimeReadMode = Value
    End Set
  End Property

  Public Property QueryRunTimeReadMode() As SELTReadMode Implements com.sap.bi.et.selector.api.ISelInfoObject.QueryRunTimeReadMode
    Get
      Return pQueryRuntimeReadMode
    End Get
    Set(ByVal Value As SELTReadMode)
      pQueryRuntimeReadMode = Value
    End Set
  End Property

  Public Property AllowedReadModes() As SELTReadMode() Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowedReadModes
    Get
      Return pAllowedReadModes
    End Get
    Set(ByVal Value As SELTReadMode())
      pAllowedReadModes = Value
    End Set
  End Property

  Public Property LongText() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.LongText
    Get
      ' LongText, MediumText and ShortText go straight to the current TextObject, which
      ' DisplayText also reads.
      Return TextObject.LongText
    End Get
    Set(ByVal Value As String)
      TextObject.LongText = Value
    End Set
  End Property

  Public Property MediumText() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.MediumText
    Get
      Return TextObject.MediumText
    End Get
    Set(ByVal Value As String)
      TextObject.MediumText = Value
    End Set
  End Property

  Public Property ShortText() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.ShortText
    Get
      Return TextObject.ShortText
    End Get
    Set(ByVal Value As String)
      TextObject.ShortText = Value
    End Set
  End Property

  Public Property StartMode() As SELTStartMode Implements com.sap.bi.et.selector.api.ISelInfoObject.StartMode
    Get
      Return pStartMode
    End Get
    Set(ByVal Value As SELTStartMode)
      pStartMode = Value
    End Set
  End Property

  Public Property AllowTrex() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowTrex
    Get
      Return pAllowTrex
    End Get
    Set(ByVal Value As Boolean)
      pAllowTrex = Value
    End Set
  End Property

  Public Property SessionHandle() As String Implements com.sap.bi.et.selector.api.ISelInfoObject.SessionHandle
    Get
      Return pSessionHandle
    End Get
    Set(ByVal Value As String)
      pSessionHandle = Value
    End Set
  End Property

  ''' <summary>
  ''' IsHierarchyActive, ActiveHierarchy and PresentationHierarchy are stored separately. They are
  ''' not checked against each other or against the Hierarchies collection.
  ''' </summary>
  Public Property IsHierarchyActive() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.IsHierarchyActive
    Get
      Return pIsHierarchyActive
    End Get
    Set(ByVal Value As Boolean)
      pIsHierarchyActive = Value
    End Set
  End Property

  Public Property PresentationHierarchy() As ISelHierarchy Implements com.sap.bi.et.selector.api.ISelInfoObject.PresentationHierarchy
    Get
      Return pPresentationHierarchy
    End Get
    Set(ByVal Value As ISelHierarchy)
      pPresentationHierarchy = Value
    End Set
  End Property

  Public Property VHParameters() As SelVHParameters Implements com.sap.bi.et.selector.api.ISelInfoObject.VHParameters
    Get
      Return pVHParameters
    End Get
    Set(ByVal Value As SelVHParameters)
      pVHParameters = Value
    End Set
  End Property

  Public Property VariableType() As SELTVariableType Implements ISelInfoObject.VariableType
    Get
      Return pVariableType
    End Get
    Set(ByVal Value As SELTVariableType)
      pVariableType = Value
    End Set
  End Property

  Public ReadOnly Property IsDate() As Boolean Implements ISelInfoObject.IsDate
    Get
      ' Derived on each read from BaseCharName, so it follows later changes to that name. For
      ' example, "0CALDAY" or "0DATE" gives True, and any other name gives False, as does Nothing,
      ' because Visual Basic string comparison treats Nothing as an empty string.
      Return BaseCharName = "0DATE" OrElse BaseCharName = "0CALDAY"
    End Get
  End Property

  Public ReadOnly Property IsVersion() As Boolean Implements ISelInfoObject.IsVersion
    Get
      ' Derived the same way as IsDate; only the exact name "0HIER_VERS" gives True.
      Return BaseCharName = "0HIER_VERS"
    End Get
  End Property

  Public Property VariableEditor() As ISelVariableEditor Implements com.sap.bi.et.selector.api.ISelInfoObject.VariableEditor
    Get
      Return pVariableEditor
    End Get
    Set(ByVal Value As ISelVariableEditor)
      pVariableEditor = Value
    End Set
  End Property

  Public Property AllowHierarchies() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowHierarchies
    Get
      Return pAllowHierarchies
    End Get
    Set(ByVal Value As Boolean)
      pAllowHierarchies = Value
    End Set
  End Property

  Public Property IsTempHierJoinAllowed() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.IsTempHierJoinAllowed
    Get
      Return pIsTempHierJoinAllowed
    End Get
    Set(ByVal Value As Boolean)
      pIsTempHierJoinAllowed = Value
    End Set
  End Property

  Public Property AllowVariableOffset() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.AllowVariableOffset
    Get
      Return pAllowVariableOffset
    End Get
    Set(ByVal Value As Boolean)
      pAllowVariableOffset = Value
    End Set
  End Property

  Public Property IsStructureTimeDependent() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.IsStructureTimeDependent
    Get
      Return pIsStructureTimeDependent
    End Get
    Set(ByVal Value As Boolean)
      pIsStructureTimeDependent = Value
    End Set
  End Property

  Public Property IsTimeDependent() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.IsTimeDependent
    Get
      Return pIsTimeDependent
    End Get
    Set(ByVal Value As Boolean)
      pIsTimeDependent = Value
    End Set
  End Property

  Public Property IsVersionDependent() As Boolean Implements com.sap.bi.et.selector.api.ISelInfoObject.IsVersionDependent
    Get
      Return pIsVersionDependent
    End Get
    Set(ByVal Value As Boolean)
      pIsVersionDependent = Value
    End Set
  End Property

  ''' <summary>
  ''' Explicit interface implementation that forwards to the Friend UseConcatenatedValue, so
  ''' interface callers and code in this assembly share one field.
  ''' </summary>
  Private Property ISelInfoObject_UseConcatenatedValue() As Boolean Implements ISelInfoObject.UseConcatenatedValue
    Get
      Return UseConcatenatedValue
    End Get
    Set(ByVal Value As Boolean)
      UseConcatenatedValue = Value
    End Set
  End Property

  Public Property IsCompoundCharacteristic() As Boolean Implements ISelInfoObject.IsCompoundCharacteristic
    Get
      Return pCompoundCharacteristic
    End Get
    Set(ByVal Value As Boolean)
      pCompoundCharacteristic = Value
    End Set
  End Property

  Public Property UserSetReadMode() As SELTReadMode Implements ISelInfoObject.UserSetReadMode
    Get
      Return pUserSetReadMode
    End Get
    Set(ByVal Value As SELTReadMode)
      pUserSetReadMode = Value
    End Set
  End Property

  ''' <summary>
  ''' Kept apart from PresentationType and starts at Default; nothing here merges the two.
  ''' </summary>
  Public Property UserSetPresentationType() As SELTPresentation Implements ISelInfoObject.UserSetPresentationType
    Get
      Return pUserSetPresType
    End Get
    Set(ByVal Value As SELTPresentation)
      pUserSetPresType = Value
    End Set
  End Property

  Public Property ShowOnlyAuthorizedValues() As Boolean Implements ISelInfoObject.ShowOnlyAuthorizedValues
    Get
      Return pShowOnlyAuthorizedValues
    End Get
    Set(ByVal Value As Boolean)
      pShowOnlyAuthorizedValues = Value
    End Set
  End Property

  ''' <summary>
  ''' Setting this changes IsDate and IsVersion, which are computed from it.
  ''' </summary>
  Public Property BaseCharName() As String Implements ISelInfoObject.BaseCharName
    Get
      Return pBaseCharName
    End Get
    Set(ByVal Value As String)
      pBaseCharName = Value
    End Set
  End Property

  Public Property AllowLowerCase() As Boolean Implements ISelInfoObject.AllowLowerCase
    Get
      Return pAllowLowerCase
    End Get
    Set(ByVal Value As Boolean)
      pAllowLowerCase = Value
    End Set
  End Property

  Public Property UserEntryInInternalFormat() As Boolean Implements ISelInfoObject.UserEntryInInternalFormat
    Get
      Return pUserEntryInInternalFormat
    End Get
    Set(ByVal Value As Boolean)
      pUserEntryInInternalFormat = Value
    End Set
  End Property

  Public Property AllowTextSearch() As Boolean Implements ISelInfoObject.AllowTextSearch
    Get
      Return pAllowTextSearch
    End Get
    Set(ByVal Value As Boolean)
      pAllowTextSearch = Value
    End Set
  End Property

  ''' <summary>
  ''' Clears the table first, then adds one entry for each presentation format whose metadata has
  ''' SUPPORTS_SELECTION equal to "X", converting that format's SupportedSelOpts. Formats not marked
  ''' get no entry and count as unsupported. Each of the seven formats maps to its own key, so
  ''' Hashtable.Add meets no duplicate after the Clear.
  ''' </summary>
  Friend Sub FillOperators(ByVal iDeSer_Attr As BExSelectorDeSer_MetaData)
    Try
      Dim lOperators() As String
      pAllowedOperators.Clear()
      If iDeSer_Attr.ExternalFormat.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.ExternalFormat.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.External, SELConvert.ToAllowedOperators(lOperators))
      End If

      If iDeSer_Attr.ExternalNCFormat.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.ExternalNCFormat.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.NC_External, SELConvert.ToAllowedOperators(lOperators))
      End If

      If iDeSer_Attr.InternalFormat.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.InternalFormat.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.Internal, SELConvert.ToAllowedOperators(lOperators))
      End If


      If iDeSer_Attr.InternalNCFormat.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.InternalNCFormat.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.NC_Internal, SELConvert.ToAllowedOperators(lOperators))
      End If


      If iDeSer_Attr.ShortText.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.ShortText.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.ShortText, SELConvert.ToAllowedOperators(lOperators))
      End If

      If iDeSer_Attr.MediumText.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.MediumText.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.MediumText, SELConvert.ToAllowedOperators(lOperators))
      End If

      If iDeSer_Attr.LongText.SUPPORTS_SELECTION = "X" Then
        lOperators = iDeSer_Attr.LongText.SupportedSelOpts
        pAllowedOperators.Add(SELTPresFormat.LongText, SELConvert.ToAllowedOperators(lOperators))
      End If
    Catch ex As Exception
      ' Any failure is rethrown as a SelSelectorException that wraps the original, for example a
      ' NullReferenceException when a format section is Nothing. Formats added before the failure
      ' stay in the table, because it was cleared first.
      Throw New SelSelectorException(ex)
    End Try

  End Sub

  ''' <summary>
  ''' Builds a fresh SelAllowedTextTypes, sets the long, medium and short flags only where
  ''' SUPPORTS_RETURN is "X", and then replaces the stored object, so flags from an earlier call
  ''' never survive. Unlike FillOperators it does not wrap exceptions, so errors reach the caller
  ''' unchanged.
  ''' </summary>
  Friend Sub FillTextTypes(ByVal iDeSer_Attr As BExSelectorDeSer_MetaData)
    Dim lAllowedTextTypes As New SelAllowedTextTypes
    If iDeSer_Attr.LongText.SUPPORTS_RETURN = "X" Then
      lAllowedTextTypes.LongText = True
    End If
    If iDeSer_Attr.MediumText.SUPPORTS_RETURN = "X" Then
      lAllowedTextTypes.MediumText = True
    End If
    If iDeSer_Attr.ShortText.SUPPORTS_RETURN = "X" Then
      lAllowedTextTypes.ShortText = True
    End If
    pAllowedTextTypes = lAllowedTextTypes
  End Sub

  Public Property IsInVariableScreen() As Boolean Implements ISelInfoObject.IsInVariableScreen
    Get
      Return pIsInVariableScreen
    End Get
    Set(ByVal Value As Boolean)
      pIsInVariableScreen = Value
    End Set
  End Property

  Public Property ActiveHierarchy() As ISelHierarchy Implements ISelInfoObject.ActiveHierarchy
    Get
      Return pActiveHierarchy
    End Get
    Set(ByVal Value As ISelHierarchy)
      pActiveHierarchy = Value
    End Set
  End Property

  ''' <summary>
  ''' Stored without any check against AllowHierarchies; the two flags are independent here.
  ''' </summary>
  Public Property AllowOnlyHierarchies() As Boolean Implements ISelInfoObject.AllowOnlyHierarchies
    Get
      Return pAllowOnlyHierarchies
    End Get
    Set(ByVal Value As Boolean)
      pAllowOnlyHierarchies = Value
    End Set
  End Property

  Public Property AllowHierarchyVariables() As Boolean Implements ISelInfoObject.AllowHierarchyVariables
    Get
      Return pAllowHierarchyVariables
    End Get
    Set(ByVal Value As Boolean)
      pAllowHierarchyVariables = Value
    End Set
  End Property

  Public Property AllowVariableMaintenance() As Boolean Implements ISelInfoObject.AllowVariableMaintenance
    Get
      Return pAllowVariableMaintenance
    End Get
    Set(ByVal Value As Boolean)
      pAllowVariableMaintenance = Value
    End Set
  End Property

  ''' <summary>
  ''' Stored as a plain string; nothing in this class interprets it.
  ''' </summary>
  Public Property DataType() As String Implements ISelInfoObject.DataType
    Get
      Return pDataType
    End Get
    Set(ByVal Value As String)
      pDataType = Value
    End Set
  End Property

#End Region


End Class
