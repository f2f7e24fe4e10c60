' Holds the entry objects the selector works with. SelAttribute keeps display and selection
' settings for one attribute, and fills a per-format operator table and its allowed text types
' from a deserialized metadata record. SelHierarchy and SelHierNodeValue carry hierarchy and node
' data. Each entry type overrides _Key from SelCollectionEntryBase to supply its collection key,
' and keeps its short, medium and long texts in a SelTextObject created in its constructor, taking
' DisplayText from GetLongestAvailableText. SelHierSelectionCondition adds tree-search options to
' a selection condition, and SelHierSelectionConditions wraps the base collection with strongly
' typed members and the ISelHierSelectionConditions members.
Option Explicit On
Option Strict On
#Region "Core classes"
''' <summary>
''' One attribute of the selector, keyed by the technical name given to the constructor. Its
''' selection formats and text types stay empty or False until FillOperators and FillTextTypes are
''' called with a metadata record.
''' </summary>
Class SelAttribute
    Inherits SelCollectionEntryBase
    Implements ISelAttribute

#Region " Private data "
    Private pTechName As String
    Private pTextObject As SelTextObject
    Private pVisible As Boolean
    Private pPosition As Int32
    Private pAllowedExcludeOption As Boolean
    Private pPresentationType As SELTPresentation
    Private pTextType As SELTTextType
    Private pAllowValues As Boolean
    Private pAllowValueHelp As Boolean
    ''' <summary>
    ''' Maps an SELTPresFormat to its SelAllowedOperators. A format is present as a key only when
    ''' its metadata section had SUPPORTS_SELECTION = "X", so the key set also lists the selectable
    ''' formats.
    ''' </summary>
    Private pAllowedOperators As Hashtable
    ''' <summary>
    ''' A value-type structure, so before FillTextTypes runs, all of its flags are False.
    ''' </summary>
    Private pAllowedTextTypes As SelAllowedTextTypes
    Private pMetaDataLoaded As Boolean
    ''' <summary>
    ''' Stored separately from pPresentationType; nothing in this class copies one into the other.
    ''' </summary>
    Private pUserSetPresType As SELTPresentation
    Private pRole As String
#End Region

    ''' <summary>
    ''' The technical name cannot be changed later, because TechName has no setter and _Key reads
    ''' this field. The text object and the empty operator table are created here so that the text
    ''' properties and GetAllowedOperators work before any metadata is loaded; until then, every
    ''' format reports no operators.
    ''' </summary>
    Friend Sub New(ByVal iTechName As String)
        Me.pTechName = iTechName
        Me.pTextObject = New SelTextObject
        pAllowedOperators = New Hashtable
    End Sub

