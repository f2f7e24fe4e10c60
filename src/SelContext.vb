Option Strict On
Option Explicit On

Imports Microsoft.VisualBasic
Imports System

Imports com.sap.rfc.bex.et.selector.api

''' <summary>
'''  This class represents an instance for the SelContext class
''' </summary>
Public Class SelContext
    Implements ISelContext

    ' private member variables
    Private pSelectionObject As ISelInfoObject
    ''' <summary>
    ''' The constructor does not set this. It stays Nothing until assigned, and
    ''' GetDefaultContext assigns a placeholder SelSelectedValues.
    ''' </summary>
    Private pSelections As ISelFullSelectedValues
    Private pValueSource As ISelGetMetaData
    Private pDisplayFormat As SELTPresentation
    Private pSelectorType As SELTSelectorType
    Private pSessionHandle As Int32
    Private pAllowExpandCollapse As Boolean
    Private pAllowExternalInput As Boolean
    Private pExecutionMode As SELTExecutionMode
    ''' <summary>
    ''' All other Boolean fields also start as False by default. This one is stated explicitly.
    ''' </summary>
    Private pAllowContainsPattern As Boolean = False

    ''' <param name="iSelectionObject">ISelInfoObject instance for the context</param>
    Friend Sub New(ByVal iSelectionObject As ISelInfoObject)

        ' No check is made here, so a Nothing selection object is stored as given. Only code
        ' in this assembly can construct a context.
        pSelectionObject = iSelectionObject

    End Sub

    ''' <summary>
    '''   ISelInfoObject instance for the context
    '''       containing all information for a Selector in the BEx selector way
    ''' </summary>
    Public Property SelectionObject() As ISelInfoObject Implements ISelContext.SelectionObject

        Get
            Return pSelectionObject
        End Get

        Set(ByVal value As ISelInfoObject)
            pSelectionObject = value
        End Set
    End Property

    ''' <summary>
    '''   List of selection (which the selector should display), 
    '''       interface is used to provide GeneratedAll classes to the selector
    ''' </summary>
    Public Property Selections() As ISelFullSelectedValues Implements ISelContext.Selections

        Get
            Return pSelections
        End Get

        Set(ByVal value As ISelFullSelectedValues)
            pSelections = value
        End Set
    End Property

    ''' <summary>
    '''   ISelGetMetaData instance for the access to all metadata
    ''' </summary>
    Public Property ValueSource() As ISelGetMetaData Implements ISelContext.ValueSource

        Get
            Return pValueSource
        End Get

        Set(ByVal value As ISelGetMetaData)
            pValueSource = value
        End Set
    End Property

    Public Property DisplayFormat() As SELTPresentation Implements ISelContext.DisplayFormat

        Get
            Return pDisplayFormat
        End Get

        Set(ByVal value As SELTPresentation)
            pDisplayFormat = value
        End Set
    End Property

    ''' <summary>
    '''   selector type (SELSimpleSelector or SELAdvancedSelector used)
    ''' </summary>
    Public Property SelectorType() As SELTSelectorType Implements ISelContext.SelectorType

        Get
            Return pSelectorType
        End Get

        Set(ByVal value As SELTSelectorType)
            pSelectorType = value
        End Set
    End Property

    ''' <summary>
    '''   Sets allow to expand/collapse of the Simple/Stan-dard Selector Tree, used in combination
    '''   with the ModeAdvanced property, because if Context.SelectorType = SELAdvancedSelector the 
    '''   advanced selector works always asynchronous !
    ''' </summary>
    Public Property AllowExpandCollapse() As Boolean Implements ISelContext.AllowExpandCollapse

        Get
            Return pAllowExpandCollapse
        End Get

        Set(ByVal value As Boolean)
            pAllowExpandCollapse = value
        End Set
    End Property

    ''' <summary>
    '''   ModeAdvanced is used to set the SELExecutionMode. 
    ''' </summary>
    Public Property ExecutionMode() As SELTExecutionMode Implements ISelContext.ExecutionMode
        Get
            Return pExecutionMode
        End Get
        Set(ByVal value As SELTExecutionMode)
            pExecutionMode = value
        End Set
    End Property

    ''' <summary>
    '''   Must only be set to TRUE for the variable screen
    ''' </summary>
    Public Property AllowExternalInput() As Boolean Implements ISelContext.AllowExternalInput
        Get
            Return pAllowExternalInput
        End Get
        Set(ByVal value As Boolean)
            pAllowExternalInput = value
        End Set
    End Property

    ''' <summary>
    '''   Will allow the contains pattern check box, when this is set on the context.
    ''' </summary>
    Public Property AllowContainsPattern As Boolean Implements ISelContext.AllowContainsPattern
        Get
            Return pAllowContainsPattern
        End Get
        Set(value As Boolean)
            pAllowContainsPattern = value
        End Set
    End Property
End Class


''' <summary>
''' This class only has shared members, and each call returns a new context that the caller
''' owns.
''' </summary>
Public Class SELContextFactory

    ''' <summary>
    ''' This is shared state for the whole process and not per context. It keeps its value until
    ''' it is set again.
    ''' </summary>
    Private Shared bContextQDIsFilterArea As Boolean = False

    'Make default constructor private so that we can not instantiate a SELContextFactory object
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Get the context data for the query in Query Designer
    ''' </summary>
    ''' <param name="iSelectionObjectName">The name of the created selection object</param>
    ''' <returns>Selection context</returns>
    Private Shared Function GetQueryDesignerContext(ByVal iSelectionObjectName As String) As SelContext
        'get values source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())
        'get the selection object
        Dim cSelObject As ISelInfoObject = New SelInfoObject(iSelectionObjectName)
        'set possible filters
        cSelObject.AllowValues = True
        ' The Query Designer context enables every filter and the exclude option, and reads
        ' from master data.
        cSelObject.AllowDirectInput = True
        cSelObject.AllowValueHelp = True
        cSelObject.AllowFavourites = True
        cSelObject.AllowHistory = True
        cSelObject.AllowSettings = True
        cSelObject.AllowVariables = True
        cSelObject.AllowRestrictions = True
        cSelObject.AllowExcludeOption = True
        cSelObject.DisplayType = SELTDisplayType.Default
        cSelObject.HierMultiplicity = SELTMultiplicity.Multiple
        cSelObject.RangeMultiplicity = SELTMultiplicity.Multiple
        cSelObject.ValueMultiplicity = SELTMultiplicity.Multiple
        cSelObject.ReadMode = SELTReadMode.MasterData
        cSelObject.UseConcatenatedValue = False
        cSelObject.AllowVariableMaintenance = True
        cSelObject.AllowHierarchyVariables = True
        'set the contect
        Dim cSelContext As SelContext = New SelContext(cSelObject)
        'setting the value to the context
        cSelContext.ValueSource = cValuesSource
        ' The Query Designer is the only builder using the advanced selector at design time.
        ' Expand/collapse is turned off for it.
        cSelContext.SelectorType = SELTSelectorType.Advanced
        cSelContext.ExecutionMode = SELTExecutionMode.DesignTime
        cSelContext.AllowExpandCollapse = False
        'return the context
        Return cSelContext
    End Function

    ''' <summary>
    ''' Get the context data for aggregation in quick views
    ''' </summary>
    ''' <remarks>see GetDefaultContext() </remarks>
    Private Shared Function GetStructureMemberContext(ByVal iSelectionObjectName As String) As SelContext
        'get values source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())
        'get the selection object
        Dim cSelObject As ISelInfoObject = New SelInfoObject(iSelectionObjectName)
        'set possible filters
        cSelObject.AllowValues = True
        cSelObject.AllowValueHelp = True
        'no more filter functionality for aggregation member selection
        cSelObject.AllowDirectInput = False
        cSelObject.AllowSettings = False
        cSelObject.AllowVariables = False
        cSelObject.AllowRestrictions = False
        cSelObject.AllowFavourites = False
        cSelObject.AllowHistory = False
        cSelObject.DisplayType = SELTDisplayType.Default
        ' Member selection allows only multiple plain values, with no hierarchies or ranges.
        cSelObject.HierMultiplicity = SELTMultiplicity.None
        cSelObject.RangeMultiplicity = SELTMultiplicity.None
        cSelObject.ValueMultiplicity = SELTMultiplicity.Multiple
        'the only one longtext which can be defined for a PKF selector
        cSelObject.LongText = SELTexts.KeyFiguresWindowTitle
        ' Unlike the Query Designer and variable screen contexts, member selection uses
        ' concatenated values.
        cSelObject.UseConcatenatedValue = True
        'set the contect
        'set the contect
        Dim cSelContext As SelContext = New SelContext(cSelObject)
        'setting the value to the context
        cSelContext.ValueSource = cValuesSource
        cSelContext.SelectorType = SELTSelectorType.Simple
        cSelContext.ExecutionMode = SELTExecutionMode.RunTime
        cSelContext.AllowExpandCollapse = True
        'return the context
        Return cSelContext
    End Function


    ''' <summary>
    ''' Get the context data for the value help
    ''' </summary>
    ''' <param name="iSelectionObjectName">The name of the created selection object</param>
    ''' <returns>Selection context</returns>
    Private Shared Function GetValueHelpContext(ByVal iSelectionObjectName As String) As SelContext
        'get values source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())
        'get the selection object
        Dim cSelObject As ISelInfoObject = New SelInfoObject(iSelectionObjectName)
        'set possible filters
        cSelObject.AllowValues = True
        cSelObject.AllowValueHelp = True
        cSelObject.AllowDirectInput = True
        cSelObject.AllowSettings = True
        cSelObject.AllowVariables = False
        cSelObject.AllowRestrictions = False
        cSelObject.AllowFavourites = True
        cSelObject.AllowHistory = True
        'set the characteristic as usual
        cSelObject.UseConcatenatedValue = True
        cSelObject.AllowHierarchyVariables = True
        cSelObject.DisplayType = SELTDisplayType.Default
        cSelObject.HierMultiplicity = SELTMultiplicity.None
        cSelObject.RangeMultiplicity = SELTMultiplicity.None
        ' The value help allows exactly one value and neither ranges nor hierarchies.
        cSelObject.ValueMultiplicity = SELTMultiplicity.Single

        'set the contect
        Dim cSelContext As SelContext = New SelContext(cSelObject)
        'setting the value to the context
        cSelContext.ValueSource = cValuesSource
        'here we use a simple selector
        cSelContext.SelectorType = SELTSelectorType.Simple
        ' ExecutionMode and ReadMode are not set here, so they keep the default values of the
        ' enum.
        cSelContext.AllowExpandCollapse = False
        'return the context
        Return cSelContext
    End Function

    ''' <summary>
    ''' Get the context data for the variable screen
    ''' </summary>
    ''' <param name="iSelectionObjectName">The name of the created selection object</param>
    ''' <returns>Selection context</returns>
    Private Shared Function GetVarScreenContext(ByVal iSelectionObjectName As String) As SelContext
        'get values source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())
        'get the selection object
        Dim cSelObjects As ISelInfoObjects = New SelInfoObjects("Dummy")
        Dim cSelObject As ISelInfoObject = New SelInfoObject(iSelectionObjectName)
        'set possible filters
        cSelObject.AllowValues = True
        cSelObject.AllowValueHelp = True
        cSelObject.AllowDirectInput = True
        cSelObject.AllowSettings = True
        cSelObject.AllowVariables = False
        cSelObject.AllowRestrictions = True
        cSelObject.AllowHistory = True
        cSelObject.AllowFavourites = True
        cSelObject.DisplayType = SELTDisplayType.Default
        cSelObject.HierMultiplicity = SELTMultiplicity.Multiple
        cSelObject.RangeMultiplicity = SELTMultiplicity.Multiple
        cSelObject.ValueMultiplicity = SELTMultiplicity.Multiple
        ' The variable screen reads values through the query, not from master data.
        cSelObject.ReadMode = SELTReadMode.Query
        cSelObject.UseConcatenatedValue = False


        ' Together with AllowExternalInput below, this marks the variable screen. It is the
        ' only builder that sets either flag.
        cSelObject.IsInVariableScreen = True

        'set the context
        Dim cSelContext As New SelContext(cSelObject)
        cSelContext.SelectionObject = cSelObject
        'setting the value to the context
        cSelContext.ValueSource = cValuesSource
        ' SelectorType is not set for the variable screen, so it keeps the default value of
        ' its enum.
        cSelContext.ExecutionMode = SELTExecutionMode.RunTime
        cSelContext.AllowExpandCollapse = True
        ' This goes through the context, but it reaches the same instance as cSelObject, so
        ' the setting order relative to the constructor does not matter.
        cSelContext.SelectionObject.ShowOnlyAuthorizedValues = True
        cSelContext.AllowExternalInput = True
        'return the context
        Return cSelContext
    End Function

    ''' <summary>
    ''' Get the context data for the analyser
    ''' </summary>
    ''' <param name="iSelectionObjectName">The name of the created selection object</param>
    ''' <returns>Selection context</returns>
    Private Shared Function GetAnalyzerContext(ByVal iSelectionObjectName As String) As SelContext

        'get values source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())
        'get the selection object
        Dim cSelObject As ISelInfoObject = New SelInfoObject(iSelectionObjectName)
        'set possible filters
        cSelObject.AllowFavourites = True
        cSelObject.AllowHistory = True
        cSelObject.AllowValues = True
        cSelObject.AllowValueHelp = True
        cSelObject.AllowDirectInput = True
        cSelObject.AllowSettings = True
        cSelObject.AllowVariables = False
        cSelObject.AllowRestrictions = True
        cSelObject.AllowExcludeOption = True
        cSelObject.DisplayType = SELTDisplayType.Default
        ' The analyzer allows multiple values and ranges but no hierarchy selection, and reads
        ' values through the query.
        cSelObject.HierMultiplicity = SELTMultiplicity.None
        cSelObject.RangeMultiplicity = SELTMultiplicity.Multiple
        cSelObject.ValueMultiplicity = SELTMultiplicity.Multiple
        cSelObject.ReadMode = SELTReadMode.Query
        cSelObject.UseConcatenatedValue = True
        'set the contect
        Dim cSelContext As New SelContext(cSelObject)
        cSelContext.SelectionObject = cSelObject
        cSelContext.ExecutionMode = SELTExecutionMode.RunTime
        'setting the value to the context
        cSelContext.ValueSource = cValuesSource
        cSelContext.AllowExpandCollapse = True
        cSelContext.SelectionObject.ShowOnlyAuthorizedValues = True
        'return the context
        Return cSelContext
    End Function

    ''' <summary>
    ''' This returns a default context for the different applications.
    ''' </summary>
    ''' <param name="iCaller">The caller of the selector </param>
    Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iSelectionObjectName As String) As SelContext

        'select the caller
        Dim cSelContext As SelContext
        ' Each caller maps to one private builder. Every builder creates its own
        ' SelGetMetaData over a new SelRfcInterface, so contexts never share a value source.
        Select Case iCaller
            Case SELTCaller.QueryDefinition
                'get the context for the Query Designer
                cSelContext = GetQueryDesignerContext(iSelectionObjectName)

            Case SELTCaller.AnalyzerFilter
                'get the context for the Analyser
                cSelContext = GetAnalyzerContext(iSelectionObjectName)

            Case SELTCaller.VariableFilter
                'get the submit for the variable screen
                cSelContext = GetVarScreenContext(iSelectionObjectName)

            Case SELTCaller.StructureMemberSelection
                'get context for aggregation selector
                cSelContext = GetStructureMemberContext(iSelectionObjectName)

            Case SELTCaller.ValueHelpTool
                cSelContext = GetValueHelpContext(iSelectionObjectName)

            ' An unknown caller gets the Query Designer context, so a new SELTCaller member
            ' silently receives the full design-time filter set until it is given its own
            ' case.
            Case Else
                'return the default selector if the context is not defined
                cSelContext = GetQueryDesignerContext(iSelectionObjectName)

        End Select
        'set dummy selection value in SelectionValues
        cSelContext.Selections = New SelSelectedValues("dummy")

        'return the context
        Return cSelContext
    End Function

    'WARNING for BEX query designer the QUERY must be connected to the function because before that
    'point no info provider is known. However direct for BEX Query designer it is not allowed to
    'expose a hierarchy property other than a date (ChrExceptionAggrLevel.DateToExt) because the 
    'value fits in only one call of the selector.

    Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iSelectionObjectName As String, ByVal iInfoProviderName As String) As SelContext
        ' The info provider is set after the caller defaults are built, so it is the value the
        ' context ends with.
        Dim cSelContext As SelContext = GetDefaultContext(iCaller, iSelectionObjectName)
        cSelContext.SelectionObject.InfoProviderName = iInfoProviderName
        Return cSelContext
    End Function
    Public Shared Function GetDefaultContext(ByVal iCaller As SELTCaller, ByVal iSelectionObjectName As String, ByVal iInfoProviderName As String, ByVal iHierarchyName As String, ByVal iHierarchyVersion As String, ByVal iHierarchyDateTo As DateTime, Optional ByVal iActiveHierTextDate As String = "", Optional ByVal iActiveHierSID As String = "") As SelContext
        Dim cSelContext As SelContext = GetDefaultContext(iCaller, iSelectionObjectName)
        cSelContext.SelectionObject.InfoProviderName = iInfoProviderName
        ' The date is reduced to yyyyMMdd by formatting with dashes and removing them. For
        ' example, 7 March 2024 gives "2024-03-07", which becomes "20240307".
        cSelContext.SelectionObject.ActiveHierarchy = New SelHierarchy(iHierarchyName, iHierarchyVersion, iHierarchyDateTo.ToString("yyyy-MM-dd").Replace("-", ""))
        ' The key date given as yyyyMMdd is marked as the date to use for the hierarchy.
        cSelContext.SelectionObject.ActiveHierarchy.UseKeyDate = True

        'BUG 12273
        cSelContext.SelectionObject.ActiveHierarchy.HierSID = iActiveHierSID
        'apply the same proceeding as for the date to max date are provided in YYYYMMDD format.
        If (Not iActiveHierTextDate Is Nothing AndAlso Trim(iActiveHierTextDate).Length = 8) Then
            ' A text date is taken only when its trimmed length is 8, matching the yyyyMMdd
            ' key date. Any other length leaves TextDate as SelHierarchy set it.
            cSelContext.SelectionObject.ActiveHierarchy.TextDate = iActiveHierTextDate
        End If

        ' These settings run after GetDefaultContext, so they replace the multiplicities
        ' chosen for the caller. Every caller ends with no value or range selection and
        ' exactly one hierarchy. Moving them above the call would let the caller defaults win.
        cSelContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.None
        cSelContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
        cSelContext.SelectionObject.HierMultiplicity = SELTMultiplicity.Single
        Return cSelContext
    End Function

    Public Shared Function GetDefaultContextByExtDate(ByVal iCaller As SELTCaller, ByVal iSelectionObjectName As String, ByVal iInfoProviderName As String, ByVal iHierarchyName As String, ByVal iHierarchyVersion As String, ByVal iActiveHierarchyDateToExternal As String, Optional ByVal iActiveHierTextDate As String = "", Optional ByVal iSetPresentationHierarchy As Boolean = False, Optional ByVal iTempHierValue As String = "") As SelContext
        Dim cSelContext As SelContext = GetDefaultContext(iCaller, iSelectionObjectName)
        cSelContext.SelectionObject.InfoProviderName = iInfoProviderName

        ' Only one of PresentationHierarchy or ActiveHierarchy is created per call. The other
        ' keeps whatever the default context left in it.
        If iSetPresentationHierarchy Then
            cSelContext.SelectionObject.PresentationHierarchy = New SelHierarchy(iHierarchyName, iHierarchyVersion, "")
            'for presentation hierarchy the key and text dates have all the same values.
            cSelContext.SelectionObject.PresentationHierarchy.DateToExt = iActiveHierarchyDateToExternal
            ' For a presentation hierarchy, DateTo receives the same external string as
            ' DateToExt. Nothing is converted here.
            cSelContext.SelectionObject.PresentationHierarchy.DateTo = iActiveHierarchyDateToExternal
            cSelContext.SelectionObject.PresentationHierarchy.TempHierValue = iTempHierValue
        Else
            ' The SelHierarchy is built with an empty date because the date is supplied
            ' through DateToExt instead.
            cSelContext.SelectionObject.ActiveHierarchy = New SelHierarchy(iHierarchyName, iHierarchyVersion, "")
            'pass the date to context in the OLAP system format.
            'it will be converted to the internal format of the backend system.
            cSelContext.SelectionObject.ActiveHierarchy.DateToExt = iActiveHierarchyDateToExternal
            cSelContext.SelectionObject.ActiveHierarchy.TempHierValue = iTempHierValue
            'the text date provide as actour hier text date fields in max date format
            If (Not iActiveHierTextDate Is Nothing AndAlso Trim(iActiveHierTextDate).Length = 8) Then
                ' The text date is applied only for the active hierarchy, and only when its
                ' trimmed length is 8.
                cSelContext.SelectionObject.ActiveHierarchy.TextDate = iActiveHierTextDate
            End If
        End If
        ' These run after the hierarchy setup and override the caller defaults, giving the
        ' same single-hierarchy rule as the DateTime overload.
        cSelContext.SelectionObject.ValueMultiplicity = SELTMultiplicity.None
        cSelContext.SelectionObject.RangeMultiplicity = SELTMultiplicity.None
        cSelContext.SelectionObject.HierMultiplicity = SELTMultiplicity.Single
        Return cSelContext
    End Function

    ''' <summary>
    ''' Get the context data for the Value Selection.
    ''' </summary>
    ''' <param name="iSelVHParams">The value help parameter as a single structure</param>
    ''' <returns>Selection context</returns>
    Public Shared Function GetDefaultContext(ByVal cSelectionObject As ISelInfoObject, ByVal iSelVHParams As SelVHParameters, ByVal iActiveHierarchyName As String, ByVal iActiveHierarchyVersion As String, ByVal iActiveHierarchyDateTo As DateTime, Optional ByVal iActiveHierTextDate As String = "", Optional ByVal iActiveHierSID As String = "") As SelContext


        'get the value source
        Dim cValuesSource As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface())

        ' This mutates the object passed in by the caller, and the new context wraps that same
        ' instance rather than a copy.
        cSelectionObject.VHParameters = iSelVHParams
        'set info provider name
        cSelectionObject.InfoProviderName = iSelVHParams.VHParameters.INFOPROV
        ' The read mode comes from the value help parameters instead of a fixed per-caller
        ' choice.
        cSelectionObject.ReadMode = SELConvert.ToReadMode(iSelVHParams.VHParameters.F4_MODE)

        'create the selection context
        Dim cSelContext As SelContext = New SelContext(cSelectionObject)
        ' This overload leaves Selections as Nothing, unlike the other GetDefaultContext
        ' overloads. SelectorType and ExecutionMode keep the default values of their fields.
        cSelContext.ValueSource = cValuesSource
        cSelContext.AllowExpandCollapse = True

        'active hierarchy is set 
        If iActiveHierarchyName Is Nothing OrElse Trim(iActiveHierarchyName).Length <= 0 Then
            ' A Nothing, empty or all-blank hierarchy name clears ActiveHierarchy.
            ' IsHierarchyActive is then not touched.
            cSelContext.SelectionObject.ActiveHierarchy = Nothing
        Else
            cSelContext.SelectionObject.ActiveHierarchy = New SelHierarchy(iActiveHierarchyName, iActiveHierarchyVersion, iActiveHierarchyDateTo.ToString("yyyy-MM-dd").Replace("-", ""))
            cSelContext.SelectionObject.ActiveHierarchy.UseKeyDate = True
            cSelContext.SelectionObject.ActiveHierarchy.HierSID = iActiveHierSID
            ' Only this overload marks the hierarchy as active on the selection object.
            cSelContext.SelectionObject.IsHierarchyActive = True
            ' If the text date is Nothing or empty, the text date follows the key date. A
            ' value of only spaces is not empty, so it goes to the Else branch, fails the
            ' length check and leaves TextDate unset.
            If iActiveHierTextDate Is Nothing Or iActiveHierTextDate = "" Then

                'apply the same proceeding as for the date to max date are provided in YYYYMMDD format.
                cSelContext.SelectionObject.ActiveHierarchy.TextDate = iActiveHierarchyDateTo.ToString("yyyy-MM-dd").Replace("-", "")
            Else
                If (Not iActiveHierTextDate Is Nothing AndAlso Trim(iActiveHierTextDate).Length = 8) Then
                    cSelContext.SelectionObject.ActiveHierarchy.TextDate = iActiveHierTextDate
                End If
            End If
        End If

        'return the prepared context for the selector
        Return cSelContext

    End Function

    ''' <summary>
    ''' This property should only be set true when the selector is displaye on teh filter area.
    ''' This effects in the Validate selection option to be enabled.
    ''' </summary>
    Public Shared Property ContextQDIsFilterArea() As Boolean
        Get
            ' This reads the shared flag, so every selector in the process sees the same
            ' value.
            Return bContextQDIsFilterArea
        End Get
        Set(ByVal value As Boolean)
            bContextQDIsFilterArea = value
        End Set
    End Property
End Class