#Region "Interface property messengers"
    Friend Property TextObject() As SelTextObject
        Get
            Return pTextObject
        End Get
        Set(ByVal iValue As SelTextObject)
            pTextObject = iValue
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Collections of attributes are keyed by the plain technical name, and TechName returns this
    ''' same value.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return Me.pTechName
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the operator table from the metadata, one optional entry per format section
    ''' (external, external NC, internal, internal NC, short, medium, long text). Clear must come
    ''' first, because Hashtable.Add throws on a duplicate key, so a second call without it would
    ''' fail at the first format already present. Any exception, including one from a missing
    ''' section or from the conversion, is rethrown wrapped in SelSelectorException; a failure
    ''' part-way leaves only the formats handled before it.
    ''' </summary>
    Friend Sub FillOperators(ByVal iDeSer_Attr As BExSelectorDeSer_MetaData)
        Try
            ''''''''''''''''''''''''''''''''''''''''
            ' start with default operators 
            ''''''''''''''''''''''''''''''''''''''''
            Me.pAllowedOperators.Clear()
            ' external
            Dim lAllowedOperatorsString() As String
            ' Only an exact "X" counts. Any other value, empty or lowercase, leaves the format
            ' out. For example, External = "X" and Internal = "" gives keys {External}, so
            ' SupportsSelectionOperators(Internal) returns False.
            If iDeSer_Attr.ExternalFormat.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.ExternalFormat.SupportedSelOpts
                ' The key is the boxed enum value. Lookups with the same SELTPresFormat value find
                ' it, because boxed enums compare by value.
                pAllowedOperators.Add(SELTPresFormat.External, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' external nc
            If iDeSer_Attr.ExternalNCFormat.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.ExternalNCFormat.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.NC_External, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' internal
            If iDeSer_Attr.InternalFormat.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.InternalFormat.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.Internal, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' internal nc
            If iDeSer_Attr.InternalNCFormat.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.InternalNCFormat.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.NC_Internal, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' short text
            If iDeSer_Attr.ShortText.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.ShortText.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.ShortText, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' medium text
            If iDeSer_Attr.MediumText.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.MediumText.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.MediumText, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
            ' long text
            If iDeSer_Attr.LongText.SUPPORTS_SELECTION = "X" Then
                lAllowedOperatorsString = iDeSer_Attr.LongText.SupportedSelOpts
                pAllowedOperators.Add(SELTPresFormat.LongText, SELConvert.ToAllowedOperators(lAllowedOperatorsString))
            End If
        Catch ex As Exception
            Throw New SelSelectorException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a fresh structure with all flags False and sets only the flags whose section has
    ''' SUPPORTS_RETURN = "X". It then replaces the whole field, so a repeated call also clears
    ''' flags that are no longer "X". MixedText is never set here, and unlike FillOperators,
    ''' exceptions are not wrapped.
    ''' </summary>
    Friend Sub FillTextTypes(ByVal iDeSer_Attr As BExSelectorDeSer_MetaData)
        Dim lTextTypes As SelAllowedTextTypes
        If iDeSer_Attr.LongText.SUPPORTS_RETURN = "X" Then lTextTypes.LongText = True
        If iDeSer_Attr.MediumText.SUPPORTS_RETURN = "X" Then lTextTypes.MediumText = True
        If iDeSer_Attr.ShortText.SUPPORTS_RETURN = "X" Then lTextTypes.ShortText = True
        Me.pAllowedTextTypes = lTextTypes
    End Sub

#Region "Interface property messengers"
    Public Property Visible() As Boolean Implements ISelAttribute.Visible
        Get
            Return pVisible
        End Get
        Set(ByVal iValue As Boolean)
            pVisible = iValue
        End Set
    End Property

    Public Property Position() As Integer Implements ISelAttribute.Position
        Get
            Return pPosition
        End Get
        Set(ByVal iValue As Integer)
            pPosition = iValue
        End Set
    End Property

    Public Property AllowExcludeOption() As Boolean Implements ISelAttribute.AllowExcludeOption
        Get
            Return pAllowedExcludeOption
        End Get
        Set(ByVal iValue As Boolean)
            pAllowedExcludeOption = iValue
        End Set
    End Property

    ''' <summary>
    ''' Hashtable.Keys is a live view of the table rather than a copy, so it reflects later
    ''' FillOperators calls, and its order is not defined.
    ''' </summary>
    Public ReadOnly Property AllowedSelectionFormats() As System.Collections.ICollection Implements ISelAttribute.AllowedSelectionFormats
        Get
            Return pAllowedOperators.Keys
        End Get
    End Property

    Public Function GetAllowedOperators(ByVal iFormat As SELTPresFormat) As SelAllowedOperators Implements ISelAttribute.GetAllowedOperators
        ' Unsupported formats get this all-False set, so callers never receive Nothing.
        Dim rReturn As New SelAllowedOperators(False, False, False, False, False, False, False, False, False)
        If SupportsSelectionOperators(iFormat) Then
            ' The Hashtable returns Object, so Option Strict requires the explicit cast back to
            ' the structure.
            rReturn = CType(pAllowedOperators.Item(iFormat), SelAllowedOperators)
        End If
        Return rReturn
    End Function
    ''' <summary>
    ''' The presence of the key is the only test; the operator flags stored under it are not
    ''' inspected.
    ''' </summary>
    Public Function SupportsSelectionOperators(ByVal iFormat As SELTPresFormat) As Boolean Implements ISelAttribute.SupportsSelectionOperators
        Return pAllowedOperators.ContainsKey(iFormat)
    End Function

    Public ReadOnly Property TechName() As String Implements ISelAttribute.TechName
        Get
            Return _Key
        End Get
    End Property

    Public Property PresentationType() As SELTPresentation Implements ISelAttribute.PresentationType
        Get
            Return Me.pPresentationType
        End Get
        Set(ByVal Value As SELTPresentation)
            Me.pPresentationType = Value
        End Set
    End Property

    Public Property TextType() As SELTTextType Implements ISelAttribute.TextType
        Get
            Return pTextType
        End Get
        Set(ByVal iValue As SELTTextType)
            pTextType = iValue
        End Set
    End Property

    ''' <summary>
    ''' The text properties read and write through TextObject. If the Friend setter has put Nothing
    ''' there, they throw NullReferenceException.
    ''' </summary>
    Public Property LongText() As String Implements ISelAttribute.LongText
        Get
            Return TextObject.LongText
        End Get
        Set(ByVal iValue As String)
            TextObject.LongText = iValue
        End Set
    End Property

    Public Property MediumText() As String Implements ISelAttribute.MediumText
        Get
            Return TextObject.MediumText
        End Get
        Set(ByVal iValue As String)
            TextObject.MediumText = iValue
        End Set
    End Property

    Public Property ShortText() As String Implements ISelAttribute.ShortText
        Get
            Return TextObject.ShortText
        End Get
        Set(ByVal iValue As String)
            TextObject.ShortText = iValue
        End Set
    End Property

    Public ReadOnly Property AllowedTextTypes() As SelAllowedTextTypes Implements ISelAttribute.AllowedTextTypes
        Get
            Return pAllowedTextTypes
        End Get
    End Property

    Public ReadOnly Property DisplayText() As String Implements ISelAttribute.DisplayText
        Get
            Return TextObject.GetLongestAvailableText()
        End Get
    End Property


    Public Property AllowValues() As Boolean Implements ISelAttribute.AllowValues
        Get
            Return pAllowValues
        End Get
        Set(ByVal iValue As Boolean)
            pAllowValues = iValue
        End Set
    End Property

    Public Property AllowValueHelp() As Boolean Implements ISelAttribute.AllowValueHelp
        Get
            Return pAllowValueHelp
        End Get
        Set(ByVal iValue As Boolean)
            pAllowValueHelp = iValue
        End Set
    End Property

    Public Property MetaDataLoaded() As Boolean Implements ISelAttribute.MetaDataLoaded
        Get
            Return pMetaDataLoaded
        End Get
        Set(ByVal iValue As Boolean)
            pMetaDataLoaded = iValue
        End Set
    End Property

    ''' <summary>
    ''' Independent of PresentationType; nothing in this class reads or reconciles the two.
    ''' </summary>
    Public Property UserSetPresentationType() As SELTPresentation Implements ISelAttribute.UserSetPresentationType
        Get
            Return pUserSetPresType
        End Get
        Set(ByVal iValue As SELTPresentation)
            pUserSetPresType = iValue
        End Set
    End Property

    Public Property Role() As String Implements ISelAttribute.Role
        Get
            Return pRole
        End Get
        Set(iValue As String)
            pRole = iValue
        End Set
    End Property
#End Region

End Class
''' <summary>
''' Hierarchy entry whose collection key is computed by SELConvert.ToHierarchyKey from the whole
''' object rather than stored.
''' </summary>
Class SelHierarchy
    Inherits SelCollectionEntryBase
    Implements ISelHierarchy
    ''' <summary>
    ''' Fill the object
    ''' </summary>
    Friend Sub New(ByVal iTechName As String, ByVal iVersion As String, ByVal iDateTo As String)
        pTechName = iTechName
        pVersion = iVersion
        pDateTo = iDateTo
        ' Created here so that the text properties work right after construction.
        pTextObject = New SelTextObject()
    End Sub

#Region " Interface property messengers "
    ''' <summary>
    ''' _Key is recomputed on every read from this object, so changing a field the key conversion
    ''' reads, after the hierarchy is placed in a keyed collection, can make the computed key differ
    ''' from the one it was stored under.
    ''' </summary>
    Public Property TechName() As String Implements ISelHierarchy.TechName
        Get
            Return pTechName
        End Get
        Set(ByVal iValue As String)
            pTechName = iValue
        End Set
    End Property

    Public Property Version() As String Implements ISelHierarchy.Version
        Get
            Return pVersion
        End Get
        Set(ByVal iValue As String)
            pVersion = iValue
        End Set
    End Property

    Public Property DateTo() As String Implements ISelHierarchy.DateTo
        Get
            Return pDateTo
        End Get
        Set(ByVal iValue As String)
            pDateTo = iValue
        End Set
    End Property

    Public Property DateToExt() As String Implements ISelHierarchy.DateToExt
        Get
            Return pDateToExt
        End Get
        Set(ByVal iValue As String)
            pDateToExt = iValue
        End Set
    End Property

    Public Property IsStandard() As Boolean Implements ISelHierarchy.IsStandard
        Get
            Return pIsStandard
        End Get
        Set(ByVal iValue As Boolean)
            pIsStandard = iValue
        End Set
    End Property

    ''' <summary>
    ''' Exposes the protected _Key publicly; the value is the freshly computed hierarchy key.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _Key
        End Get
    End Property

    Public Property HierId() As String Implements ISelHierarchy.HierId
        Get
            Return pHierId
        End Get
        Set(ByVal iValue As String)
            pHierId = iValue
        End Set
    End Property


    Public Property HierSID() As String Implements ISelHierarchy.HierSID
        Get
            Return pHierSID
        End Get
        Set(ByVal iValue As String)
            pHierSID = iValue
        End Set
    End Property

    Public Property HierSVER() As String Implements ISelHierarchy.HierSVER
        Get
            Return pHierSVER
        End Get
        Set(ByVal iValue As String)
            pHierSVER = iValue
        End Set
    End Property

    Public Property TextDate() As String Implements ISelHierarchy.TextDate
        Get
            Return pTextDate
        End Get
        Set(ByVal iValue As String)
            pTextDate = iValue
        End Set
    End Property

    Public Property TempHierValue() As String Implements ISelHierarchy.TempHierValue
        Get
            Return pTemHierValue
        End Get
        Set(value As String)
            pTemHierValue = value
        End Set
    End Property

    Public Property UseKeyDate() As Boolean Implements ISelHierarchy.UseKeyDate
        Get
            Return pUseKeyDate
        End Get
        Set(ByVal iValue As Boolean)
            pUseKeyDate = iValue
        End Set
    End Property

    Friend Property TextObject() As SelTextObject
        Get
            Return pTextObject
        End Get
        Set(ByVal iValue As SelTextObject)
            pTextObject = iValue
        End Set
    End Property

#End Region

#Region "PRIVATE DECLARATIONS"

    Private pTechName As String
    Private pVersion As String
    Private pDateTo As String
    Private pDateToExt As String
    Private pIsStandard As Boolean
    Private pHierSID As String
    Private pHierSVER As String
    Private pHierId As String
    Private pTextDate As String
    Private pTemHierValue As String
    Private pUseKeyDate As Boolean
    Private pTextObject As SelTextObject


#End Region


    ''' <summary>
    ''' Delegates to SELConvert.ToHierarchyKey, passing the whole object, so the key depends on
    ''' whatever fields that conversion reads at call time.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return SELConvert.ToHierarchyKey(Me)
        End Get
    End Property

    Public Property LongText() As String Implements ISelHierarchy.LongText
        Get
            Return TextObject.LongText
        End Get
        Set(ByVal iValue As String)
            TextObject.LongText = iValue
        End Set
    End Property

    Public Property MediumText() As String Implements ISelHierarchy.MediumText
        Get
            Return TextObject.MediumText
        End Get
        Set(ByVal iValue As String)
            TextObject.MediumText = iValue
        End Set
    End Property

    Public Property ShortText() As String Implements ISelHierarchy.ShortText
        Get
            Return TextObject.ShortText
        End Get
        Set(ByVal iValue As String)
            TextObject.ShortText = iValue
        End Set
    End Property

    Public ReadOnly Property DisplayText() As String Implements ISelHierarchy.DisplayText
        Get
            Return TextObject.GetLongestAvailableText()
        End Get
    End Property
End Class
''' <summary>
''' One node of a hierarchy, keyed by its node key. The Friend write-only setters fill the node, and
''' interface callers read it through the private ISelHierNodeValue_ members.
''' </summary>
Class SelHierNodeValue
    Inherits SelCollectionEntryBase
    Implements ISelHierNodeValue

#Region " Private data "
    Private pChildren As ISelHierNodeValues
    Private pTechName As String
    Private pTextObject As SelTextObject
    Private pHasChildren As Boolean
    Private pNodeKey As String
    Private pParentKey As String
    Private pNodeIObjName As String
    Private pInternalValue As String
#End Region

    ''' <summary>
    ''' Fill the object
    ''' </summary>
    Friend Sub New()
        ' A new node always starts with an empty child collection rather than Nothing. The
        ' HasChildren flag is set separately and is not derived from that collection's count.
        Me.pChildren = New SelHierNodeValues("dummy")
        Me.pTextObject = New SelTextObject
    End Sub

#Region "Friend and private properties "
    Friend Property TextObject() As SelTextObject
        Get
            Return pTextObject
        End Get
        Set(ByVal iValue As SelTextObject)
            pTextObject = iValue
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Stays Nothing until NodeKey is written, so a node has no usable key before that.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return Me.pNodeKey
        End Get
    End Property


    ''' <summary>
    ''' A second property named HasChildren cannot be declared, so the interface member is
    ''' implemented by the private ISelHierNodeValue_HasChildren below. NodeKey, ParentKey and
    ''' NodeIObjName follow the same pattern.
    ''' </summary>
    Friend WriteOnly Property HasChildren() As Boolean
        Set(ByVal iValue As Boolean)
            Me.pHasChildren = iValue
        End Set
    End Property

    ''' <summary>
    ''' Writes the same field that _Key returns, so this also sets the node's collection key.
    ''' </summary>
    Friend WriteOnly Property NodeKey() As String
        Set(ByVal iValue As String)
            Me.pNodeKey = iValue
        End Set
    End Property

    Friend WriteOnly Property NodeIObjName() As String
        Set(ByVal iValue As String)
            Me.pNodeIObjName = iValue
        End Set
    End Property

    Friend WriteOnly Property ParentKey() As String
        Set(ByVal iValue As String)
            Me.pParentKey = iValue
        End Set
    End Property

#Region " Interface property messengers "

    Public Property Children() As ISelHierNodeValues Implements ISelHierNodeValue.Children
        Get
            Return pChildren
        End Get
        Set(ByVal iValue As ISelHierNodeValues)
            pChildren = iValue
        End Set
    End Property

    Public Property TechName() As String Implements ISelHierNodeValue.TechName
        Get
            Return pTechName
        End Get
        Set(ByVal iValue As String)
            pTechName = iValue
        End Set
    End Property

    Public Property LongText() As String Implements ISelHierNodeValue.LongText
        Get
            Return TextObject.LongText
        End Get
        Set(ByVal iValue As String)
            TextObject.LongText = iValue
        End Set
    End Property

    Public Property MediumText() As String Implements ISelHierNodeValue.MediumText
        Get
            Return TextObject.MediumText
        End Get
        Set(ByVal iValue As String)
            TextObject.MediumText = iValue
        End Set
    End Property

    Public Property ShortText() As String Implements ISelHierNodeValue.ShortText
        Get
            Return TextObject.ShortText
        End Get
        Set(ByVal iValue As String)
            TextObject.ShortText = iValue
        End Set
    End Property

    Public ReadOnly Property DisplayText() As String Implements ISelHierNodeValue.DisplayText
        Get
            Return TextObject.GetLongestAvailableText()
        End Get
    End Property

    Private ReadOnly Property ISelHierNodeValue_HasChildren() As Boolean Implements ISelHierNodeValue.HasChildren
        Get
            Return pHasChildren
        End Get
    End Property

    Private ReadOnly Property ISelHierNodeValue_NodeKey() As String Implements ISelHierNodeValue.NodeKey
        Get
            Return pNodeKey
        End Get
    End Property

    Private ReadOnly Property ISelHierNodeValue_ParentKey() As String Implements ISelHierNodeValue.ParentKey
        Get
            Return pParentKey
        End Get
    End Property

    Private ReadOnly Property ISelHierNodeValue_NodeIObjName() As String Implements ISelHierNodeValue.NodeIObjName
        Get
            Return pNodeIObjName
        End Get
    End Property

    ''' <summary>
    ''' Unlike the node and parent keys, this value is readable and writable through the public
    ''' property.
    ''' </summary>
    Public Property InternalValue() As String Implements ISelHierNodeValue.InternalValue
        Get
            Return pInternalValue
        End Get
        Set(iValue As String)
            pInternalValue = iValue
        End Set
    End Property

#End Region

End Class
''' <summary>
''' Adds the tree-search options to a selection condition; all storage and no logic, so values are
''' kept exactly as set, with no range checks.
''' </summary>
Public Class SelHierSelectionCondition
    Inherits SelSelectionCondition
    Implements ISelHierSelectionCondition

#Region " Private data "
    Private pGetTree As Boolean
    ''' <summary>
    ''' Defaults to 0 until set.
    ''' </summary>
    Private pMaxSearchLevel As Int32
    Private pParentNodeId As String
    Private pSearchInKey As Boolean
    Private pSearchInText As Boolean
#End Region

    '''''''''''''''''''''''''''''''''''''''''''''''
    ' Interface property messenger
    '''''''''''''''''''''''''''''''''''''''''''''''
#Region "Auto Implemented Properties"
    Public Property GetTree() As Boolean Implements ISelHierSelectionCondition.GetTree
        Get
            Return pGetTree
        End Get
        Set(ByVal Value As Boolean)
            pGetTree = Value
        End Set
    End Property

    Public Property MaxSearchLevel() As Int32 Implements ISelHierSelectionCondition.MaxSearchLevel
        Get
            Return pMaxSearchLevel
        End Get
        Set(ByVal Value As Int32)
            pMaxSearchLevel = Value
        End Set
    End Property

    Public Property ParentNodeId() As String Implements ISelHierSelectionCondition.ParentNodeId
        Get
            Return pParentNodeId
        End Get
        Set(ByVal Value As String)
            pParentNodeId = Value
        End Set
    End Property

    Public Property SearchInKey() As Boolean Implements ISelHierSelectionCondition.SearchInKey
        Get
            Return pSearchInKey
        End Get
        Set(ByVal Value As Boolean)
            pSearchInKey = Value
        End Set
    End Property

    Public Property SearchInText() As Boolean Implements ISelHierSelectionCondition.SearchInText
        Get
            Return pSearchInText
        End Get
        Set(ByVal Value As Boolean)
            pSearchInText = Value
        End Set
    End Property
#End Region


End Class
''' <summary>
''' Typed view over SelSelectionConditions. The public overloads accept and return
''' SelHierSelectionCondition, and the private or numbered members adapt them to
''' ISelHierSelectionConditions.
''' </summary>
Public Class SelHierSelectionConditions
    Inherits SelSelectionConditions
    Implements ISelHierSelectionConditions
    ''' <summary>
    ''' The optional debug id is only forwarded to the base constructor.
    ''' </summary>
    Public Sub New(Optional ByVal iDebugId As String = "dummy")
        MyBase.New(iDebugId)
    End Sub


#Region "Strongly typed members"
    '''''''''''''''''''''''''''''''''''''''''''''''
    ' Strongly typed methods
    '''''''''''''''''''''''''''''''''''''''''''''''
    Public Overloads Function Add(ByVal iValue As SelHierSelectionCondition) As Int32
        ' Returns the index the base collection assigns; the interface Add in Add1 discards it.
        Return MyBase.Add(iValue)
    End Function

    Public Overloads Sub Remove(ByVal iValue As SelHierSelectionCondition)
        MyBase.Remove(iValue)
    End Sub

    Public Overloads Function Contains(ByVal iValue As SelHierSelectionCondition) As Boolean
        Return MyBase.Contains(iValue)
    End Function

    Public Overloads Sub Insert(ByVal iIndex As Int32, ByVal iValue As SelHierSelectionCondition)
        MyBase.Insert(iIndex, iValue)
    End Sub

    Default Public Overloads Property Item(ByVal iIndex As Int32) As SelHierSelectionCondition
        Get
            ' DirectCast throws InvalidCastException if the base collection holds an object of
            ' another type at this index.
            Return DirectCast(MyBase.Item(iIndex), SelHierSelectionCondition)
        End Get
        Set(ByVal Value As SelHierSelectionCondition)
            MyBase.Item(iIndex) = Value
        End Set
    End Property

    Default Public Overloads Property Item(ByVal iKey As String) As SelHierSelectionCondition
        Get
            Return DirectCast(MyBase.Item(iKey), SelHierSelectionCondition)
        End Get
        Set(ByVal Value As SelHierSelectionCondition)
            MyBase.Item(iKey) = Value
        End Set
    End Property

    Public Overloads Property IndexOf(ByVal iValue As SelHierSelectionCondition) As Int32
        Get
            Return MyBase.IndexOf(iValue)
        End Get
        Set(ByVal Value As Int32)
            ' Because the cast gives the expression the type SelCollectionBase, this overload of
            ' the derived class is not a candidate. The assignment binds to the base property
            ' instead of recursing into this setter.
            CType(Me, SelCollectionBase).IndexOf(iValue) = Value
        End Set
    End Property
#End Region

#Region "Interface Property Messengers"

    Private Property ISelHierSelectionConditions_Item(ByVal iIndex As Int32) As ISelHierSelectionCondition Implements ISelHierSelectionConditions.Item
        Get
            Return Me.Item(iIndex)
        End Get
        Set(ByVal Value As ISelHierSelectionCondition)
            ' Only SelHierSelectionCondition instances are accepted; any other implementation of
            ' the interface throws InvalidCastException here.
            Me.Item(iIndex) = DirectCast(Value, SelHierSelectionCondition)
        End Set
    End Property

    Private Property ISelHierSelectionConditions_Item(ByVal iKey As String) As ISelHierSelectionCondition Implements ISelHierSelectionConditions.Item
        Get
            ' Widening to the interface type; the typed Item(String) above already does the
            ' downcast.
            Return CType(Me.Item(iKey), ISelHierSelectionCondition)
        End Get
        Set(ByVal Value As ISelHierSelectionCondition)
            Me.Item(iKey) = DirectCast(Value, SelHierSelectionCondition)
        End Set
    End Property

    Public Sub Add1(ByVal iSelectionValue As ISelHierSelectionCondition) Implements ISelHierSelectionConditions.Add
        ' The interface hands over an ISelHierSelectionCondition, and the cast requires the
        ' concrete class. The index returned by the typed Add is dropped, because the interface
        ' member is a Sub.
        Add(CType(iSelectionValue, SelHierSelectionCondition))
    End Sub

    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelHierSelectionConditions.Contains
        ' Looks up by key string. The typed Contains overload here takes a condition, so this call
        ' binds to the base collection's string overload.
        Return Contains(iKey)
    End Function

    Public Overloads ReadOnly Property Count() As Int32 Implements ISelHierSelectionConditions.Count
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Sub Remove1(ByVal iSelectionValue As ISelHierSelectionCondition) Implements ISelHierSelectionConditions.Remove
        ' Same cast rule as Add1: objects that are not SelHierSelectionCondition throw
        ' InvalidCastException before any removal.
        Remove(CType(iSelectionValue, SelHierSelectionCondition))
    End Sub
#End Region
End Class

#End Region
