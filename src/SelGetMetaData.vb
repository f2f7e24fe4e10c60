' Loads and saves selector data for one characteristic by sending command parameter lists to the
' backend and turning the XML replies into selector objects. Each public Load, Save or Validate
' method fills a SelParameter with APPLICATION, CMD and request fields, calls
' pSelRFCInterface.SAPNetInterfaceGet, then passes the reply string to a private Fill method that
' parses it with DeSerializeReturn or SelDataSet and stores the result in a field that a matching
' property returns. Value loading takes two steps: GET_VALUE_STRUCTURE fills pColumns, which the
' GET_VALUES rows and later FetchValues/MergeValues pages depend on. Metadata, variables and
' history are reused through SELDataCache, and LoadValues and LoadVariables serialize on
' ConnectionSync.
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization
Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RZX0
''' <summary>
''' One instance keeps only the latest result of each kind in its fields. Values, Favourites,
''' History, SearchResults and the other properties therefore reflect the most recent matching Load
''' call, whichever info object it was for. A caller that works with several info objects must read
''' each result before the next load replaces it.
''' </summary>
Public Class SelGetMetaData
    Implements ISelGetMetaData

    '*--------------------------------------------------------------------
    '// Members
    '*--------------------------------------------------------------------
    '   Values
    Private pClassName As String = "SelGetMetaData"
    '   Meta Data
    Private pCountOfFetches As Integer
    ''' <summary>
    ''' Flat value list built by FillFlatValues during LoadValues. MergeValues merges later pages
    ''' into the DataSet that owns its DataTable, and BindValues binds the grid to its DataView.
    ''' Both therefore need a successful LoadValues first, and both cast it to SelSelectionValues.
    ''' </summary>
    Private pValues As ISelSelectionValues
    ''' <summary>
    ''' Variables gathered by LoadVariables. FillVariablesFromTable clears it or appends to it,
    ''' depending on its flag. On a cache hit the field is replaced by a new collection built from
    ''' the cached one, so it is never the cached object itself.
    ''' </summary>
    Private pAllVariables As ISelVariables
    ' Favourites
    Private pFavourites As ISelPersonalValues
    Private pFavouriteValues As DataTable
    ' Hierarchical Favourites
    Private pHierFavourites As ISelPersonalValues
    ' History
    Private pHistory As ISelPersonalValues
    Private pHistoryValues As DataTable
    ' Hierarchical History
    Private pHierHistory As ISelPersonalValues
    ' SearchResults
    Private pSearchResults As ISelSelectionValues
    ''' <summary>
    ''' Set by FillHierSearchResults. When the parse gives no table it holds an empty
    ''' SelSelectionValues. Otherwise its key column is the second column of the deserialized table
    ''' after renaming through pHierColumns.
    ''' </summary>
    Private pHierSearchResults As ISelSelectionValues
    'Current Value Set
    Private pFromLine As Integer = 0
    ''' <summary>
    ''' Map from column position to column name, filled by GetValuesStructure. Keys are POSITION
    ''' values and values are ROLE_IOBJNM_PRSNT strings. ImportColumnNames uses it to rename
    ''' deserialized columns, so it must describe the same request as the rows being renamed. Both
    ''' LoadValues and LoadSearchResults overwrite it.
    ''' </summary>
    Private pColumns As System.Collections.IDictionary
    ''' <summary>
    ''' Fixed ten-entry map from GetHierSearchStructure. LoadHierSearchResults builds a new one
    ''' before each parse.
    ''' </summary>
    Private pHierColumns As System.Collections.IDictionary
    ''' <summary>
    ''' Last page read by FetchValues, kept until MergeValues folds it into pValues. A failed fetch
    ''' leaves the previous page here. A deserialization that returns Nothing sets it to Nothing,
    ''' and MergeValues then returns False.
    ''' </summary>
    Private pValueTable As SelDataTable
    ' Hierarchy NodeValues
    Private pHierValues As ISelHierNodeValues
    ''' <summary>
    ''' Every backend call in the class goes through this object, which is set once in the
    ''' constructor.
    ''' </summary>
    Private pSelRFCInterface As ISelRFCInterface
    Private pFavRangePresent As Boolean
    Private pHistoryRangePresent As Boolean

    ''' <summary>
    ''' SaveHistory sends at most this many entries, taken from the start of History. With 25
    ''' entries, only indices 0 to 19 are sent.
    ''' </summary>
    Const MAX_HISTORY_COUNT As Integer = 20
    ''' <summary>
    ''' CURRENT_MEMEBER_PROTYPE and CURRENT_MEMEBER_FLAGR work as a pair. In the filter area, a
    ''' characteristic value variable whose ProcessingType equals the first and whose FLAGR equals
    ''' the second is not added to pAllVariables (see FillVariablesFromTable).
    ''' </summary>
    Private Const CURRENT_MEMEBER_PROTYPE As Integer = 1
    Private Const CURRENT_MEMEBER_FLAGR As Integer = 7

    ''' <summary>
    ''' Shared by all instances. LoadValues reads its InfoObject and Value columns only when
    ''' SELConvert.IsReadModePRequired holds, and sends each row as FILTER_IOBJNM_P and LOW_VALUE_P,
    ''' numbered from 1 in row order. Nothing in this class adds rows, so an empty table sends no
    ''' such filters.
    ''' </summary>
    Public Shared lDtTable As New DataTable
    '*--------------------------------------------------------------------
    '// Methods
    '*--------------------------------------------------------------------

    ' Constructor    
    Public Sub New(ByVal iSelRFCInterface As ISelRFCInterface)
        ' Stored without a check. A Nothing interface is only detected at the first backend call,
        ' as a NullReferenceException.
        pSelRFCInterface = iSelRFCInterface
    End Sub

    ' Create TABLES for GetVariables
    Private Sub CreateVariablesGetTables(ByVal iSelObjectName As String, ByVal iInfoProviderName As String, ByRef itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, _
                                   ByRef etValueVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, _
                                   ByRef etVersVars As RSZX_VARIABLESTable, ByRef etDateVars As RSZX_VARIABLESTable)
        ' Create Abap table for Current Selections
        Dim itParam As RSZX_IPAR_VAR_GET = New RSZX_IPAR_VAR_GET
        ' Builds the single request row for the variable call. Only itParams receives a row. The
        ' other tables pass through untouched, so the caller can give the same set of seven tables
        ' straight to SAPVariablesGet and read the results from them.
        itParam.CHANM = iSelObjectName
        ' X marks a requested variable kind. Here all five kinds (value, node, hierarchy, date,
        ' version) are requested. The hierarchy-only variant below sets X for HIERVARS alone and
        ' leaves the others blank.
        itParam.VALUEVARS = "X"
        itParam.HNODEVARS = "X"
        itParam.HIERVARS = "X"
        itParam.DATEVARS = "X"
        itParam.VERSVARS = "X"
        itParam.INFOCUBE = iInfoProviderName
        itParam.SELECTOR_VERSION = "01"  ' Character limit version
        itParam.VARTYP = SELConvert.ToAbap(SELTVariableType.CharAndNode) ' Variables in hierarchy node
        itParams.Add(itParam)


    End Sub


    ' Create TABLES for GetHierVariables
    Private Sub CreateHierVariablesGetTables(ByVal iSelObject As ISelInfoObject, ByRef itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, _
                                   ByRef etValueVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, _
                                   ByRef etVersVars As RSZX_VARIABLESTable, ByRef etDateVars As RSZX_VARIABLESTable)
        ' Create Abap table for Current Selections
        Dim itParam As RSZX_IPAR_VAR_GET = New RSZX_IPAR_VAR_GET
        ' Asks for hierarchy variables of the base characteristic rather than TechName. DirectCast
        ' throws InvalidCastException if the object is not a SelInfoObject.
        itParam.CHANM = DirectCast(iSelObject, SelInfoObject).BaseCharName
        itParam.VALUEVARS = ""
        itParam.HNODEVARS = ""
        itParam.HIERVARS = "X"
        itParam.DATEVARS = ""
        itParam.VERSVARS = ""
        itParam.INFOCUBE = iSelObject.InfoProviderName
        itParam.SELECTOR_VERSION = "01"  ' Character limit version
        itParam.VARTYP = SELConvert.ToAbap(SELTVariableType.CharAndNode) ' Variables in hierarchy node
        itParams.Add(itParam)

    End Sub


    ' Generate the variable collections as requested
    Private Function GetVariableCollections(ByVal iVariableType As SELTVariableType, ByVal iSelectionParameter As SELTParameterSelection, ByVal iVariables As ISelVariables) As ISelVariables
        ' A Nothing input gives Nothing, not an empty collection, so the result must be checked
        ' before use.
        If iVariables Is Nothing Then
            Return Nothing
        End If

        ' The result goes into a new collection and the input collection is not changed. The
        ' variable objects themselves are added as they are, so the two collections refer to the
        ' same variables.
        Dim lVariables As ISelVariables = New SelVariables("Dummy")

        Select Case iSelectionParameter
            ' SingleValue keeps single-value variables only. The wider modes also accept the
            ' narrower mode they include: MultipleSingle takes single and multiple-single
            ' variables, and SelectOption takes interval and select-option variables. Interval
            ' keeps intervals only, and All keeps everything.
            Case SELTParameterSelection.SingleValue
                For Each lVariable As ISelVariable In iVariables
                    If lVariable.ParameterSelection = SELTParameterSelection.SingleValue Then
                        lVariables.Add(lVariable)
                    End If
                Next
            Case SELTParameterSelection.MultipleSingle
                For Each lVariable As ISelVariable In iVariables
                    If lVariable.ParameterSelection = SELTParameterSelection.SingleValue OrElse _
                        lVariable.ParameterSelection = SELTParameterSelection.MultipleSingle Then
                        lVariables.Add(lVariable)
                    End If
                Next
            Case SELTParameterSelection.Interval
                For Each lVariable As ISelVariable In iVariables
                    If lVariable.ParameterSelection = SELTParameterSelection.Interval Then
                        lVariables.Add(lVariable)
                    End If
                Next
            Case SELTParameterSelection.SelectOption
                For Each lVariable As ISelVariable In iVariables
                    If lVariable.ParameterSelection = SELTParameterSelection.Interval OrElse _
                        lVariable.ParameterSelection = SELTParameterSelection.SelectOption Then
                        lVariables.Add(lVariable)
                    End If
                Next
            Case SELTParameterSelection.All
                For Each lVariable As ISelVariable In iVariables
                    lVariables.Add(lVariable)
                Next
            ' Nil matches no variables and returns an empty collection. Any enum value not handled
            ' above throws.
            Case SELTParameterSelection.Nil
            Case Else
                Throw New Exception("Type of Variable not supported : " & iSelectionParameter)
        End Select

        Return lVariables
    End Function


    ''' <summary>
    ''' Maps positions 1 to 10 to the names used for hierarchy search columns. Positions 1 to 4 and
    ''' 8 to 10 are fixed names, and positions 5 to 7 use the internal, external and long-text names
    ''' that SelDataColumns derives from the info object name. Hashtable.Add throws on an existing
    ''' key, so callers must pass an empty dictionary.
    ''' </summary>
    Private Sub GetHierSearchStructure(ByVal cHierColumns As System.Collections.IDictionary, ByVal iInfoObjectName As String)
        Dim lNewColumnNames As New SelDataColumns(iInfoObjectName)

        cHierColumns.Add(1, "Node Id")
        cHierColumns.Add(2, "Key")
        cHierColumns.Add(3, "Parent Node Id")
        cHierColumns.Add(4, "Parent Key")
        cHierColumns.Add(5, lNewColumnNames.IntColumnName)
        cHierColumns.Add(6, lNewColumnNames.ExtColumnName)
        cHierColumns.Add(7, lNewColumnNames.TextLongColumnName)
        cHierColumns.Add(8, "NodeIObjName")
        cHierColumns.Add(9, "Node Type")
        cHierColumns.Add(10, "Is Parent Node")

    End Sub


    ''' <summary>
    ''' Turns the GET_VALUES reply into pValues. It relies on pColumns from the preceding
    ''' GET_VALUE_STRUCTURE reply for the column names. A reply with no table for this
    ''' characteristic produces an empty DataTable instead of Nothing, so Values is set after every
    ''' call that does not throw.
    ''' </summary>
    Private Sub FillFlatValues(ByVal iString As String, ByVal cInfoObject As ISelInfoObject)
        Dim cDataTable As SelDataTable

        cDataTable = DeSerializeData(iString, cInfoObject.TechName)

        If Not cDataTable Is Nothing Then
            cDataTable.ImportColumnNames(pColumns)
        Else
            cDataTable = New SelDataTable(New DataTable, cInfoObject.TechName)
        End If

        ' For characteristics based on 0TIME, colons are removed from the first two columns of
        ' every row, so a value 12:30:00 is stored as 123000. Each cell is turned into a string
        ' first, so a DBNull cell becomes an empty string.
        If cInfoObject.BaseCharName = "0TIME" Then
            Dim i As Integer
            For i = 0 To cDataTable.DataTable.Rows.Count - 1
                cDataTable.DataTable.Rows(i).Item(0) = cDataTable.DataTable.Rows(i).Item(0).ToString.Replace(":", "")
                cDataTable.DataTable.Rows(i).Item(1) = cDataTable.DataTable.Rows(i).Item(1).ToString.Replace(":", "")
            Next
        End If

        ' SelDataColumns built from TechName supplies the column-name scheme that BindValues later
        ' reads back through ColumnNames, so the grid mapping and the data must use the same
        ' TechName.
        pValues = New SelSelectionValues(cDataTable.DataTable, New SelDataColumns(cInfoObject.TechName), "", "dummy")
    End Sub

    ''' <summary>
    ''' Same steps as FillFlatValues but stores into pSearchResults, with no time handling. A reply
    ''' without a matching table gives an empty result, not Nothing.
    ''' </summary>
    Private Sub FillSearchResults(ByVal iString As String, ByVal cInfoObject As ISelInfoObject)
        Dim cDataTable As SelDataTable

        cDataTable = DeSerializeData(iString, cInfoObject.TechName)

        If Not cDataTable Is Nothing Then
            cDataTable.ImportColumnNames(pColumns)
            pSearchResults = New SelSelectionValues(cDataTable.DataTable, New SelDataColumns(cInfoObject.TechName), "", "dummy")
        Else
            pSearchResults = New SelSelectionValues(New DataTable, New SelDataColumns(cInfoObject.TechName), "", "dummy")
        End If

    End Sub

    Private Sub FillHierSearchResults(ByVal iString As String, ByVal cInfoObject As ISelInfoObject)
        Dim cDataTable As SelDataTable
        ' Uses its own XML path because the hierarchy search reply keeps its rows under a separate
        ' results element, not in the page structure that DeSerializeReturn reads.
        cDataTable = DeSerializeHierSearchResults(iString)

        If cDataTable Is Nothing OrElse cDataTable.DataTable Is Nothing Then
            pHierSearchResults = New SelSelectionValues(New DataTable, New SelDataColumns(cInfoObject.TechName), "", "dummy")
        Else
            cDataTable.ImportColumnNames(pHierColumns)
            ' The third argument is the current name of the second column (index 1), read after
            ' ImportColumnNames has renamed the columns through pHierColumns.
            pHierSearchResults = New SelSelectionValues(cDataTable.DataTable, New SelDataColumns(cInfoObject.TechName), cDataTable.DataTable.Columns(1).ColumnName, "dummy")
        End If
    End Sub

    ''' <summary>
    ''' Clears an existing collection in place, so every other holder of the same reference sees
    ''' it emptied. LoadVariables caches a copy and takes a copy on a hit, which this Clear does
    ''' not reach.
    ''' </summary>
    Private Sub InitializeVariables(ByRef cVariables As ISelVariables)
        If cVariables Is Nothing Then
            cVariables = New SelVariables("Dummy")
        Else
            cVariables.Clear()
        End If
    End Sub

    Private Sub FillVariablesFromTable(ByVal iInfoObject As ISelInfoObject, _
                                       ByVal itValueVars As RSZX_VARIABLESTable, ByVal itHNodeVars As RSZX_VARIABLESTable, ByVal itHierVars As RSZX_VARIABLESTable, _
                                       ByVal itVersVars As RSZX_VARIABLESTable, ByVal itDateVars As RSZX_VARIABLESTable, ByVal iInitializeVariablesTable As Boolean)
        ' With iInitializeVariablesTable False, new variables are appended to the ones already in
        ' pAllVariables. LoadVariables does this for its second, base-characteristic pass and for
        ' 0HIER_VERS and 0DATE. In every section, a variable whose Uid is already present is
        ' skipped, so the first occurrence wins.
        If iInitializeVariablesTable = True Or pAllVariables Is Nothing Then
            Call InitializeVariables(pAllVariables)
        End If

        Dim isVar As RSZX_VARIABLES
        Dim lSelVar As SelVariable
        ' Read once per call. It only affects the value-variable loop below.
        Dim isFilterArea As Boolean = SELContextFactory.ContextQDIsFilterArea()
        Dim lRemove As Boolean = False

        ' Get Value Variables
        For Each isVar In itValueVars
            lSelVar = New SelVariable
            Call Me.FillVariable(lSelVar, SELTVariableType.Characteristic, isVar, iInfoObject.IsDate, iInfoObject.IsVersion)
            ' lRemove is True when the variable should be added, which is when its Uid is new. In
            ' the filter area, a new characteristic variable with ProcessingType 1 and FLAGR 7
            ' (the two constants) is switched to False and left out. ProcessingType 1 with any
            ' other FLAGR is still added.
            lRemove = Not pAllVariables.Contains(lSelVar.Uid)
            If lRemove Then
                If isFilterArea Then
                    If lSelVar.VariableType = SELTVariableType.Characteristic Then
                        ' CInt throws if ProcessingType or FLAGR cannot be converted to an
                        ' integer, which stops the whole fill part-way through.
                        If CInt(lSelVar.ProcessingType) = CURRENT_MEMEBER_PROTYPE AndAlso CInt(lSelVar.FLAGR) = CURRENT_MEMEBER_FLAGR Then
                            lRemove = False
                        End If
                    End If
                End If
            End If
            If lRemove Then
                pAllVariables.Add(lSelVar)
            End If
        Next

        ' Get Hier Variables
        For Each isVar In itHierVars
            lSelVar = New SelVariable
            ' Hierarchy and node variables take the info object's own IsDate and IsVersion flags,
            ' as value variables do.
            Call Me.FillVariable(lSelVar, SELTVariableType.Hierarchy, isVar, iInfoObject.IsDate, iInfoObject.IsVersion)
            If Not pAllVariables.Contains(lSelVar.Uid) = True Then
                pAllVariables.Add(lSelVar)
            End If
        Next

        ' Get HierNode Variables
        For Each isVar In itHNodeVars
            lSelVar = New SelVariable
            Call Me.FillVariable(lSelVar, SELTVariableType.HierarchyNode, isVar, iInfoObject.IsDate, iInfoObject.IsVersion)
            If Not pAllVariables.Contains(lSelVar.Uid) = True Then
                pAllVariables.Add(lSelVar)
            End If
        Next

        ' Get Date Variables
        If iInfoObject.IsDate = False Then
            ' Date variables are read only when the info object is not a date itself. Each one is
            ' stored as a Characteristic variable with IsDate True and IsVersion False.
            For Each isVar In itDateVars
                lSelVar = New SelVariable
                Call Me.FillVariable(lSelVar, SELTVariableType.Characteristic, isVar, True, False)
                If Not pAllVariables.Contains(lSelVar.Uid) = True Then
                    pAllVariables.Add(lSelVar)
                End If
            Next
        End If

        ' Get Version Variables
        If iInfoObject.IsVersion = False Then
            ' Version variables are read only when the info object is not a version itself. Each
            ' one is stored with IsVersion True and IsDate False.
            For Each isVar In itVersVars
                lSelVar = New SelVariable
                Call Me.FillVariable(lSelVar, SELTVariableType.Characteristic, isVar, False, True)
                If Not pAllVariables.Contains(lSelVar.Uid) = True Then
                    pAllVariables.Add(lSelVar)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies one backend row onto the variable. VPARSEL and CONTEXT_FREE are converted through
    ''' SELConvert, and the other fields are copied as they are. Uid must be set here before
    ''' FillVariablesFromTable calls Contains on it.
    ''' </summary>
    Private Sub FillVariable(ByVal cVariable As SelVariable, ByVal iVariabletype As SELTVariableType, ByVal isVar As RSZX_VARIABLES, Optional ByVal iIsDate As Boolean = False, Optional ByVal iIsVersion As Boolean = False)
        cVariable.VariableType = iVariabletype
        cVariable.IsDate = iIsDate
        cVariable.IsVersion = iIsVersion
        cVariable.Uid = isVar.VARUNIID
        cVariable.TechName = isVar.VNAM
        cVariable.LongText = isVar.TEXT
        cVariable.ParameterSelection = SELConvert.ToParameterSelection(isVar.VPARSEL)
        cVariable.IsContextFree = SELConvert.ToBoolean(isVar.CONTEXT_FREE)
        cVariable.ProcessingType = isVar.VPROCTP
        cVariable.FLAGR = isVar.FLAGR
    End Sub


    ''' <summary>
    ''' Replaces pHierValues with a new collection on every call, so children loaded earlier through
    ''' LoadChildNodes are dropped. iHierarchy is not read. An empty reply string makes
    ''' DeSerializeReturn return Nothing, and the member access below then throws.
    ''' </summary>
    Private Sub FillHierNodeData(ByVal iString As String, ByVal iHierarchy As ISelHierarchy)
        Dim deserHierNodes As BExSelectorDeSer_HierNodeDetail()
        Dim singleNode As BExSelectorDeSer_HierNodeDetail

        deserHierNodes = Me.DeSerializeReturn(iString).HierarchyNodes.HierNodeDetail

        pHierValues = New SelHierNodeValues("dummy")

        For Each singleNode In deserHierNodes
            Me.FillHierNodeDetails(singleNode, pHierValues)
        Next
    End Sub

    ''' <summary>
    ''' Appends to the parent's existing Children without clearing them first. Whether loading the
    ''' same parent twice gives duplicates depends on how Children.Add treats repeated nodes.
    ''' </summary>
    Private Sub FillChildNodeData(ByVal iString As String, ByVal cParentNode As ISelHierNodeValue)
        Dim singleNode As BExSelectorDeSer_HierNodeDetail

        Dim deserHierNodes As BExSelectorDeSer_HierNodeDetail() = Me.DeSerializeReturn(iString).HierarchyNodes.HierNodeDetail

        For Each singleNode In deserHierNodes
            Me.FillHierNodeDetails(singleNode, cParentNode.Children)
        Next

    End Sub


    ''' <summary>
    ''' Maps one node: CHAVL becomes InternalValue, CHAVL_EXT becomes TechName and RELATKEY becomes
    ''' ParentKey. The reply order decides the order in the collection.
    ''' </summary>
    Private Sub FillHierNodeDetails(ByVal iHierNodeDetail As BExSelectorDeSer_HierNodeDetail, ByVal cHierNodes As ISelHierNodeValues)

        Dim lSelHierNodeValue As New SelHierNodeValue

        lSelHierNodeValue.NodeKey = iHierNodeDetail.NODEKEY

        lSelHierNodeValue.InternalValue = iHierNodeDetail.CHAVL
        lSelHierNodeValue.TechName = iHierNodeDetail.CHAVL_EXT

        ' When the long text only repeats the external key, ignoring leading and trailing spaces,
        ' it is wrapped in single quotes. Key A100 with text A100 is shown as 'A100', so a bare
        ' key can be told apart from a real text.
        If Trim(iHierNodeDetail.CHAVL_EXT) = Trim(iHierNodeDetail.TXTLG) Then
            lSelHierNodeValue.LongText = "'" & iHierNodeDetail.TXTLG & "'"
        Else
            lSelHierNodeValue.LongText = iHierNodeDetail.TXTLG
        End If
        lSelHierNodeValue.ParentKey = iHierNodeDetail.RELATKEY
        lSelHierNodeValue.NodeIObjName = iHierNodeDetail.NIOBJNM
        ' HasChildren is only set to True here. A node not flagged as a node keeps whatever
        ' default SelHierNodeValue gives it.
        If SELConvert.ToBoolean(iHierNodeDetail.IS_NODE) = True Then
            lSelHierNodeValue.HasChildren = True
        End If

        cHierNodes.Add(lSelHierNodeValue)

    End Sub

    ''' <summary>
    ''' Rebuilds the info object's metadata from a GET_META_DATA reply. Attributes are cleared
    ''' first, scalar flags come from OtherMetaData, and then every MetaData entry is dispatched by
    ''' its ROLE. Because the attributes are cleared before parsing, a reply that fails to parse
    ''' leaves the object with no attributes.
    ''' </summary>
    Private Sub FillMetaData(ByVal iString As String, ByVal cInfoObject As ISelInfoObject)
        Dim deserMetaData As BExSelectorDeSer_MetaData
        Dim deserOtherMetaData As BExSelectorDeSer_OtherMetaData

        cInfoObject.Attributes.Clear()

        ' Start deserialisation
        Dim lMetaData As SelSelectorDeSer_MetaDataTables = Me.DeSerializeReturn(iString).MetaDataTables

        ' OTHER DATA
        deserOtherMetaData = lMetaData.OtherMetaData
        ' AllowedReadModes comes from the page-level ReadMode, not from OtherMetaData. The
        ' Planning check further down iterates over it, so it must be set first.
        cInfoObject.AllowedReadModes = SELConvert.ToAllowedReadModes(lMetaData.ReadMode)
        cInfoObject.BaseCharName = deserOtherMetaData.CHABASNM
        cInfoObject.IsTimeDependent = SELConvert.ToBoolean(deserOtherMetaData.HIENMTFL)
        cInfoObject.IsStructureTimeDependent = SELConvert.ToBoolean(deserOtherMetaData.HIENDTFL)
        cInfoObject.IsVersionDependent = SELConvert.ToBoolean(deserOtherMetaData.HIEVERFL)
        cInfoObject.AllowHierarchies = SELConvert.ToBoolean(deserOtherMetaData.HIETABFL)
        cInfoObject.IsTempHierJoinAllowed = SELConvert.ToBoolean(deserOtherMetaData.HIETJOINFL)
        cInfoObject.AllowVariableOffset = SELConvert.ToVarOffsetAllowed(deserOtherMetaData.DATATP)
        cInfoObject.AllowLowerCase = SELConvert.ToBoolean(deserOtherMetaData.LOWERCASE)
        cInfoObject.DataType = deserOtherMetaData.DATATP

        ' Read Mode proposals should initialize the default setting
        If deserOtherMetaData.F4DEFAULT <> "" Then
            ' F4DEFAULT only recognises M and D. Any other non-empty code leaves
            ' QueryDesignTimeReadMode unchanged.
            If deserOtherMetaData.F4DEFAULT = "M" Then
                cInfoObject.QueryDesignTimeReadMode = SELTReadMode.MasterData
            ElseIf deserOtherMetaData.F4DEFAULT = "D" Then
                cInfoObject.QueryDesignTimeReadMode = SELTReadMode.Dimension
            End If
        End If
        If deserOtherMetaData.F4QUERYEXEC <> "" Then
            ' F4QUERYEXEC also recognises Q for Query. An unknown code keeps the previous
            ' QueryRunTimeReadMode, which is then what an unset ReadMode receives below.
            If deserOtherMetaData.F4QUERYEXEC = "M" Then
                cInfoObject.QueryRunTimeReadMode = SELTReadMode.MasterData
            ElseIf deserOtherMetaData.F4QUERYEXEC = "D" Then
                cInfoObject.QueryRunTimeReadMode = SELTReadMode.Dimension
            ElseIf deserOtherMetaData.F4QUERYEXEC = "Q" Then
                cInfoObject.QueryRunTimeReadMode = SELTReadMode.Query
            End If
        End If
        ' A read mode that is already chosen is kept; only an unset (Default) one takes the
        ' run-time proposal. This must stay after the F4QUERYEXEC block so that the proposal
        ' is current.
        If cInfoObject.ReadMode = SELTReadMode.Default Then
            cInfoObject.ReadMode = cInfoObject.QueryRunTimeReadMode
        End If
        ' When SELConvert.IsReadModePRequired holds and more than one read mode is allowed,
        ' Planning replaces whatever ReadMode was set above, provided Planning is in the list.
        ' With a single allowed mode nothing changes, even if that mode is Planning.
        If SELConvert.IsReadModePRequired AndAlso cInfoObject.AllowedReadModes.Length > 1 Then
            For Each readMode As SELTReadMode In cInfoObject.AllowedReadModes
                If readMode = SELTReadMode.Planning Then
                    cInfoObject.ReadMode = SELTReadMode.Planning
                    Exit For
                End If
            Next
        End If

        If deserOtherMetaData.CHAPRSNT <> "" Then
            ' An empty CHAPRSNT leaves PresentationType and TextType as they were before this
            ' load.
            SELConvert.ToPresentationType(deserOtherMetaData.CHAPRSNT, cInfoObject.PresentationType, cInfoObject.TextType)
        End If

        '   and every information object , compounding/peer objects and attributes 
        For Each deserMetaData In lMetaData.MetaData
            ' IOBJ entries fill the info object itself, and ATTR and COMP entries each become an
            ' attribute. Entries with any other role are ignored. Several IOBJ entries would each
            ' overwrite the same fields, so the last one wins.
            Select Case deserMetaData.ROLE
                Case "IOBJ"
                    Me.FillObjMetaData(deserMetaData, cInfoObject)
                Case "ATTR"
                    Me.FillAttrMetaData(deserMetaData, cInfoObject)
                Case "COMP"
                    ' Temporarily handle compounds as attributes until +I/+K are not supported through value channel
                    Me.FillAttrMetaData(deserMetaData, cInfoObject)

            End Select
        Next

    End Sub

    ''' <summary>
    ''' Pairs the i-th hierarchy detail with the i-th MetaData entry, which supplies the date object
    ''' name and date text. cHierarchies is cleared before parsing, so a reply that fails to parse
    ''' leaves it empty rather than unchanged.
    ''' </summary>
    Private Sub FillHierMetaData(ByVal iString As String, ByVal cHierarchies As ISelHierarchies)
        Dim deserHierMetaData As BExSelectorDeSer_HierDetail()
        Dim singleHierDetail As BExSelectorDeSer_HierDetail
        Dim singleHierDateDetail As BExSelectorDeSer_MetaData
        Dim index As Integer = 0

        cHierarchies.Clear()

        Dim lPage As SelSelectorDeSer_Page = Me.DeSerializeReturn(iString)

        ' Start deserialisation 
        deserHierMetaData = lPage.HierarchyMetaData.HierDetail

        Dim lMetaData As SelSelectorDeSer_MetaDataTables = lPage.MetaDataTables

        ' Deserialize Date metadata
        For Each singleHierDetail In deserHierMetaData
            ' Example: three hierarchies and two MetaData entries give hierarchies 0 and 1 their
            ' own entries, and hierarchy 2 empty IOBJNM and IOBJ_TEXT.
            If index <= lMetaData.MetaData.Length - 1 Then
                singleHierDateDetail = lMetaData.MetaData(index)
            Else
                singleHierDateDetail.IOBJ_TEXT = String.Empty
                singleHierDateDetail.IOBJNM = String.Empty
            End If
            Me.FillHierarchyDetails(singleHierDetail, singleHierDateDetail, cHierarchies)
            index = index + 1
        Next

    End Sub

    ''' <summary>
    ''' Duplicates are decided by SelHierarchy.Key, which is built from the name, version and date
    ''' object passed to the constructor. A later detail with the same key is dropped, so the first
    ''' one in the reply is kept.
    ''' </summary>
    Private Sub FillHierarchyDetails(ByVal iHierDetail As BExSelectorDeSer_HierDetail, ByVal iHierDates As BExSelectorDeSer_MetaData, ByVal cHierarchies As ISelHierarchies)
        Dim lHierarchy As SelHierarchy
        Dim lHierTechName As String
        lHierTechName = iHierDetail.HIENM
        lHierarchy = New SelHierarchy(lHierTechName, iHierDetail.VERSION, iHierDates.IOBJNM)
        lHierarchy.HierId = iHierDetail.HIEID
        lHierarchy.LongText = iHierDetail.TXTLG
        lHierarchy.HierSID = iHierDetail.HIESID
        lHierarchy.HierSVER = iHierDetail.SVER
        lHierarchy.DateToExt = iHierDates.IOBJ_TEXT
        lHierarchy.Version = iHierDetail.VERSION

        ' Avoid Duplicates
        If cHierarchies.Contains(lHierarchy.Key) = False Then
            cHierarchies.Add(lHierarchy)
        End If

    End Sub


    Private Sub FillObjMetaData(ByVal iDeSer_ObjMetaData As BExSelectorDeSer_MetaData, ByVal cInfoObject As SelInfoObject)
        Try
            ' The three text-exists flags are only ever set to True here, never reset. A text
            ' reported by an earlier load therefore stays marked, while AllowTextSearch and
            ' AllowValueHelp below are overwritten on every call.
            If iDeSer_ObjMetaData.ShortText.SUPPORTS_RETURN = "X" Then cInfoObject.TextObject.ShortTextExist = True
            If iDeSer_ObjMetaData.MediumText.SUPPORTS_RETURN = "X" Then cInfoObject.TextObject.MediumTextExist = True
            If iDeSer_ObjMetaData.LongText.SUPPORTS_RETURN = "X" Then cInfoObject.TextObject.LongTextExist = True

            ' Text search is allowed when any one of the three text lengths supports selection.
            If iDeSer_ObjMetaData.ShortText.SUPPORTS_SELECTION = "X" Or _
                    iDeSer_ObjMetaData.MediumText.SUPPORTS_SELECTION = "X" Or _
                        iDeSer_ObjMetaData.LongText.SUPPORTS_SELECTION = "X" Then
                cInfoObject.AllowTextSearch = True
            Else
                cInfoObject.AllowTextSearch = False
            End If

            If iDeSer_ObjMetaData.VALUEHELP_ALLOWED = "X" Then
                cInfoObject.AllowValueHelp = True
            Else
                cInfoObject.AllowValueHelp = False
            End If

            cInfoObject.LongText = iDeSer_ObjMetaData.IOBJ_TEXT
            cInfoObject.IsCompoundCharacteristic = SELConvert.ToBoolean(iDeSer_ObjMetaData.IS_COMPOUND)
            cInfoObject.FillTextTypes(iDeSer_ObjMetaData)

            ' AllowTrex, like the text flags, is only switched on here, never off.
            If iDeSer_ObjMetaData.SUPPORTS_TREX = "X" Then
                cInfoObject.AllowTrex = True
            End If

            cInfoObject.FillOperators(iDeSer_ObjMetaData)
            ' MetaDataLoaded is set last. Any exception before this point leaves the flag
            ' unchanged and is rethrown wrapped in SelSelectorException.
            cInfoObject.MetaDataLoaded = True
        Catch ex As Exception
            Throw New SelSelectorException(ex)
        End Try


    End Sub

    ''' <summary>
    ''' Only entries flagged AUTHORIZED become attributes, and the others are dropped without
    ''' notice. Each new attribute is appended through AddAttribute, so attribute order follows the
    ''' reply until FillAttributeSettings moves the visible ones.
    ''' </summary>
    Private Sub FillAttrMetaData(ByVal iDeSer_ObjMetaData As BExSelectorDeSer_MetaData, ByVal cInfoObject As SelInfoObject)
        Try
            If SELConvert.ToBoolean(iDeSer_ObjMetaData.AUTHORIZED) Then
                Dim lAttribute As ISelAttribute

                lAttribute = New SelAttribute(iDeSer_ObjMetaData.IOBJNM)

                lAttribute.Role = iDeSer_ObjMetaData.ROLE
                lAttribute.LongText = iDeSer_ObjMetaData.IOBJ_TEXT

                If iDeSer_ObjMetaData.ShortText.SUPPORTS_RETURN = "X" Then DirectCast(lAttribute, SelAttribute).TextObject.ShortTextExist = True
                If iDeSer_ObjMetaData.MediumText.SUPPORTS_RETURN = "X" Then DirectCast(lAttribute, SelAttribute).TextObject.MediumTextExist = True
                If iDeSer_ObjMetaData.LongText.SUPPORTS_RETURN = "X" Then DirectCast(lAttribute, SelAttribute).TextObject.LongTextExist = True

                If iDeSer_ObjMetaData.VALUEHELP_ALLOWED = "X" Then
                    lAttribute.AllowValueHelp = True
                Else
                    lAttribute.AllowValueHelp = False
                End If

                DirectCast(lAttribute, SelAttribute).FillTextTypes(iDeSer_ObjMetaData)
                DirectCast(lAttribute, SelAttribute).FillOperators(iDeSer_ObjMetaData)
                lAttribute.MetaDataLoaded = True
                cInfoObject.AddAttribute(lAttribute)

            End If
        Catch ex As Exception
            Throw New SelSelectorException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Parses the reply through SelDataSet and returns its first table for the named object. A
    ''' result of Nothing is turned into an empty table by FillFlatValues and FillSearchResults,
    ''' while FetchValues stores it as it is in pValueTable.
    ''' </summary>
    Private Function DeSerializeData(ByVal iString As String, ByVal iInfoObjName As String) As SelDataTable
        Try
            Dim dataSet As SelDataSet
            dataSet = New SelDataSet(iString)
            Return dataSet.FirstItem(iInfoObjName)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Extracts the S_HIER_SEARCH_RESULTS element and lets DataSet.ReadXml infer a schema from it,
    ''' then returns the RSMD_RS_S_HIERNODE table. If the element is missing, resultsNode is Nothing
    ''' and OuterXml throws, which reaches the caller as SelSelectorException. If inference produces
    ''' no table of that name, the wrapper holds Nothing and FillHierSearchResults uses an empty
    ''' table instead.
    ''' </summary>
    Private Function DeSerializeHierSearchResults(ByVal iString As String) As SelDataTable

        Try
            ' *2 Sync: Delete all Control-Characters (Acc. to XML-Standard, see Rec. XML-V1.0-3rd Edit.) - Change (Issue: 58016(CTS: xxxxx))
            iString = SELConvert.DeleteControlCharactersInString(iString)

            Dim daSet As DataSet = New DataSet

            Dim doc As XmlDocument = New XmlDocument
            ' XmlResolver is cleared on both the document and the reader, so no external DTDs or
            ' entities are loaded while the reply is parsed.
            doc.XmlResolver = Nothing
            doc.LoadXml(iString)

            Dim resultsNode As XmlNode = doc.GetElementsByTagName("S_HIER_SEARCH_RESULTS").Item(0)
            Dim reader As XmlTextReader = New XmlTextReader(resultsNode.OuterXml, XmlNodeType.Element, Nothing)
            reader.XmlResolver = Nothing

            daSet.ReadXml(reader, XmlReadMode.InferSchema)
            ' CaseSensitive is set after ReadXml, so it affects later comparisons and lookups on
            ' the loaded tables, not the schema inference.
            daSet.CaseSensitive = True
            Return New SelDataTable(daSet.Tables("RSMD_RS_S_HIERNODE"), "")

        Catch ex As Exception
            Throw New SelSelectorException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the position-to-name map that ImportColumnNames uses. Each entry becomes
    ''' ROLE_IOBJNM_PRSNT under its POSITION, so role IOBJ, object MAT and presentation P give
    ''' IOBJ_MAT_P.
    ''' </summary>
    Private Function GetValuesStructure(ByVal iString As String) As System.Collections.IDictionary
        Dim col As System.Collections.IDictionary = Nothing
        Try
            col = New System.Collections.Hashtable

            Dim deserValueStruct As SelSelectorDeSer_ValuesStruct

            For Each deserValueStruct In Me.DeSerializeReturn(iString).ValuesStructArray
                col.Add(deserValueStruct.POSITION, deserValueStruct.ROLE & "_" & deserValueStruct.IOBJNM & "_" & deserValueStruct.PRSNT)
            Next

        Catch ex As Exception
            ' Do Nothing Just don't show values
        End Try

        ' Any failure stops filling and returns the map as built so far, possibly empty: a
        ' duplicate POSITION, an empty reply (DeSerializeReturn returns Nothing) or a bad parse.
        ' LoadValues and LoadSearchResults treat a Count of 0 as "no values" and skip the
        ' GET_VALUES request.
        Return col
    End Function


    ''' <summary>
    ''' Central parser for page-shaped replies. It finds the first PAGE element and deserializes it
    ''' into SelSelectorDeSer_Page. An empty string returns Nothing, so every caller that reads a
    ''' member of the result directly throws NullReferenceException on an empty reply.
    ''' </summary>
    Private Function DeSerializeReturn(ByVal iString As String) As SelSelectorDeSer_Page
        Dim serializer As XmlSerializer
        Dim pageNode As XmlNode
        Dim doc As New XmlDocument
        Dim result As SelSelectorDeSer_Page

        If iString = String.Empty Then
            Return Nothing
        Else
            Try

                ' These three characters are removed before LoadXml because XML 1.0 does not allow
                ' them in a document, and LoadXml would reject the whole reply.
                iString = iString.Replace(Chr(11).ToString(), "")
                iString = iString.Replace(Chr(30).ToString(), "")
                iString = iString.Replace(Chr(25).ToString(), "")

                doc.XmlResolver = Nothing
                doc.LoadXml(iString)
                ' A new XmlSerializer is constructed on every call.
                serializer = New XmlSerializer(GetType(SelSelectorDeSer_Page))
                ' If no PAGE element exists, pageNode is Nothing and the next line throws
                ' NullReferenceException, which is logged and rethrown.
                pageNode = doc.GetElementsByTagName("PAGE").Item(0)

                Dim reader As XmlTextReader = New XmlTextReader(pageNode.OuterXml, XmlNodeType.Element, Nothing)
                reader.XmlResolver = Nothing
                result = CType(serializer.Deserialize(reader), SelSelectorDeSer_Page)

            Catch ex As Exception
                ' Only the stack trace is logged, under this class name and method name, and the
                ' same exception is then rethrown to the caller.
                SELErrorHandler.LogError(Me.pClassName, "DeSerializeReturn", ex.StackTrace)
                Throw ex

            End Try

            Return result
        End If
    End Function


    ''' <summary>
    ''' Numbers visible attributes only. With A visible, B hidden and C visible, A gets subscript 1
    ''' and C gets 2. Each text flag is sent only when it is True, so missing subscripts for a flag
    ''' mean False.
    ''' </summary>
    Private Sub FillAttrNameTable(ByRef iParameter As SelParameter, ByVal iAttrList As ISelAttributes)
        Dim lAttribute As SelAttribute
        Dim subscript As Integer = 1

        ' Get Selection Tables
        For Each lAttribute In iAttrList
            If lAttribute.Visible Then
                iParameter.Add("ATTRIB_NAME", subscript, lAttribute.TechName)
                iParameter.Add("ATTRIB_ROLE", subscript, lAttribute.Role)
                If lAttribute.TextObject.LongTextExist = True Then
                    iParameter.Add("LONG_TEXT", subscript, "X")
                End If
                If lAttribute.TextObject.MediumTextExist = True Then
                    iParameter.Add("MEDIUM_TEXT", subscript, "X")
                End If
                If lAttribute.TextObject.ShortTextExist = True Then
                    iParameter.Add("SHORT_TEXT", subscript, "X")
                End If

                subscript = subscript + 1
            End If
        Next
    End Sub


    ''' <summary>
    ''' Flattens the VH parameters into subscripted SELDR_* entries, one subscript per SelDr row.
    ''' The nested lists (EQSID, NODEDR nodes, range rows and table rows) each number from 1 again
    ''' for every SelDr. With two SelDr rows, the second row's EQSID entries therefore reuse
    ''' subscripts 1, 2 and so on.
    ''' </summary>
    Private Sub FillSelDrTable(ByRef cParameter As SelParameter, ByVal iVHParams As SelVHParameters)

        If iVHParams Is Nothing Then
            Exit Sub
        End If

        If iVHParams.VHParameters.Equals(Nothing) Then
            Exit Sub
        End If

        If iVHParams.VHParameters.SelDr Is Nothing Then
            Exit Sub
        End If

        ' Starts at 0 and is increased at the top of the loop, so the first SelDr is subscript 1.
        Dim subscript As Integer = 0

        ' Get Selection Tables
        For Each selDr As SelVHParameters.Sel_SelDr In iVHParams.VHParameters.SelDr
            subscript = subscript + 1
            cParameter.Add("SELDR_FEMS", subscript, selDr.FEMS)
            cParameter.Add("SELDR_CHANM", subscript, selDr.CHANM)
            cParameter.Add("SELDR_CHANMID", subscript, selDr.CHANMID)
            cParameter.Add("SELDR_SID", subscript, selDr.SID)
            cParameter.Add("SELDR_SELTYP", subscript, selDr.SELTYP)
            cParameter.Add("SELDR_CUM_USED", subscript, selDr.CUM_USED)
            cParameter.Add("SELDR_NCUM_USED", subscript, selDr.NCUM_USED)
            cParameter.Add("SELDR_FEMSN", subscript, selDr.FEMSN)
            cParameter.Add("SELDR_FDIBFL", subscript, selDr.FDIBFL)
            cParameter.Add("SELDR_CONSTSEL", subscript, selDr.CONSTSEL)
            cParameter.Add("SELDR_STRUC", subscript, selDr.STRUC)
            cParameter.Add("SELDR_LOCK", subscript, selDr.LOCK)

            ' Restarts for every SelDr, so EQSID subscripts count within one SelDr only.
            Dim eqSidSubscript As Integer = 0
            For Each eqSid As SelVHParameters.Sel_Sids In selDr.EqSids
                eqSidSubscript = eqSidSubscript + 1
                cParameter.Add("SELDR_EQSID", eqSidSubscript, eqSid.RSSID)
            Next

            ' The NODEDR scalar fields share the SelDr subscript, while the node list below keeps
            ' its own counter.
            cParameter.Add("SELDR_NODEDR_HIESID", subscript, selDr.NODEDR.HIESID)
            cParameter.Add("SELDR_NODEDR_SVER", subscript, selDr.NODEDR.SVER)
            cParameter.Add("SELDR_NODEDR_RESOLVE", subscript, selDr.NODEDR.RESOLVE)
            cParameter.Add("SELDR_NODEDR_HIEUNIQUE", subscript, selDr.NODEDR.HIEUNIQUE)
            cParameter.Add("SELDR_NODEDR_BUFL", subscript, selDr.NODEDR.BUFL)
            cParameter.Add("SELDR_NODEDR_MAXLEVEL", subscript, selDr.NODEDR.MAXLEVEL)
            cParameter.Add("SELDR_NODEDR_RETURNL_C", subscript, selDr.NODEDR.RETURNL_C)
            cParameter.Add("SELDR_NODEDR_EXCL", subscript, selDr.NODEDR.EXCL)

            Dim nodeDrSubscript As Integer = 0
            For Each nodeDr As SelVHParameters.Sel_NodeDr In selDr.NODEDR.NodeDrs
                nodeDrSubscript = nodeDrSubscript + 1
                cParameter.Add("SELDR_NODEDR_SNID", nodeDrSubscript, nodeDr.SNID)
                cParameter.Add("SELDR_NODEDR_NODELEVEL", nodeDrSubscript, nodeDr.NODELEVEL)
                cParameter.Add("SELDR_NODEDR_SID", nodeDrSubscript, nodeDr.SID)
                cParameter.Add("SELDR_NODEDR_RETURNLEVEL", nodeDrSubscript, nodeDr.RETURNLEVEL)
                cParameter.Add("SELDR_NODEDR_FLAG", nodeDrSubscript, nodeDr.FLAG)
            Next

            ' KEYFL1 is sent once per SelDr under the SelDr subscript. The range rows that follow
            ' are numbered separately.
            cParameter.Add("SELDR_RANGE_KEYFL1", subscript, selDr.RANGE.KEYFL1)

            Dim rangeSidSubscript As Integer = 0
            For Each rangeSid As SelVHParameters.Sel_RangeSID In selDr.RANGE.Range
                rangeSidSubscript = rangeSidSubscript + 1
                ' Each range row is sent twice. The first copy uses names suffixed with the
                ' SelDr's CHANM and is numbered from 1 within that SelDr. The second uses
                ' unsuffixed names numbered subscript plus row number: two SelDr rows with two
                ' ranges each give 2 and 3 for the first and 3 and 4 for the second.
                cParameter.Add("SELDR_RANGE_SIGN_" & selDr.CHANM, rangeSidSubscript, rangeSid.SIGN)
                cParameter.Add("SELDR_RANGE_OPT_" & selDr.CHANM, rangeSidSubscript, rangeSid.OPT)
                cParameter.Add("SELDR_RANGE_LOW_" & selDr.CHANM, rangeSidSubscript, rangeSid.LOW)
                cParameter.Add("SELDR_RANGE_HIGH_" & selDr.CHANM, rangeSidSubscript, rangeSid.HIGH)
                cParameter.Add("SELDR_RANGE_SIDLOW_" & selDr.CHANM, rangeSidSubscript, rangeSid.SIDLOW)
                cParameter.Add("SELDR_RANGE_SIDHIGH_" & selDr.CHANM, rangeSidSubscript, rangeSid.SIDHIGH)
                cParameter.Add("SELDR_RANGE_LOWFLAG_" & selDr.CHANM, rangeSidSubscript, rangeSid.LOWFLAG)
                cParameter.Add("SELDR_RANGE_HIGHFLAG_" & selDr.CHANM, rangeSidSubscript, rangeSid.HIGHFLAG)
                cParameter.Add("SELDR_RANGE_KEYFL_" & selDr.CHANM, rangeSidSubscript, rangeSid.KEYFL)

                cParameter.Add("SELDR_RANGE_SIGN", subscript + rangeSidSubscript, rangeSid.SIGN)
                cParameter.Add("SELDR_RANGE_OPT", subscript + rangeSidSubscript, rangeSid.OPT)
                cParameter.Add("SELDR_RANGE_LOW", subscript + rangeSidSubscript, rangeSid.LOW)
                cParameter.Add("SELDR_RANGE_HIGH", subscript + rangeSidSubscript, rangeSid.HIGH)
                cParameter.Add("SELDR_RANGE_SIDLOW", subscript + rangeSidSubscript, rangeSid.SIDLOW)
                cParameter.Add("SELDR_RANGE_SIDHIGH", subscript + rangeSidSubscript, rangeSid.SIDHIGH)
                cParameter.Add("SELDR_RANGE_LOWFLAG", subscript + rangeSidSubscript, rangeSid.LOWFLAG)
                cParameter.Add("SELDR_RANGE_HIGHFLAG", subscript + rangeSidSubscript, rangeSid.HIGHFLAG)
                cParameter.Add("SELDR_RANGE_KEYFL", subscript + rangeSidSubscript, rangeSid.KEYFL)
            Next

            Dim tablDrSubscript As Integer = 0
            ' Table rows are numbered from 1 within each SelDr, like EQSID and node rows.
            For Each tablDr As SelVHParameters.Sel_TablDr In selDr.TableDr
                tablDrSubscript = tablDrSubscript + 1
                cParameter.Add("SELDR_TABLDR_TABLNM", tablDrSubscript, tablDr.TABLNM)
                cParameter.Add("SELDR_TABLDR_TABFIELD", tablDrSubscript, tablDr.TABFIELD)
                cParameter.Add("SELDR_TABLDR_KEYFL", tablDrSubscript, tablDr.KEYFL)

            Next
        Next
    End Sub


    ''' <summary>
    ''' Sends one triple (flag, parameter selection, sign) per condition whose ValueFlag is not Nil.
    ''' The subscript is the array index plus 1, so skipped conditions leave gaps: conditions [Nil,
    ''' Value] send subscript 2 only. Returns True when any sent condition is a hierarchy node,
    ''' which LoadHistory uses to send a blank HIENM.
    ''' </summary>
    Private Function FillPersValueFilter(ByRef iParameter As SelParameter, ByVal iSelConditions() As SelPersFilterCondition) As Boolean
        Dim nodePresent As Boolean = False
        Dim selCondition As SelPersFilterCondition
        Dim i As Integer = 0

        If Not iSelConditions Is Nothing AndAlso iSelConditions.Length > 0 Then
            For i = 0 To iSelConditions.Length - 1
                selCondition = iSelConditions(i)

                If selCondition.ValueFlag <> SELTPersValFlag.Nil Then
                    iParameter.Add("PERS_LOW_FLAG", i + 1, SELConvert.ToAbap(selCondition.ValueFlag))
                    iParameter.Add("PERS_PARSEL", i + 1, SELConvert.ToAbap(selCondition.ParameterSelection))
                    iParameter.Add("FILTER_SIGN", i + 1, SELConvert.ToAbap(selCondition.Sign))

                    If selCondition.ValueFlag = SELTPersValFlag.HierNode Then
                        nodePresent = True
                    End If
                End If
            Next
        End If

        Return nodePresent
    End Function


    ''' <summary>
    ''' Returns True on both paths. An empty or Nothing condition set just adds no FILTER_ entries,
    ''' and the caller still sends the request. iInfoObject is not read.
    ''' </summary>
    Private Function FillSelectionConditions(ByRef iParameter As SelParameter, ByVal iSelConditions As ISelSelectionConditions, ByVal iInfoObject As ISelInfoObject) As Boolean
        If iSelConditions Is Nothing OrElse iSelConditions.Count < 1 Then
            Return True
        End If

        Dim lSelectionCondition As ISelSelectionCondition
        Dim subscript As Integer
        Dim lSelLowValue As String
        subscript = 1
        For Each lSelectionCondition In iSelConditions
            lSelLowValue = lSelectionCondition.LowValue
            iParameter.Add("FILTER_IOBJNM", subscript, lSelectionCondition.ObjName)
            iParameter.Add("FILTER_SIGN", subscript, SELConvert.ToAbap(lSelectionCondition.Sign))
            ' For ContainsPattern, a value with no asterisk is wrapped on both sides, so ab
            ' becomes *ab*, while a*b is sent unchanged. A Nothing value stays Nothing here,
            ' whereas the hierarchy search sends a lone asterisk in that case.
            If lSelectionCondition.Operator = SELTOperatorType.ContainsPattern Then
                If Not lSelLowValue Is Nothing Then
                    If lSelLowValue.IndexOf("*") < 0 Then
                        lSelLowValue = "*" & lSelLowValue & "*"
                    End If
                End If
            End If
            iParameter.Add("FILTER_OPTION", subscript, SELConvert.ToAbap(lSelectionCondition.Operator))
            iParameter.Add("FILTER_VALUE_LOW_EXT", subscript, lSelLowValue)
            iParameter.Add("FILTER_VALUE_HIGH_EXT", subscript, lSelectionCondition.HighValue)
            iParameter.Add("FILTER_VALUE_PRES_FORMAT", subscript, SELConvert.ToAbap(lSelectionCondition.PresentationFormat))
            subscript = subscript + 1
        Next

        Return True
    End Function

    Private Sub FillSettingsInParam(ByRef iParameter As SelParameter, ByVal iInfoObject As ISelInfoObject)
        Dim lAttribute As ISelAttribute
        Dim subscript As Integer = 1


        ' Subscript 1 is always the info object itself. Visible attributes follow from 2 in
        ' collection order, the same set and order that FillDisplaySettings later reads back.
        iParameter.Add("ATTRIB_NAME", subscript, iInfoObject.TechName)
        iParameter.Add("PRSNT_TYPE", subscript, SELConvert.ToAbap(iInfoObject.UserSetPresentationType, iInfoObject.TextType))

        subscript = subscript + 1
        ' Get Selection Tables
        For Each lAttribute In iInfoObject.Attributes
            If lAttribute.Visible Then
                iParameter.Add("ATTRIB_NAME", subscript, lAttribute.TechName)
                iParameter.Add("PRSNT_TYPE", subscript, SELConvert.ToAbap(lAttribute.UserSetPresentationType, lAttribute.TextType))

                subscript = subscript + 1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds a three-column style for a grid bound to a list named SelPersonalValues: a zero-width
    ''' Key column and two visible columns that share the width. With a grid 400 wide and a row
    ''' header of 41, (400-41-10)/2 is 174.5, which CInt rounds to the even 174.
    ''' </summary>
    Private Sub FillHierPersonalValuePresentation(ByVal cDataGrid As DataGrid)
        Dim objName As New DataGridTextBoxColumn
        Dim key As New DataGridTextBoxColumn
        Dim nodeIObjName As New DataGridTextBoxColumn
        Dim usedColumns As Integer = 2    'Calculate used columns for NodeId

        Dim columnWidth As Integer ' Calculate Columnwidth

        Dim tableStyle As New DataGridTableStyle
        tableStyle.MappingName = "SelPersonalValues"

        key.HeaderText = SELTexts.Key
        key.MappingName = "Key"
        objName.HeaderText = SELTexts.Value
        objName.MappingName = "DisplayText"
        nodeIObjName.HeaderText = SELTexts.NodeIObjName
        nodeIObjName.MappingName = "NodeIObjName"

        ' Calculate columnwidth
        columnWidth = CInt((cDataGrid.Width - tableStyle.RowHeaderWidth - 10) / usedColumns)

        'Set Columnwidth
        key.Width = 0
        objName.Width = columnWidth
        nodeIObjName.Width = columnWidth

        tableStyle.GridColumnStyles.Clear()
        ' Add Column to DataGridTable
        tableStyle.GridColumnStyles.Add(key)
        tableStyle.GridColumnStyles.Add(objName)
        tableStyle.GridColumnStyles.Add(nodeIObjName)

        ' Add DataGridTable to Grid
        cDataGrid.TableStyles.Clear()
        cDataGrid.TableStyles.Add(tableStyle)
    End Sub

    ''' <summary>
    ''' Shows one visible LowValue column. Key is added with zero width so it stays in the style but
    ''' is not seen.
    ''' </summary>
    Private Sub FillPersonalValuePresentation(ByVal cDataGrid As DataGrid)
        Dim objName As New DataGridTextBoxColumn
        Dim key As New DataGridTextBoxColumn
        Dim txtLg As New DataGridTextBoxColumn
        Dim txtMd As New DataGridTextBoxColumn
        Dim txtSh As New DataGridTextBoxColumn

        Dim tableStyle As New DataGridTableStyle
        tableStyle.MappingName = "SelPersonalValues"

        key.HeaderText = SELTexts.Key
        key.MappingName = "Key"
        objName.HeaderText = SELTexts.Value
        objName.MappingName = "LowValue"

        'Set Columnwidth
        key.Width = 0

        tableStyle.GridColumnStyles.Clear()
        ' Add Column to DataGridTable
        tableStyle.GridColumnStyles.Add(key)
        tableStyle.GridColumnStyles.Add(objName)

        ' Add DataGridTable to Grid
        cDataGrid.TableStyles.Clear()
        cDataGrid.TableStyles.Add(tableStyle)

    End Sub

    ''' <summary>
    ''' Integer.Parse throws on an empty or non-numeric MAX_ROWS, before any attribute setting is
    ''' applied. Entries matching the info object's own name set its presentation. All other entries
    ''' are positioned as attributes in reply order.
    ''' </summary>
    Private Sub FillDisplaySettings(ByVal iString As String, ByVal cInfoObject As ISelInfoObject)
        Dim deserUserSettings As SelSelectorDeSer_UserSettings = Me.DeSerializeReturn(iString).UserSettings
        Dim deserAttrSetting As SelSelectorDeSer_AttrSettings
        Dim position As Integer

        cInfoObject.MaxRows = Integer.Parse(deserUserSettings.MAX_ROWS)
        cInfoObject.UserSetReadMode = SELConvert.ToReadMode(deserUserSettings.F4MODE)

        For Each deserAttrSetting In deserUserSettings.AttrSettings
            If deserAttrSetting.ATRINM = cInfoObject.TechName Then
                Me.FillInfoObjectSettings(deserAttrSetting, cInfoObject)
            Else
                ' position starts at 0 and is increased before use, so the first attribute entry
                ' gets 1. The info object's own entry takes no number, even if it appears between
                ' attribute entries.
                position = position + 1
                Me.FillAttributeSettings(deserAttrSetting, cInfoObject, position)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Moves the named attribute to index iPosition-1 and marks it visible. A name that is not
    ''' found is ignored, although the caller's counter has still moved on. Processing positions 1,
    ''' 2, 3 in order leaves the listed attributes at the front in reply order, followed by the
    ''' unlisted ones in their previous order.
    ''' </summary>
    Private Sub FillAttributeSettings(ByVal iDeSer_Attr As SelSelectorDeSer_AttrSettings, ByVal cInfoObject As ISelInfoObject, ByVal iPosition As Integer)
        If cInfoObject.Attributes Is Nothing = True OrElse cInfoObject.Attributes.Count < 1 Then Exit Sub

        Dim lAttribute As ISelAttribute

        lAttribute = cInfoObject.Attributes.Item(iDeSer_Attr.ATRINM)
        If lAttribute Is Nothing = False Then
            cInfoObject.Attributes.Remove(lAttribute)

            lAttribute.Visible = True
            lAttribute.Position = iPosition
            SELConvert.ToPresentationType(iDeSer_Attr.PRSNT, lAttribute.UserSetPresentationType, lAttribute.TextType)

            cInfoObject.Attributes.Insert(iPosition - 1, lAttribute)
        End If
    End Sub

    ''' <summary>
    ''' Only presentation type and text type apply to the info object. Visibility and position exist
    ''' for attributes only.
    ''' </summary>
    Private Sub FillInfoObjectSettings(ByVal iDeSer_Attr As SelSelectorDeSer_AttrSettings, ByVal cInfoObject As ISelInfoObject)
        SELConvert.ToPresentationType(iDeSer_Attr.PRSNT, cInfoObject.UserSetPresentationType, cInfoObject.TextType)
    End Sub

    ''' <summary>
    ''' Takes the first non-empty text in the order long, medium, short, then quotes it when it
    ''' equals the external key after trimming. With an empty long text and medium text Berlin it
    ''' returns Berlin, and text B01 with key B01 returns 'B01'.
    ''' </summary>
    Private Function GetLongestText(ByVal iText As SelSelectorDeSer_PersValueText, ByVal iExt As String) As String
        Dim val As String
        If Not iText.TXTLG Is Nothing AndAlso Len(iText.TXTLG) > 0 Then
            val = iText.TXTLG
        ElseIf Not iText.TXTMD Is Nothing AndAlso Len(iText.TXTMD) > 0 Then
            val = iText.TXTMD
        ElseIf Not iText.TXTSH Is Nothing AndAlso Len(iText.TXTSH) > 0 Then
            val = iText.TXTSH
        Else
            val = String.Empty
        End If

        If Trim(val) = Trim(iExt) Then
            val = "'" & val & "'"
        End If

        Return val
    End Function

    ''' <summary>
    ''' Replaces pFavourites with a new collection built from the reply. An entry whose Key is
    ''' already present is skipped, so the first of two equal-key entries wins. Texts always come
    ''' from GetLongestText, while FillFavouriteChildren and FillHistory follow the info object's
    ''' TextType.
    ''' </summary>
    Private Sub FillFavourites(ByVal iString As String, ByVal iInfoObject As ISelInfoObject)
        Dim valueSets As SelSelectorDeSer_PersValueSet() = Me.DeSerializeReturn(iString).PersonalizedValues.PersValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As SelPersonalValue
        pFavourites = New SelPersonalValues("dummy")
        pFavouriteValues = Nothing
        For Each valueSet In valueSets
            selPersValue = New SelPersonalValue
            selPersValue.ObjName = iInfoObject.TechName
            selPersValue.LowValueNC = valueSet.LOW_INT_NC
            selPersValue.LowValue = valueSet.LOW_INT
            selPersValue.HighValue = valueSet.HIGH_INT
            selPersValue.HighValueNC = valueSet.HIGH_INT_NC
            selPersValue.LowExternalValue = valueSet.LOW_EXT
            selPersValue.HighExternalValue = valueSet.HIGH_EXT
            selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
            selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
            selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
            selPersValue.HighText = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
            selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
            selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
            selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
            selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)
            selPersValue.HierarchyName = valueSet.HIENM
            selPersValue.NodeIObjName = valueSet.NODE_IOBJNM

            ' TechName defaults to the low external value. The Between branch below replaces it
            ' with a low - high pair.
            selPersValue.TechName = valueSet.LOW_EXT


            selPersValue.DisplayText = selPersValue.LowText
            ' For Between and NotBetween, DisplayText shows both ends and uses the quoted external
            ' value where a text is blank. Low text Apples, a blank high text and HIGH_EXT Z9 give
            ' Apples - 'Z9', and TechName becomes the two external values joined by " - ".
            If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                Dim lowValue As String = selPersValue.LowText
                Dim highValue As String = selPersValue.HighText
                selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                    lowValue = "'" + selPersValue.LowExternalValue + "'"
                End If
                If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                    highValue = "'" + selPersValue.HighExternalValue + "'"
                End If
                selPersValue.DisplayText = lowValue & " - " & highValue
            End If

            selPersValue.UID = valueSet.PERS_ID
            selPersValue.ValueSetId = valueSet.VALUESET_ID
            selPersValue.ValueSetText = valueSet.VALUESET_TEXT
            If pFavourites.Contains(selPersValue.Key) = False Then
                pFavourites.Add(selPersValue)
            End If
        Next
        ' ValidValues is set only after the loop, so an exception part-way leaves the new
        ' pFavourites partly filled without this flag set.
        pFavourites.ValidValues = True
    End Sub

    ''' <summary>
    ''' Builds and returns a separate collection and does not touch pFavourites, so loading one
    ''' value set's children leaves the main favourites list unchanged.
    ''' </summary>
    Private Function FillFavouriteChildren(ByVal iString As String, ByVal iInfoObject As ISelInfoObject) As ISelPersonalValues
        Dim valueSets As SelSelectorDeSer_PersValueSet() = Me.DeSerializeReturn(iString).PersonalizedValues.PersValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As SelPersonalValue
        Dim selPersValues As ISelPersonalValues
        selPersValues = New SelPersonalValues("dummy")
        Dim lTextValue As String
        Dim lTextHighValue As String

        For Each valueSet In valueSets
            selPersValue = New SelPersonalValue
            selPersValue.ObjName = iInfoObject.TechName
            selPersValue.LowValueNC = valueSet.LOW_INT_NC
            selPersValue.LowValue = valueSet.LOW_INT
            selPersValue.HighValue = valueSet.HIGH_INT
            selPersValue.HighValueNC = valueSet.HIGH_INT_NC
            selPersValue.LowExternalValue = valueSet.LOW_EXT
            selPersValue.HighExternalValue = valueSet.HIGH_EXT
            selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
            selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
            ' With ShortText, MediumText or LongText only that text length is used, even when it
            ' is empty. Any other TextType falls back to GetLongestText. Quoting uses the same
            ' trimmed key comparison as GetLongestText.
            Select Case iInfoObject.TextType
                Case SELTTextType.ShortText
                    lTextValue = valueSet.LOW_TEXT.TXTSH
                    lTextHighValue = valueSet.HIGH_TEXT.TXTSH
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case SELTTextType.MediumText
                    lTextValue = valueSet.LOW_TEXT.TXTMD
                    lTextHighValue = valueSet.HIGH_TEXT.TXTMD
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case SELTTextType.LongText
                    lTextValue = valueSet.LOW_TEXT.TXTLG
                    lTextHighValue = valueSet.HIGH_TEXT.TXTLG
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case Else
                    lTextValue = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                    lTextHighValue = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
            End Select
            selPersValue.LowText = lTextValue
            selPersValue.HighText = lTextHighValue
            selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
            selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
            selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
            selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)
            selPersValue.HierarchyName = valueSet.HIENM
            selPersValue.NodeIObjName = valueSet.NODE_IOBJNM

            selPersValue.TechName = valueSet.LOW_EXT


            selPersValue.DisplayText = selPersValue.LowText
            If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                Dim lowValue As String = selPersValue.LowText
                Dim highValue As String = selPersValue.HighText
                selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                    lowValue = "'" + selPersValue.LowExternalValue + "'"
                End If
                If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                    highValue = "'" + selPersValue.HighExternalValue + "'"
                End If
                selPersValue.DisplayText = lowValue & " - " & highValue
            End If

            selPersValue.UID = valueSet.PERS_ID
            selPersValue.ValueSetId = valueSet.VALUESET_ID
            selPersValue.ValueSetText = valueSet.VALUESET_TEXT
            If selPersValues.Contains(selPersValue.Key) = False Then
                selPersValues.Add(selPersValue)
            End If
        Next
        selPersValues.ValidValues = True
        Return selPersValues
    End Function

    ''' <summary>
    ''' Each accepted entry is inserted at index 0, so the collection ends up in the reverse of
    ''' reply order. The high external values carry NODE_IOBJNM instead of HIGH_EXT, and no HighText
    ''' or range DisplayText is built. A reply without PersValues leaves cPersValues as a new, empty
    ''' collection.
    ''' </summary>
    Private Sub FillHierPersonalValues(ByVal iString As String, ByVal cInfoObject As ISelInfoObject, ByRef cPersValues As ISelPersonalValues)
        Dim selValues As SelSelectionConditions = New SelSelectionConditions("dummy")
        Dim valueSets As SelSelectorDeSer_PersValueSet() = Me.DeSerializeReturn(iString).PersonalizedValues.PersValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As ISelPersonalValue
        cPersValues = New SelPersonalValues("dummy")

        If valueSets Is Nothing = False Then
            For Each valueSet In valueSets
                selPersValue = New SelPersonalValue
                selPersValue.ObjName = cInfoObject.TechName
                selPersValue.LowValueNC = valueSet.LOW_INT_NC
                selPersValue.LowValue = valueSet.LOW_INT
                selPersValue.LowExternalValue = valueSet.LOW_EXT
                selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
                selPersValue.HighValueNC = valueSet.HIGH_INT_NC
                selPersValue.HighValue = valueSet.HIGH_INT
                selPersValue.HighExternalValue = valueSet.NODE_IOBJNM
                selPersValue.HighExternalValueNC = valueSet.NODE_IOBJNM
                selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
                selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
                selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
                selPersValue.TechName = valueSet.LOW_EXT
                selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)
                selPersValue.NodeIObjName = valueSet.NODE_IOBJNM
                selPersValue.HierarchyName = valueSet.HIENM
                selPersValue.UID = valueSet.PERS_ID
                selPersValue.TechName = valueSet.LOW_EXT
                selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                selPersValue.DisplayText = selPersValue.LowText

                selPersValue.UID = valueSet.PERS_ID
                selPersValue.ValueSetId = valueSet.VALUESET_ID
                selPersValue.ValueSetText = valueSet.VALUESET_TEXT
                If cPersValues.Contains(selPersValue.Key) = False Then
                    ' An entry whose Key is already present is skipped. Because of the front
                    ' insertion, the kept entry is the earlier one in the reply, which ends up
                    ' later in the list.
                    cPersValues.Insert(0, selPersValue)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Converts each returned value through SELConvert.ToSelectedValue with the given hierarchy and
    ''' stores it in cValues. ValidateHierSelections and ValidateSelections both use it, the latter
    ''' with no hierarchy.
    ''' </summary>
    Private Sub FillValidatedHierNodeValues(ByVal iString As String, ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef cValues As ISelFullSelectedValues)
        Dim selValues As SelSelectionConditions = New SelSelectionConditions("dummy")
        Dim persVals As SelSelectorDeSer_PersValues = Me.DeSerializeReturn(iString).PersonalizedValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As ISelPersonalValue
        Dim newValue As ISelFullSelectedValue
        ' The collection is cleared in place, so every holder of the same reference sees the
        ' validated values replace its input. The request parameters are built before this runs,
        ' which is why the callers can pass one collection for both input and output.
        If cValues Is Nothing Then
            cValues = New SelSelectedValues("dummy")
        Else
            cValues.Clear()
        End If


        ' Without PersValues, cValues ends up empty (cleared or new) rather than keeping the
        ' values that were sent.
        If persVals.PersValues Is Nothing = False Then
            For Each valueSet In persVals.PersValues
                selPersValue = New SelPersonalValue
                selPersValue.ObjName = iInfoObject.TechName
                selPersValue.LowValue = valueSet.LOW_INT
                selPersValue.LowValueNC = valueSet.LOW_INT_NC
                selPersValue.HighValue = valueSet.HIGH_INT
                selPersValue.HighValueNC = valueSet.HIGH_INT_NC
                selPersValue.LowExternalValue = valueSet.LOW_EXT
                selPersValue.HighExternalValue = valueSet.HIGH_EXT
                selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
                selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
                selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                selPersValue.HighText = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
                selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
                selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
                selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
                selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)

                selPersValue.HierarchyName = valueSet.HIENM
                selPersValue.NodeIObjName = valueSet.NODE_IOBJNM
                selPersValue.TechName = valueSet.LOW_EXT

                selPersValue.DisplayText = selPersValue.LowText
                If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                    Dim lowValue As String = selPersValue.LowText
                    Dim highValue As String = selPersValue.HighText
                    selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                    If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                        lowValue = "'" + selPersValue.LowExternalValue + "'"
                    End If
                    If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                        highValue = "'" + selPersValue.HighExternalValue + "'"
                    End If
                    selPersValue.DisplayText = lowValue & " - " & highValue
                End If

                selPersValue.UID = valueSet.PERS_ID
                selPersValue.ValueSetId = valueSet.VALUESET_ID
                selPersValue.ValueSetText = valueSet.VALUESET_TEXT
                newValue = SELConvert.ToSelectedValue(selPersValue, iInfoObject, iHierarchy, False, False)
                ' ToSelectedValue's result is added whether or not it is Nothing. The
                ' GetValuesForVariables overload of FillValidatedValues skips Nothing results.
                cValues.Add(newValue)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Fills eValues from PersValues and eErrorValues from NonTextPersValues, using the same field
    ''' mapping for both. eErrorValues is only created or cleared when PersValues is present.
    ''' Otherwise whatever the caller passed, possibly Nothing, is left as it was.
    ''' </summary>
    Private Sub FillValidatedValues(ByVal iString As String, ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef eValues As ISelFullSelectedValues, ByRef eErrorValues As ISelFullSelectedValues)
        Dim selValues As SelSelectionConditions = New SelSelectionConditions("dummy")
        Dim persVals As SelSelectorDeSer_PersValues = Me.DeSerializeReturn(iString).PersonalizedValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As ISelPersonalValue
        Dim newValue As ISelFullSelectedValue
        If eValues Is Nothing Then
            eValues = New SelSelectedValues("dummy")
        Else
            eValues.Clear()
        End If


        If persVals.PersValues Is Nothing = False Then
            For Each valueSet In persVals.PersValues
                selPersValue = New SelPersonalValue
                selPersValue.ObjName = iInfoObject.TechName
                selPersValue.LowValueNC = valueSet.LOW_INT_NC
                selPersValue.LowValue = valueSet.LOW_INT
                selPersValue.HighValue = valueSet.HIGH_INT
                selPersValue.HighValueNC = valueSet.HIGH_INT_NC
                selPersValue.LowExternalValue = valueSet.LOW_EXT
                selPersValue.HighExternalValue = valueSet.HIGH_EXT
                selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
                selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
                selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                selPersValue.HighText = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
                selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
                selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
                selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
                selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)

                selPersValue.HierarchyName = valueSet.HIENM
                selPersValue.NodeIObjName = valueSet.NODE_IOBJNM
                selPersValue.TechName = valueSet.LOW_EXT

                selPersValue.DisplayText = selPersValue.LowText
                If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                    Dim lowValue As String = selPersValue.LowText
                    Dim highValue As String = selPersValue.HighText
                    selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                    If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                        lowValue = "'" + selPersValue.LowExternalValue + "'"
                    End If
                    If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                        highValue = "'" + selPersValue.HighExternalValue + "'"
                    End If
                    selPersValue.DisplayText = lowValue & " - " & highValue
                End If

                selPersValue.UID = valueSet.PERS_ID
                selPersValue.ValueSetId = valueSet.VALUESET_ID
                selPersValue.ValueSetText = valueSet.VALUESET_TEXT

                newValue = SELConvert.ToSelectedValue(selPersValue, iInfoObject, iHierarchy, False, False)
                eValues.Add(newValue)
            Next

            If eErrorValues Is Nothing Then
                eErrorValues = New SelSelectedValues("dummy")
            Else
                eErrorValues.Clear()
            End If
            For Each valueSet In persVals.NonTextPersValues
                selPersValue = New SelPersonalValue
                selPersValue.ObjName = iInfoObject.TechName
                selPersValue.LowValueNC = valueSet.LOW_INT_NC
                selPersValue.LowValue = valueSet.LOW_INT
                selPersValue.HighValue = valueSet.HIGH_INT
                selPersValue.HighValueNC = valueSet.HIGH_INT_NC
                selPersValue.LowExternalValue = valueSet.LOW_EXT
                selPersValue.HighExternalValue = valueSet.HIGH_EXT
                selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
                selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
                selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                selPersValue.HighText = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
                selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
                selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
                selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
                selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)

                selPersValue.HierarchyName = valueSet.HIENM
                selPersValue.NodeIObjName = valueSet.NODE_IOBJNM
                selPersValue.TechName = valueSet.LOW_EXT

                selPersValue.DisplayText = selPersValue.LowText
                If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                    Dim lowValue As String = selPersValue.LowText
                    Dim highValue As String = selPersValue.HighText
                    selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                    If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                        lowValue = "'" + selPersValue.LowExternalValue + "'"
                    End If
                    If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                        highValue = "'" + selPersValue.HighExternalValue + "'"
                    End If
                    selPersValue.DisplayText = lowValue & " - " & highValue
                End If

                selPersValue.UID = valueSet.PERS_ID
                selPersValue.ValueSetId = valueSet.VALUESET_ID
                selPersValue.ValueSetText = valueSet.VALUESET_TEXT

                ' Error entries with no flag (0 or below) get Value, so ToSelectedValue handles
                ' them as plain values.
                If selPersValue.LowFlag <= 0 Then
                    selPersValue.LowFlag = SELTPersValFlag.Value
                End If

                newValue = SELConvert.ToSelectedValue(selPersValue, iInfoObject, iHierarchy, False, False)
                eErrorValues.Add(newValue)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Variant used by GetValuesForVariables: no hierarchy and no error list. HierarchyName and
    ''' NodeIObjName are not set, and TechName is only set in the range branch. Conversions that
    ''' return Nothing are skipped instead of added.
    ''' </summary>
    Private Sub FillValidatedValues(ByVal iString As String, ByVal iInfoObject As ISelInfoObject, ByRef eValues As ISelFullSelectedValues)
        Dim selValues As SelSelectionConditions = New SelSelectionConditions("dummy")
        Dim persVals As SelSelectorDeSer_PersValues = Me.DeSerializeReturn(iString).PersonalizedValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As ISelPersonalValue
        Dim newValue As ISelFullSelectedValue
        If eValues Is Nothing Then
            eValues = New SelSelectedValues("dummy")
        Else
            eValues.Clear()
        End If


        If persVals.PersValues Is Nothing = False Then
            For Each valueSet In persVals.PersValues
                selPersValue = New SelPersonalValue
                selPersValue.ObjName = iInfoObject.TechName
                selPersValue.LowValueNC = valueSet.LOW_INT_NC
                selPersValue.LowValue = valueSet.LOW_INT
                selPersValue.HighValueNC = valueSet.HIGH_INT_NC
                selPersValue.HighValue = valueSet.HIGH_INT
                selPersValue.LowExternalValue = valueSet.LOW_EXT
                selPersValue.HighExternalValue = valueSet.HIGH_EXT
                selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
                selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
                selPersValue.LowText = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                selPersValue.HighText = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
                selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
                selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
                selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
                selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)

                selPersValue.DisplayText = selPersValue.LowText
                If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                    Dim lowValue As String = selPersValue.LowText
                    Dim highValue As String = selPersValue.HighText
                    selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                    If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                        lowValue = "'" + selPersValue.LowExternalValue + "'"
                    End If
                    If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                        highValue = "'" + selPersValue.HighExternalValue + "'"
                    End If
                    selPersValue.DisplayText = lowValue & " - " & highValue
                End If

                selPersValue.UID = valueSet.PERS_ID
                selPersValue.ValueSetId = valueSet.VALUESET_ID
                selPersValue.ValueSetText = valueSet.VALUESET_TEXT

                newValue = SELConvert.ToSelectedValue(selPersValue, iInfoObject, Nothing, False, False)
                If newValue IsNot Nothing Then
                    eValues.Add(newValue)
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Takes only LOW_INT_NC from each entry and uses it as both TechName and Text. Existing
    ''' content is cleared first, so a reply without PersValues leaves eValues empty.
    ''' </summary>
    Private Sub FillTempHierValues(ByVal iString As String, ByVal iInfoObject As ISelInfoObject, ByRef eValues As SelHierValues)
        Dim persVals As SelSelectorDeSer_PersValues = Me.DeSerializeReturn(iString).PersonalizedValues
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selHierValue As SelHierValue
        If eValues Is Nothing Then
            eValues = New SelHierValues("dummy")
        Else
            eValues.Clear()
        End If

        If persVals.PersValues Is Nothing = False Then
            For Each valueSet In persVals.PersValues
                selHierValue = New SelHierValue
                selHierValue.TechName = valueSet.LOW_INT_NC
                selHierValue.Text = valueSet.LOW_INT_NC
                ' The object was created just above, so the Nothing test always passes. Duplicates
                ' are then decided by how SelHierValues.Contains compares entries.
                If Not selHierValue Is Nothing AndAlso Not eValues.Contains(selHierValue) Then
                    eValues.Add(selHierValue)
                End If
            Next
        End If

    End Sub


    ''' <summary>
    ''' Replaces pHistory from a GET_HISTORY reply, inserting each accepted entry at index 0, so the
    ''' last entry of the reply ends up first. An entry is rejected if its Key is already present,
    ''' if it is a range (Between/NotBetween) while RangeMultiplicity is Single, or if it uses
    ''' ContainsPattern while bFlagAllowContainsPattern is False.
    ''' </summary>
    Private Sub FillHistory(ByVal iString As String, ByVal cInfoObject As ISelInfoObject, Optional ByVal bFlagAllowContainsPattern As Boolean = False)
        Dim valueSets As SelSelectorDeSer_PersValueSet() = Me.DeSerializeReturn(iString).PersonalizedValues.PersValues
        ' -----------------------------------
        Dim valueSet As SelSelectorDeSer_PersValueSet
        Dim selPersValue As ISelPersonalValue
        Dim lTextValue As String
        Dim lTextHighValue As String
        ' Set back to True at the end of each iteration, so a rejection affects only the entry
        ' that caused it.
        Dim canAdd As Boolean = True
        ' -----------------------------------
        pHistory = New SelPersonalValues("dummy")
        pHistoryValues = Nothing


        For Each valueSet In valueSets
            selPersValue = New SelPersonalValue
            selPersValue.ObjName = cInfoObject.TechName
            selPersValue.LowValueNC = valueSet.LOW_INT_NC
            selPersValue.LowValue = valueSet.LOW_INT
            selPersValue.HighValueNC = valueSet.HIGH_INT_NC
            selPersValue.HighValue = valueSet.HIGH_INT

            selPersValue.LowExternalValue = valueSet.LOW_EXT
            selPersValue.LowExternalValueNC = valueSet.LOW_EXT_NC
            selPersValue.HighExternalValue = valueSet.HIGH_EXT
            selPersValue.HighExternalValueNC = valueSet.HIGH_EXT_NC
            ' ------------------------
            Select Case cInfoObject.TextType
                Case SELTTextType.ShortText
                    lTextValue = valueSet.LOW_TEXT.TXTSH
                    lTextHighValue = valueSet.HIGH_TEXT.TXTSH
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case SELTTextType.MediumText
                    lTextValue = valueSet.LOW_TEXT.TXTMD
                    lTextHighValue = valueSet.HIGH_TEXT.TXTMD
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case SELTTextType.LongText
                    lTextValue = valueSet.LOW_TEXT.TXTLG
                    lTextHighValue = valueSet.HIGH_TEXT.TXTLG
                    If Trim(lTextValue) = Trim(valueSet.LOW_EXT) Then
                        lTextValue = "'" & lTextValue & "'"
                    End If
                    If Trim(lTextHighValue) = Trim(valueSet.HIGH_EXT) Then
                        lTextHighValue = "'" + lTextHighValue + "'"
                    End If
                Case Else
                    lTextValue = Me.GetLongestText(valueSet.LOW_TEXT, valueSet.LOW_EXT)
                    lTextHighValue = Me.GetLongestText(valueSet.HIGH_TEXT, valueSet.HIGH_EXT)
            End Select
            selPersValue.LowText = lTextValue
            selPersValue.HighText = lTextHighValue


            ' ------------------------
            selPersValue.LowFlag = SELConvert.ToPersValFlag(valueSet.LOW_FLAG)
            selPersValue.HighFlag = SELConvert.ToPersValFlag(valueSet.HIGH_FLAG)
            selPersValue.Operator = SELConvert.ToOperatorType(valueSet.OPT)
            selPersValue.Sign = SELConvert.ToSignType(valueSet.SIGN)

            selPersValue.HierarchyName = valueSet.HIENM
            ' Only history keeps HierVersion. SaveHistory sends it back as HIER_VERSION.
            selPersValue.HierVersion = valueSet.HIEVERSION
            selPersValue.NodeIObjName = valueSet.NODE_IOBJNM
            selPersValue.TechName = valueSet.LOW_EXT

            selPersValue.DisplayText = selPersValue.LowText
            If selPersValue.Operator = SELTOperatorType.Between Or selPersValue.Operator = SELTOperatorType.NotBetween Then
                Dim lowValue As String = selPersValue.LowText
                Dim highValue As String = selPersValue.HighText
                ' With RangeMultiplicity Single, a Between entry is rejected, but its TechName and
                ' DisplayText are still computed on the object that is then dropped.
                If cInfoObject.RangeMultiplicity = SELTMultiplicity.Single Then
                    canAdd = False
                End If
                selPersValue.TechName = selPersValue.LowExternalValue & " - " & selPersValue.HighExternalValue
                If (lowValue Is Nothing OrElse Trim(lowValue).Length < 1) Then
                    lowValue = "'" + selPersValue.LowExternalValue + "'"
                End If
                If (highValue Is Nothing OrElse Trim(highValue).Length < 1) Then
                    highValue = "'" + selPersValue.HighExternalValue + "'"
                End If
                selPersValue.DisplayText = lowValue & " - " & highValue
            End If

            selPersValue.UID = valueSet.PERS_ID
            selPersValue.ValueSetId = valueSet.VALUESET_ID
            selPersValue.ValueSetText = valueSet.VALUESET_TEXT
            ' Disallow single value history in case of a ContainsPattern
            If bFlagAllowContainsPattern = False Then
                If selPersValue.Operator = SELTOperatorType.ContainsPattern Then
                    canAdd = False
                End If
            End If

            ' The duplicate test comes before canAdd, so a rejected entry never blocks a later
            ' entry with the same Key.
            If pHistory.Contains(selPersValue.Key) = False Then
                If canAdd = True Then
                    pHistory.Insert(0, selPersValue)
                End If
            End If
            ' Enable Multivalue history in case a single value history is not applicable
            canAdd = True
        Next

        pHistory.ValidValues = True
    End Sub

    ''' <summary>
    ''' Always True, so LoadValues always asks for a first page of 10 rows and never sends COUNT 0.
    ''' </summary>
    Public ReadOnly Property SupportsThreading() As Boolean Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsThreading
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Empty type whose instances serve only as lock targets. MergeValues creates a new one on each
    ''' call.
    ''' </summary>
    Public Class Dummy
    End Class

    ''' <summary>
    ''' Requests the next 100 rows from pFromLine with CMD FETCH and keeps them in pValueTable for
    ''' MergeValues. pFromLine only advances after the call and the deserialization both succeed.
    ''' Any exception returns False and leaves pValueTable as it was. Unlike LoadValues, no
    ''' ConnectionSync lock is taken.
    ''' </summary>
    Public Function FetchValues(ByVal iInfoObjectName As String) As Boolean Implements com.sap.bi.et.selector.api.ISelGetMetaData.FetchValues
        Try
            Dim lReturnMessage As String
            Dim lReturnData As Byte()

            Dim param As New SelParameter

            pCountOfFetches = pCountOfFetches + 1
            param.Add("LINE", pFromLine.ToString)
            param.Add("COUNT", 100.ToString)

            param.Add("IOBJNM", iInfoObjectName)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "FETCH")


            ' The call tag includes the running fetch count, for example FetchValues3 on the third
            ' call.
            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObjectName, "FetchValues" & pCountOfFetches)


            pValueTable = DeSerializeData(lReturnMessage, iInfoObjectName)
            pFromLine = pFromLine + 100
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renames the fetched page's columns with pColumns and merges the page into the DataSet that
    ''' holds pValues' table. preserveChanges is True and missing columns are added to the target
    ''' schema. Returns False when no page has been fetched, and also when anything throws, such as
    ''' pValues not being a SelSelectionValues or its table having no DataSet.
    ''' </summary>
    Public Function MergeValues() As Boolean Implements com.sap.bi.et.selector.api.ISelGetMetaData.MergeValues
        Dim dumm As New Dummy
        Try
            If pValueTable IsNot Nothing Then
                pValueTable.ImportColumnNames(pColumns)
                Monitor.Enter(dumm)
                ' pValueTable is not cleared after merging, so calling MergeValues again without a
                ' new FetchValues merges the same page once more.
                DirectCast(pValues, SelSelectionValues).DataTable.DataSet.Merge(pValueTable.DataTable, True, MissingSchemaAction.Add)
                Monitor.Exit(dumm)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every Supports property in this class returns a fixed value, so callers can treat these
    ''' features as always available.
    ''' </summary>
    Public ReadOnly Property SupportsValues() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsValues
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    ''' <summary>
    ''' Returns the pValues object itself, so rows later merged by MergeValues appear through a
    ''' reference taken earlier.
    ''' </summary>
    Public ReadOnly Property Values() As com.sap.bi.et.selector.api.ISelSelectionValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.Values
        Get
            Return pValues
        End Get
    End Property


    Public Sub LoadValues(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelectionConditions As com.sap.bi.et.selector.api.ISelSelectionConditions, ByVal iSelectedAttributes As com.sap.bi.et.selector.api.ISelAttributes, Optional ByVal iReturnData As Boolean = False) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadValues

        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lVarName As String
        Dim lPrevReadMode As SELTReadMode

        SyncLock ConnectionSync
            pFromLine = 0
            param.Add("MAX_ROWS", iInfoObject.MaxRows.ToString)
            param.Add("LINE", pFromLine.ToString)
            If Me.SupportsThreading = True Then
                ' COUNT 10 limits the first page. FetchValues then reads 100 rows per call.
                param.Add("COUNT", 10.ToString)
            Else
                param.Add("COUNT", "0")
            End If

            If iReturnData = True Then
                param.Add("RETURN_DATA", "X")
            End If

            param.Add("IOBJNM", iInfoObject.TechName)

            ' The value that SetReadMode leaves in ReadMode is used only to compute F4MODE, and
            ' ReadMode is then restored from lPrevReadMode. The caller's object therefore has the
            ' same ReadMode after the call. Every value, node and validation request here repeats
            ' this save, adjust and restore sequence.
            lPrevReadMode = iInfoObject.ReadMode
            SELConvert.SetReadMode(iInfoObject, lPrevReadMode)

            param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
            iInfoObject.ReadMode = lPrevReadMode

            ' SEL_DR Changes
            If SELCapabilities.isSELDR = True Then
                ' When SELCapabilities.isSELDR holds and VHParameters names a variable, that
                ' variable's VARNM and HANDLE are sent. Otherwise a Nothing VARNM and the session
                ' handle are sent. Without isSELDR, the session handle is sent and the VH
                ' parameters are flattened through FillSelDrTable instead.
                If Not iInfoObject.VHParameters Is Nothing Then
                    lVarName = iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM
                End If
                If lVarName IsNot Nothing AndAlso Not lVarName.Equals(String.Empty) Then
                    param.Add("VARNM", iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM)
                    param.Add("HANDLE", iInfoObject.VHParameters.VHParameters.VAR_ID.HANDLE)
                    If iInfoObject.VHParameters.VHParameters.KEY_DATE <> "" Then
                        ' Dashes are removed from KEY_DATE, so a value written yyyy-mm-dd is sent
                        ' as yyyymmdd. An empty KEY_DATE sends no KEY_DATE_GIVEN.
                        param.Add("KEY_DATE_GIVEN", iInfoObject.VHParameters.VHParameters.KEY_DATE.Replace("-", ""))
                    End If
                Else
                    param.Add("VARNM", Nothing)
                    param.Add("HANDLE", iInfoObject.SessionHandle)
                End If
            Else
                param.Add("HANDLE", iInfoObject.SessionHandle)
                Call Me.FillSelDrTable(param, iInfoObject.VHParameters)
            End If
            param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

            param.Add("ONLY_AUTH_VALUES", SELConvert.ToAbap(iInfoObject.ShowOnlyAuthorizedValues))
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "GET_VALUE_STRUCTURE")
            ' IIf evaluates both branches and returns Object, hence the ToString. The flag is X
            ' inside the variable screen and blank everywhere else.
            param.Add("VARIABLE_VALUE_HELP", IIf(iInfoObject.IsInVariableScreen = True, "X", "").ToString)

            ' The text flags come from the last metadata load. DirectCast throws if the object is
            ' not a SelInfoObject.
            param.Add("LONG_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.LongTextExist))
            param.Add("MEDIUM_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.MediumTextExist))
            param.Add("SHORT_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.ShortTextExist))

            ' Selection conditions are numbered from 1 over all conditions. Attribute names then
            ' follow with their own numbering from 1.
            Me.FillSelectionConditions(param, iSelectionConditions, iInfoObject)
            Me.FillAttrNameTable(param, iSelectedAttributes)
            Dim lvarId As Integer = 1

            If SELConvert.IsReadModePRequired Then

                For Each dr As DataRow In lDtTable.Rows
                    param.Add("FILTER_IOBJNM_P", lvarId, dr("InfoObject").ToString())
                    param.Add("LOW_VALUE_P", lvarId, dr("Value").ToString())
                    lvarId = lvarId + 1
                Next
            End If
            ' Call tags LoadValues1 and LoadValues2 tell the two round trips apart.
            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadValues1")

            pColumns = Me.GetValuesStructure(lReturnMessage)
            ' An empty structure (see GetValuesStructure) skips the second request. pFromLine then
            ' stays at 0 and pValues keeps the rows of the previous load.
            If Not pColumns Is Nothing AndAlso pColumns.Count > 0 Then

                param.Add("CMD", "GET_VALUES")
                pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadValues2")
                Me.FillFlatValues(lReturnMessage, iInfoObject)
                ' Advances by the 10 rows requested, not by the number of rows actually returned.
                pFromLine = pFromLine + 10
            End If

        End SyncLock
    End Sub

    ''' <summary>
    ''' Binds the grid to pValues' DataView and builds a style with these columns: internal key
    ''' (hidden), external key, text in the chosen length, then key and text for each visible
    ''' attribute. All columns get the same width. Width 612, row header 35 and 4 counted columns
    ''' give (612-35-12)/4 = 141.25, so each column is 141, and the first column is then set to 0.
    ''' </summary>
    Public Sub BindValues(ByVal cDataGrid As System.Windows.Forms.DataGrid, ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) Implements com.sap.bi.et.selector.api.ISelGetMetaData.BindValues
        cDataGrid.SetDataBinding(DirectCast(pValues, SelSelectionValues).DataView, "")

        Dim lTableStyle As DataGridTableStyle
        Dim lIntColumn As New DataGridTextBoxColumn
        Dim lExtColumn As New DataGridTextBoxColumn
        Dim lTextColumn As New DataGridTextBoxColumn
        Dim lColumnWidth As Integer
        Dim lColumns As SelDataColumns = DirectCast(pValues, SelSelectionValues).ColumnNames

        Dim lUsedColumns As Integer = 1

        lTableStyle = New DataGridTableStyle
        ' DataGrid picks a table style by MappingName, so this style only applies when the bound
        ' view's table is named item.
        lTableStyle.MappingName = "item"
        ' Display generic Texts
        lIntColumn.HeaderText = iInfoObject.LongText
        lIntColumn.MappingName = lColumns.IntColumnName
        lExtColumn.HeaderText = iInfoObject.LongText
        lExtColumn.MappingName = lColumns.ExtColumnName
        lTextColumn.HeaderText = iInfoObject.LongText
        If iInfoObject.TextType = SELTTextType.LongText Then
            lTextColumn.MappingName = lColumns.TextLongColumnName
        ElseIf iInfoObject.TextType = SELTTextType.MediumText Then

            lTextColumn.MappingName = lColumns.TextMediumColumnName
        ElseIf iInfoObject.TextType = SELTTextType.ShortText Then

            lTextColumn.MappingName = lColumns.TextShortColumnName
        End If
        ' lUsedColumns counts columns that will be seen. It starts at 1 for the external key,
        ' leaves out the hidden internal key, and counts the text column only when a text length
        ' was chosen. The text column is added to the style either way.
        If Not lTextColumn.MappingName Is Nothing AndAlso lTextColumn.MappingName <> "" Then
            lUsedColumns = lUsedColumns + 1
        End If


        lTableStyle.GridColumnStyles.Clear()
        lTableStyle.GridColumnStyles.Add(lIntColumn)
        lTableStyle.GridColumnStyles.Add(lExtColumn)
        lTableStyle.GridColumnStyles.Add(lTextColumn)

        ' Display Text of Attributes:
        Dim lAttributeKeyColumn As DataGridTextBoxColumn
        Dim lAttributeTextColumn As DataGridTextBoxColumn
        Dim lAttr As ISelAttribute
        For Each lAttr In iInfoObject.Attributes
            If lAttr.Visible = True Then

                lAttributeKeyColumn = New DataGridTextBoxColumn
                lAttributeTextColumn = New DataGridTextBoxColumn

                lAttributeKeyColumn.HeaderText = "Key Of " & lAttr.LongText
                ' Attribute key columns are always counted and added. Attribute text columns are
                ' added only when the attribute has a text type with a column name.
                lAttributeKeyColumn.MappingName = lColumns.AttrExtColumnName(lAttr.TechName)
                lUsedColumns = lUsedColumns + 1
                lTableStyle.GridColumnStyles.Add(lAttributeKeyColumn)

                lAttributeTextColumn.HeaderText = "Text Of " & lAttr.LongText
                lAttributeTextColumn.MappingName = ""
                If lAttr.TextType = SELTTextType.LongText Then
                    lAttributeTextColumn.MappingName = lColumns.AttrTextLongColumnName(lAttr.TechName)
                ElseIf lAttr.TextType = SELTTextType.MediumText Then

                    lAttributeTextColumn.MappingName = lColumns.AttrTextMediumColumnName(lAttr.TechName)
                ElseIf lAttr.TextType = SELTTextType.ShortText Then

                    lAttributeTextColumn.MappingName = lColumns.AttrTextShortColumnName(lAttr.TechName)
                End If
                If Not lAttributeTextColumn.MappingName Is Nothing AndAlso lAttributeTextColumn.MappingName <> "" Then
                    lTableStyle.GridColumnStyles.Add(lAttributeTextColumn)
                    lUsedColumns = lUsedColumns + 1
                End If
            End If
        Next

        lColumnWidth = CInt((cDataGrid.Width - lTableStyle.RowHeaderWidth - 12) / lUsedColumns)

        Dim lColumnStyleItem As DataGridTextBoxColumn
        For Each lColumnStyleItem In lTableStyle.GridColumnStyles
            lColumnStyleItem.Width = lColumnWidth
        Next


        ' The width is set to 0 after the equal-width loop so the internal-key column stays
        ' hidden. Doing it before the loop would make the column visible again.
        lTableStyle.GridColumnStyles(0).Width = 0 'hide Col II


        cDataGrid.TableStyles.Clear()
        cDataGrid.TableStyles.Add(lTableStyle)
    End Sub

    Public ReadOnly Property Variables() As com.sap.bi.et.selector.api.ISelVariables Implements com.sap.bi.et.selector.api.ISelGetMetaData.Variables
        Get
            Return pAllVariables
        End Get
    End Property
    Public ReadOnly Property SupportsVariables() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsVariables
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty SelVariable. It is not added to pAllVariables.
    ''' </summary>
    Public Function CreateNewVariable() As com.sap.bi.et.selector.api.ISelVariable Implements com.sap.bi.et.selector.api.ISelGetMetaData.CreateNewVariable
        Return New SelVariable
    End Function

    ''' <summary>
    ''' Does nothing for a Nothing info object or a blank TechName. On a cache miss it fetches the
    ''' variables for TechName. For a SelInfoObject whose base characteristic is not blank and
    ''' differs from TechName, it also fetches the base characteristic's variables and appends them.
    ''' A copy of the combined pAllVariables is then cached under TechName:AllVariables.
    ''' </summary>
    Public Sub LoadVariables(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadVariables
        ' Inbound
        Dim itParams As New RSZX_IPAR_VAR_GETTable
        Dim etParams As New RSZX_EPAR_VAR_GETTable

        ' Outbound
        Dim etValueVars As RSZX_VARIABLESTable
        Dim etHNodeVars As RSZX_VARIABLESTable
        Dim etHierVars As RSZX_VARIABLESTable
        Dim etVersVars As RSZX_VARIABLESTable
        Dim etDateVars As RSZX_VARIABLESTable

        ' Return Code
        Dim lReturnCode As Integer
        Dim lCacheKey As String
        Dim lNewVariables As ISelVariables = Nothing

        ' Exit Sub inside SyncLock still releases the lock, so the early exits below do not leave
        ' ConnectionSync held.
        SyncLock ConnectionSync

            'Allow empty info object for hier variable retrieval, when info object may not have been initialized with the base char name
            If iInfoObject Is Nothing OrElse iInfoObject.TechName = "" Then
                Exit Sub
            End If

            lCacheKey = Me.CreateVariableCacheKey(iInfoObject)
            ' Each hit rebuilds pAllVariables from the cached entry, so changes made to the
            ' collection after one load are not seen by the next load of the same name.
            Dim lVariables As SelCacheEntry = SELDataCache.GetValue(lCacheKey)
            If (lVariables Is Nothing) Then

                ' Create abap Tabels
                Call Me.CreateVariablesGetTables(iInfoObject.TechName, iInfoObject.InfoProviderName, itParams, etParams, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars)
                'RFC to get Variables
                pSelRFCInterface.SAPVariablesGet(itParams, etParams, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars, lReturnCode, False)

                ' A non-zero return code throws before anything is cached. The next call for the
                ' same name tries the backend again.
                If lReturnCode <> 0 Then
                    Throw New SelSelectorException(New Exception("GetVariables: Backend error"))
                End If

                Dim lInitializeVariablesTable As Boolean = True
                ' For 0HIER_VERS and 0DATE, the earlier contents of pAllVariables are kept and the
                ' new variables appended. These loads extend the previous characteristic's list
                ' instead of replacing it, and the cached copy includes those earlier variables.
                If iInfoObject.TechName = "0HIER_VERS" Or iInfoObject.TechName = "0DATE" Then
                    lInitializeVariablesTable = False
                End If
                Call Me.FillVariablesFromTable(iInfoObject, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars, lInitializeVariablesTable)

                ' The TypeOf test guards the DirectCasts. Other ISelInfoObject implementations
                ' never get the base-characteristic pass.
                If TypeOf iInfoObject Is SelInfoObject AndAlso iInfoObject.TechName <> DirectCast(iInfoObject, SelInfoObject).BaseCharName AndAlso DirectCast(iInfoObject, SelInfoObject).BaseCharName <> "" Then
                    ' The seven tables are reused for the second call, so all of them are cleared
                    ' first. Otherwise the second call's results would be read together with the
                    ' first call's rows.
                    itParams.Clear()
                    etParams.Clear()
                    etValueVars.Clear()
                    etHNodeVars.Clear()
                    etHierVars.Clear()
                    etVersVars.Clear()
                    etDateVars.Clear()

                    Call Me.CreateVariablesGetTables(DirectCast(iInfoObject, SelInfoObject).BaseCharName, iInfoObject.InfoProviderName, itParams, etParams, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars)
                    pSelRFCInterface.SAPVariablesGet(itParams, etParams, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars, lReturnCode, False)
                    If lReturnCode <> 0 Then
                        Throw New SelSelectorException(New Exception("GetVariables: Backend error"))
                    End If
                    Call Me.FillVariablesFromTable(iInfoObject, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars, False)
                End If
                If pAllVariables IsNot Nothing Then
                    ' The cache receives a separate collection made by CreateVariables and filled
                    ' with the current variables. Later clears of pAllVariables through
                    ' InitializeVariables therefore do not empty the cache entry.
                    lNewVariables = pAllVariables.CreateVariables()
                    For Each lVariable As ISelVariable In pAllVariables
                        lNewVariables.Add(lVariable)
                    Next
                End If
                lVariables = New SelCacheEntry(lCacheKey, lNewVariables)
                SELDataCache.Add(lVariables)
                Exit Sub
            Else
                ' A cache hit assigns a copy as well, so a later load that clears pAllVariables in
                ' place leaves the cached entry intact.
                pAllVariables = DirectCast(lVariables.Value, ISelVariables).CreateVariables()
                For Each lVariable As ISelVariable In DirectCast(lVariables.Value, ISelVariables)
                    pAllVariables.Add(lVariable)
                Next
                Exit Sub
            End If

        End SyncLock

    End Sub

    ''' <summary>
    ''' The key uses TechName only, not InfoProviderName or the base characteristic. The first load
    ''' for a name decides what later loads with that name receive until the cache is cleared.
    ''' </summary>
    Private Function CreateVariableCacheKey(ByVal iInfoObject As ISelInfoObject) As String
        Return iInfoObject.TechName & ":" & "AllVariables"
    End Function

    Public ReadOnly Property SupportsFavourites() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsFavourites
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    '*--------------------------------------------------------------------
    '   LoadFavourites
    '*--------------------------------------------------------------------
    Sub LoadFavourites(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelConditions() As com.sap.bi.et.selector.api.SelPersFilterCondition, Optional ByVal iValueSetType As String = "F") Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadFavourites

        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        ' A compound characteristic is skipped unless UseConcatenatedValue is set. In that case no
        ' request is made and Favourites keeps its previous content.
        If iInfoObject.IsCompoundCharacteristic = False OrElse iInfoObject.UseConcatenatedValue Then

            param.Add("IOBJNM", iInfoObject.TechName)

            If iInfoObject.ActiveHierarchy Is Nothing = True Then
                ' !FLATLIST asks for favourites outside any hierarchy. With an active hierarchy,
                ' its name is sent instead.
                param.Add("HIENM", "!FLATLIST")
            Else
                param.Add("HIENM", iInfoObject.ActiveHierarchy.TechName)
            End If
            param.Add("VALUE_SET_TYPE", iValueSetType)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "GET_FAVOURITES")

            ' get Filters
            Me.FillPersValueFilter(param, iSelConditions)

            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadFavourites")

            Me.FillFavourites(lReturnMessage, iInfoObject)
        End If
    End Sub

    ''' <summary>
    ''' Sends every entry of Favourites with CMD SAVE_FAVOURITES. Nothing fields are replaced by
    ''' empty strings on the stored objects themselves, so saving also changes the in-memory list.
    ''' Compound characteristics are skipped unless UseConcatenatedValue is set.
    ''' </summary>
    Sub SaveFavourites(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, Optional ByVal iValueSetType As String = "F") Implements com.sap.bi.et.selector.api.ISelGetMetaData.SaveFavourites
        Dim param As New SelParameter
        Dim subscript As Integer = 0
        Dim lFavourite As ISelPersonalValue
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lFlagExternal As Boolean = False

        If iInfoObject.IsCompoundCharacteristic = False OrElse iInfoObject.UseConcatenatedValue Then

            param.Add("IOBJNM", iInfoObject.TechName)
            param.Add("VALUE_SET_TYPE", iValueSetType)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "SAVE_FAVOURITES")

            For subscript = 0 To Favourites.Count - 1
                lFavourite = Favourites(subscript)
                param.Add("FILTER_VALUE_LOW_INT_NC", subscript + 1, lFavourite.LowValueNC)
                param.Add("FILTER_VALUE_LOW_INT", subscript + 1, lFavourite.LowValue)
                If lFavourite.LowExternalValue Is Nothing Then
                    lFavourite.LowExternalValue = ""
                End If
                param.Add("FILTER_VALUE_LOW_EXT", subscript + 1, lFavourite.LowExternalValue)


                If lFavourite.HighValue Is Nothing Then
                    lFavourite.HighValue = ""
                End If
                If lFavourite.HighValueNC Is Nothing Then
                    lFavourite.HighValueNC = ""
                End If
                If lFavourite.HighExternalValue Is Nothing Then
                    lFavourite.HighExternalValue = ""
                End If
                param.Add("FILTER_VALUE_HIGH_INT_NC", subscript + 1, lFavourite.HighValueNC)
                param.Add("FILTER_VALUE_HIGH_INT", subscript + 1, lFavourite.HighValue)

                param.Add("FILTER_VALUE_HIGH_EXT", subscript + 1, lFavourite.HighExternalValue)

                ' VALIDATE_EXTERNAL_VALUES is added once, for the first entry that has an external
                ' low value but neither internal low value. In VB a Nothing string compares equal
                ' to "", so Nothing internal values count as empty here.
                If lFlagExternal = False Then
                    If lFavourite.LowValue = "" AndAlso lFavourite.LowValueNC = "" Then
                        If lFavourite.LowExternalValue <> "" OrElse lFavourite.LowExternalValueNC <> "" Then
                            lFlagExternal = True
                            param.Add("VALIDATE_EXTERNAL_VALUES", "X")
                        End If
                    End If
                End If

                param.Add("FILTER_OPTION", subscript + 1, SELConvert.ToAbap(lFavourite.Operator))
                param.Add("FILTER_SIGN", subscript + 1, SELConvert.ToAbap(lFavourite.Sign))

                If lFavourite.UID Is Nothing Then
                    lFavourite.UID = ""
                End If
                param.Add("FILTER_VALUE_PERS_ID", subscript + 1, lFavourite.UID)

                If lFavourite.NodeIObjName Is Nothing Then
                    lFavourite.NodeIObjName = ""
                End If
                param.Add("FILTER_NODE_IOBJNM", subscript + 1, lFavourite.NodeIObjName)

                If lFavourite.HierarchyName Is Nothing Then
                    lFavourite.HierarchyName = ""
                End If
                param.Add("HIENM", subscript + 1, lFavourite.HierarchyName)
                param.Add("PERS_LOW_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.LowFlag))
                param.Add("PERS_HIGH_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.HighFlag))
                ' The value-set id and text are sent only for PersValueSet entries. Other entries
                ' send empty strings so every subscript has both fields.
                If lFavourite.LowFlag <> SELTPersValFlag.PersValueSet Then
                    param.Add("PERS_SET_ID", subscript + 1, "")
                    param.Add("PERS_SET_TEXT", subscript + 1, "")
                Else
                    param.Add("PERS_SET_ID", subscript + 1, lFavourite.ValueSetId)
                    param.Add("PERS_SET_TEXT", subscript + 1, lFavourite.ValueSetText)
                End If
            Next

            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "SaveFavourites")
        End If
    End Sub

    ''' <summary>
    ''' Saves iPersonalValues as a user value set (type U). PERS_SET_ID and PERS_SET_TEXT are sent
    ''' once without a subscript and again with every entry. With no values, no backend call is made
    ''' at all, unlike DeleteFavourites.
    ''' </summary>
    Sub SaveUserFavourites(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iPersonalValues As com.sap.bi.et.selector.api.ISelPersonalValues, ByVal iValueSetId As String, ByVal iValueSetText As String) Implements com.sap.bi.et.selector.api.ISelGetMetaData.SaveUserFavourites
        Dim param As New SelParameter
        Dim subscript As Integer = 0
        Dim lFavourite As ISelPersonalValue
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lFlagExternal As Boolean = False

        If iInfoObject.IsCompoundCharacteristic = False OrElse iInfoObject.UseConcatenatedValue Then

            param.Add("IOBJNM", iInfoObject.TechName)
            param.Add("VALUE_SET_TYPE", "U")
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "SAVE_FAVOURITES")

            If iValueSetId Is Nothing Then
                iValueSetId = ""
            End If
            param.Add("PERS_SET_ID", iValueSetId)
            If iValueSetText Is Nothing Then
                iValueSetText = ""
            End If
            param.Add("PERS_SET_TEXT", iValueSetText)

            If iPersonalValues Is Nothing = False AndAlso iPersonalValues.Count >= 1 Then
                For subscript = 0 To iPersonalValues.Count - 1
                    lFavourite = iPersonalValues.Item(subscript)
                    param.Add("FILTER_VALUE_LOW_INT_NC", subscript + 1, lFavourite.LowValueNC)
                    param.Add("FILTER_VALUE_LOW_INT", subscript + 1, lFavourite.LowValue)
                    If lFavourite.LowExternalValue Is Nothing Then
                        lFavourite.LowExternalValue = ""
                    End If
                    param.Add("FILTER_VALUE_LOW_EXT", subscript + 1, lFavourite.LowExternalValue)


                    If lFavourite.HighValue Is Nothing Then
                        lFavourite.HighValue = ""
                    End If
                    If lFavourite.HighValueNC Is Nothing Then
                        lFavourite.HighValueNC = ""
                    End If
                    If lFavourite.HighExternalValue Is Nothing Then
                        lFavourite.HighExternalValue = ""
                    End If
                    param.Add("FILTER_VALUE_HIGH_INT_NC", subscript + 1, lFavourite.HighValueNC)
                    param.Add("FILTER_VALUE_HIGH_INT", subscript + 1, lFavourite.HighValue)

                    param.Add("FILTER_VALUE_HIGH_EXT", subscript + 1, lFavourite.HighExternalValue)

                    If lFlagExternal = False Then
                        If lFavourite.LowValue = "" AndAlso lFavourite.LowValueNC = "" Then
                            If lFavourite.LowExternalValue <> "" OrElse lFavourite.LowExternalValueNC <> "" Then
                                lFlagExternal = True
                                param.Add("VALIDATE_EXTERNAL_VALUES", "X")
                            End If
                        End If
                    End If

                    param.Add("FILTER_OPTION", subscript + 1, SELConvert.ToAbap(lFavourite.Operator))
                    param.Add("FILTER_SIGN", subscript + 1, SELConvert.ToAbap(lFavourite.Sign))

                    If lFavourite.UID Is Nothing Then
                        lFavourite.UID = ""
                    End If
                    param.Add("FILTER_VALUE_PERS_ID", subscript + 1, lFavourite.UID)

                    If lFavourite.NodeIObjName Is Nothing Then
                        lFavourite.NodeIObjName = ""
                    End If
                    param.Add("FILTER_NODE_IOBJNM", subscript + 1, lFavourite.NodeIObjName)

                    If lFavourite.HierarchyName Is Nothing Then
                        lFavourite.HierarchyName = ""
                    End If
                    param.Add("HIENM", subscript + 1, lFavourite.HierarchyName)
                    param.Add("PERS_LOW_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.LowFlag))
                    param.Add("PERS_HIGH_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.HighFlag))

                    param.Add("PERS_SET_ID", subscript + 1, iValueSetId)
                    param.Add("PERS_SET_TEXT", subscript + 1, iValueSetText)
                Next

                pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "SaveFavourites")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs for compound characteristics as well and always calls the backend, even with no values,
    ''' in which case only the header fields are sent. External values are not sent. Entries are
    ''' identified by internal values, operator, sign, PERS_ID, node object, hierarchy and flags.
    ''' </summary>
    Sub DeleteFavourites(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iDeleteValues As com.sap.bi.et.selector.api.ISelPersonalValues, Optional ByVal iValueSetType As String = "F", Optional ByVal iValueSetId As String = Nothing) Implements com.sap.bi.et.selector.api.ISelGetMetaData.DeleteFavourites
        Dim param As New SelParameter
        Dim subscript As Integer = 0
        Dim lFavourite As ISelPersonalValue
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        param.Add("IOBJNM", iInfoObject.TechName)
        param.Add("VALUE_SET_TYPE", iValueSetType)
        If (iValueSetId Is Nothing) = True Then
            iValueSetId = String.Empty
        End If
        param.Add("PERS_SET_ID", iValueSetId)
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "DELETE_FAVOURITES")

        If iDeleteValues Is Nothing = False AndAlso iDeleteValues.Count > 0 Then
            For subscript = 0 To iDeleteValues.Count - 1
                lFavourite = iDeleteValues.Item(subscript)
                param.Add("FILTER_VALUE_LOW_INT_NC", subscript + 1, lFavourite.LowValueNC)
                param.Add("FILTER_VALUE_LOW_INT", subscript + 1, lFavourite.LowValue)

                If lFavourite.HighValue Is Nothing Then
                    lFavourite.HighValue = ""
                End If
                If lFavourite.HighValueNC Is Nothing Then
                    lFavourite.HighValueNC = ""
                End If
                param.Add("FILTER_VALUE_HIGH_INT_NC", subscript + 1, lFavourite.HighValueNC)
                param.Add("FILTER_VALUE_HIGH_INT", subscript + 1, lFavourite.HighValue)

                param.Add("FILTER_OPTION", subscript + 1, SELConvert.ToAbap(lFavourite.Operator))
                param.Add("FILTER_SIGN", subscript + 1, SELConvert.ToAbap(lFavourite.Sign))

                If lFavourite.UID Is Nothing Then
                    lFavourite.UID = ""
                End If
                param.Add("FILTER_VALUE_PERS_ID", subscript + 1, lFavourite.UID)

                If lFavourite.NodeIObjName Is Nothing Then
                    lFavourite.NodeIObjName = ""
                End If
                param.Add("FILTER_NODE_IOBJNM", subscript + 1, lFavourite.NodeIObjName)

                If lFavourite.HierarchyName Is Nothing Then
                    lFavourite.HierarchyName = ""
                End If
                param.Add("HIENM", subscript + 1, lFavourite.HierarchyName)
                param.Add("PERS_LOW_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.LowFlag))
                param.Add("PERS_HIGH_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.HighFlag))
                ' The value-set id is sent as it is. Unlike ValueSetText just below, a Nothing id
                ' is not turned into an empty string first.
                param.Add("PERS_SET_ID", subscript + 1, lFavourite.ValueSetId)
                If lFavourite.ValueSetText Is Nothing Then
                    lFavourite.ValueSetText = String.Empty
                End If
                param.Add("PERS_SET_TEXT", subscript + 1, lFavourite.ValueSetText)

            Next
        End If

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "DeleteFavourites")
    End Sub


    ''' <summary>
    ''' Sends the same request as LoadFavourites for value-set type U, limited to one PERS_SET_ID.
    ''' There is no compound check, and the result is returned instead of stored in pFavourites.
    ''' </summary>
    Public Function LoadFavouriteChildren(ByVal cInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelConditions() As com.sap.bi.et.selector.api.SelPersFilterCondition, ByVal iValueSetId As String) As com.sap.bi.et.selector.api.ISelPersonalValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadFavouriteChildren
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()


        param.Add("IOBJNM", cInfoObject.TechName)
        If cInfoObject.ActiveHierarchy Is Nothing = True Then
            param.Add("HIENM", "!FLATLIST")
        Else
            param.Add("HIENM", cInfoObject.ActiveHierarchy.TechName)
        End If
        param.Add("PERS_SET_ID", iValueSetId)
        param.Add("VALUE_SET_TYPE", "U")
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_FAVOURITES")

        ' get Filters
        Me.FillPersValueFilter(param, iSelConditions)

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, cInfoObject.TechName, "LoadFavouriteChildren")

        Return Me.FillFavouriteChildren(lReturnMessage, cInfoObject)
    End Function

    ''' <summary>
    ''' Returns the collection FillFavourites built. SaveFavourites iterates this same collection,
    ''' so changes made through this reference are what gets saved.
    ''' </summary>
    Public ReadOnly Property Favourites() As com.sap.bi.et.selector.api.ISelPersonalValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.Favourites
        Get
            Return pFavourites
        End Get
    End Property

    Public ReadOnly Property SupportsHistory() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsHistory
        Get
            Return SELTSupport.Yes
        End Get
    End Property
    '*--------------------------------------------------------------------
    '   LoadHistory
    '*--------------------------------------------------------------------
    Sub LoadHistory(ByVal cInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelConditions() As com.sap.bi.et.selector.api.SelPersFilterCondition, Optional ByVal bFlagAllowContainsPattern As Boolean = False) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadHistory
        ' The raw reply string is cached under CreateHistoryCacheKey and FillHistory parses it
        ' again on every call. bFlagAllowContainsPattern, TextType and RangeMultiplicity are
        ' therefore applied fresh even when the reply comes from the cache.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lCacheKey As String

        lCacheKey = Me.CreateHistoryCacheKey(cInfoObject, iSelConditions)
        Dim lHistoryEntry As SelCacheEntry = SELDataCache.GetValue(lCacheKey)

        If lHistoryEntry Is Nothing Then

            param.Add("IOBJNM", cInfoObject.TechName)
            param.Add("HIENM", "!FLATLIST")
            param.Add("VALUE_SET_TYPE", "H")
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "GET_HISTORY")

            ' When a hierarchy-node condition was sent, HIENM is added a second time with a blank
            ' value after !FLATLIST.
            If Me.FillPersValueFilter(param, iSelConditions) Then
                param.Add("HIENM", "")
            End If

            ' VAR_CURRENT_MEMEBER is not part of the cache key, so a reply cached in one context
            ' is reused in the other.
            If SELContextFactory.ContextQDIsFilterArea Then
                param.Add("VAR_CURRENT_MEMEBER", "X")
            Else
                param.Add("VAR_CURRENT_MEMEBER", "")
            End If

            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, cInfoObject.TechName, "LoadHistory")

            ' The reply is cached before FillHistory parses it, so a reply that fails to parse is
            ' still reused by later calls until the cache is cleared.
            lHistoryEntry = New SelCacheEntry(lCacheKey, lReturnMessage)
            SELDataCache.Add(lHistoryEntry)
        Else
            lReturnMessage = CStr(lHistoryEntry.Value)
        End If

        Me.FillHistory(lReturnMessage, cInfoObject, bFlagAllowContainsPattern)
    End Sub

    ''' <summary>
    ''' Appends the flag, parameter selection and sign of every non-Nil condition, the same
    ''' fields FillPersValueFilter sends. "MAT" with one such condition gives
    ''' "MAT:History:&lt;flag&gt;:&lt;selection&gt;:&lt;sign&gt;". Without conditions the key is
    ''' "MAT:History", apart from LoadInfoObject's bare TechName.
    ''' </summary>
    Private Function CreateHistoryCacheKey(ByVal iInfoObject As ISelInfoObject, ByVal iSelConditions() As com.sap.bi.et.selector.api.SelPersFilterCondition) As String
        Dim lCacheKey As String = iInfoObject.TechName & ":History"
        If Not iSelConditions Is Nothing AndAlso iSelConditions.Length > 0 Then
            Dim i As Integer
            Dim selCondition As SelPersFilterCondition

            For i = 0 To iSelConditions.Length - 1
                selCondition = iSelConditions(i)
                If selCondition.ValueFlag <> SELTPersValFlag.Nil Then
                    lCacheKey = lCacheKey & ":" & selCondition.ValueFlag & ":" & selCondition.ParameterSelection & ":" & selCondition.Sign
                End If
            Next
        End If

        Return lCacheKey
    End Function


    '*--------------------------------------------------------------------
    '   SaveHistory
    '*--------------------------------------------------------------------
    Sub SaveHistory(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) Implements com.sap.bi.et.selector.api.ISelGetMetaData.SaveHistory
        Dim param As New SelParameter
        Dim subscript As Integer = 0
        Dim lHistoryVal As ISelPersonalValue
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lFlagExternal As Boolean = False
        Dim lTotal As Integer

        ' Sends at most the first MAX_HISTORY_COUNT entries of History, in list order. Entries
        ' after that stay in memory but are not saved. Afterwards the whole SELDataCache is
        ' cleared, which also drops metadata and variable entries stored there.
        param.Add("IOBJNM", iInfoObject.TechName)
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "SAVE_HISTORY")

        ' limit to max 20 values
        If History.Count > MAX_HISTORY_COUNT Then
            lTotal = MAX_HISTORY_COUNT
        Else
            lTotal = History.Count
        End If

        For subscript = 0 To lTotal - 1
            lHistoryVal = History(subscript)

            param.Add("FILTER_VALUE_LOW_INT_NC", subscript + 1, lHistoryVal.LowValueNC)
            param.Add("FILTER_VALUE_LOW_INT", subscript + 1, lHistoryVal.LowValue)

            If lHistoryVal.LowExternalValue Is Nothing Then
                lHistoryVal.LowExternalValue = ""
            End If
            param.Add("FILTER_VALUE_LOW_EXT", subscript + 1, lHistoryVal.LowExternalValue)


            If lHistoryVal.HighValue Is Nothing Then
                lHistoryVal.HighValue = ""
            End If
            If lHistoryVal.HighValueNC Is Nothing Then
                lHistoryVal.HighValueNC = ""
            End If
            If lHistoryVal.HighExternalValue Is Nothing Then
                lHistoryVal.HighExternalValue = ""
            End If
            param.Add("FILTER_VALUE_HIGH_INT_NC", subscript + 1, lHistoryVal.HighValueNC)
            param.Add("FILTER_VALUE_HIGH_INT", subscript + 1, lHistoryVal.HighValue)
            param.Add("FILTER_VALUE_HIGH_EXT", subscript + 1, lHistoryVal.HighExternalValue)

            If lFlagExternal = False Then
                If lHistoryVal.LowValue = "" AndAlso lHistoryVal.LowValueNC = "" Then
                    If lHistoryVal.LowExternalValue <> "" OrElse lHistoryVal.LowExternalValueNC <> "" Then
                        lFlagExternal = True
                        param.Add("VALIDATE_EXTERNAL_VALUES", "X")
                    End If
                End If
            End If

            param.Add("FILTER_OPTION", subscript + 1, SELConvert.ToAbap(lHistoryVal.Operator))
            param.Add("FILTER_SIGN", subscript + 1, SELConvert.ToAbap(lHistoryVal.Sign))

            If lHistoryVal.UID Is Nothing Then
                lHistoryVal.UID = ""
            End If
            param.Add("FILTER_VALUE_PERS_ID", subscript + 1, lHistoryVal.UID)

            If lHistoryVal.NodeIObjName Is Nothing Then
                lHistoryVal.NodeIObjName = ""
            End If
            param.Add("FILTER_NODE_IOBJNM", subscript + 1, lHistoryVal.NodeIObjName)

            If lHistoryVal.HierarchyName Is Nothing Then
                lHistoryVal.HierarchyName = ""
            End If
            param.Add("HIENM", subscript + 1, lHistoryVal.HierarchyName)

            ' HIER_VERSION is sent only by history saves. It comes from the HIEVERSION value that
            ' FillHistory read.
            param.Add("HIER_VERSION", subscript + 1, lHistoryVal.HierVersion)
            param.Add("PERS_LOW_FLAG", subscript + 1, SELConvert.ToAbap(lHistoryVal.LowFlag))
            param.Add("PERS_HIGH_FLAG", subscript + 1, SELConvert.ToAbap(lHistoryVal.HighFlag))
            If lHistoryVal.LowFlag <> SELTPersValFlag.PersValueSet Then
                param.Add("PERS_SET_ID", subscript + 1, "")
                param.Add("PERS_SET_TEXT", subscript + 1, "")
            Else
                param.Add("PERS_SET_ID", subscript + 1, lHistoryVal.ValueSetId)
                param.Add("PERS_SET_TEXT", subscript + 1, lHistoryVal.ValueSetText)
            End If

        Next

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "SaveHistory")
        ' Cached history replies are outdated now.
        SELDataCache.ClearCache()
    End Sub

    ''' <summary>
    ''' SaveHistory reads this same collection, so entries a caller adds to it are saved.
    ''' LoadHistory replaces the object entirely.
    ''' </summary>
    Public ReadOnly Property History() As com.sap.bi.et.selector.api.ISelPersonalValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.History
        Get
            Return pHistory
        End Get
    End Property


    Public ReadOnly Property SupportsHierHistory() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsHierHistory
        Get
            Return SELTSupport.Yes
        End Get
    End Property
    '*--------------------------------------------------------------------
    '   LoadHierHistory
    '*--------------------------------------------------------------------
    Sub LoadHierHistory(ByVal cInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy, ByVal iSelConditions() As com.sap.bi.et.selector.api.SelPersFilterCondition) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadHierHistory
        ' Not cached, unlike LoadHistory. The hierarchy's name, version, SID and SVER are sent
        ' with the request, and the reply replaces pHierHistory through FillHierPersonalValues.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        param.Add("IOBJNM", cInfoObject.TechName)
        param.Add("HIENM", iHierarchy.TechName)
        param.Add("HIER_VERSION", iHierarchy.Version)
        param.Add("HIER_SID", iHierarchy.HierSID)
        param.Add("HIER_SVER", iHierarchy.HierSVER)
        param.Add("VALUE_SET_TYPE", "H")
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_HISTORY")

        ' get Filters
        Me.FillPersValueFilter(param, iSelConditions)

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, cInfoObject.TechName, "LoadHierHistory")

        Me.FillHierPersonalValues(lReturnMessage, cInfoObject, pHierHistory)
    End Sub

    '*--------------------------------------------------------------------
    '   SaveHierHistory
    '*--------------------------------------------------------------------
    Sub SaveHierHistory(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy) Implements com.sap.bi.et.selector.api.ISelGetMetaData.SaveHierHistory
        Dim param As New SelParameter
        Dim subscript As Integer = 0
        Dim lFavourite As ISelPersonalValue
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lFlagExternal As Boolean = False

        ' Sends every HierHistory entry with CMD SAVE_HISTORY, in the same field layout as
        ' SaveHistory without HIER_VERSION and without the MAX_HISTORY_COUNT limit. Compound
        ' characteristics are skipped unless UseConcatenatedValue is set.
        If iInfoObject.IsCompoundCharacteristic = False OrElse iInfoObject.UseConcatenatedValue Then

            param.Add("IOBJNM", iInfoObject.TechName)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "SAVE_HISTORY")

            For subscript = 0 To HierHistory.Count - 1
                lFavourite = HierHistory(subscript)
                param.Add("FILTER_VALUE_LOW_INT_NC", subscript + 1, lFavourite.LowValueNC)
                param.Add("FILTER_VALUE_LOW_INT", subscript + 1, lFavourite.LowValue)
                If lFavourite.LowExternalValue Is Nothing Then
                    lFavourite.LowExternalValue = ""
                End If
                param.Add("FILTER_VALUE_LOW_EXT", subscript + 1, lFavourite.LowExternalValue)


                If lFavourite.HighValue Is Nothing Then
                    lFavourite.HighValue = ""
                End If
                If lFavourite.HighValueNC Is Nothing Then
                    lFavourite.HighValueNC = ""
                End If
                If lFavourite.HighExternalValue Is Nothing Then
                    lFavourite.HighExternalValue = ""
                End If
                param.Add("FILTER_VALUE_HIGH_INT_NC", subscript + 1, lFavourite.HighValueNC)
                param.Add("FILTER_VALUE_HIGH_INT", subscript + 1, lFavourite.HighValue)

                param.Add("FILTER_VALUE_HIGH_EXT", subscript + 1, lFavourite.HighExternalValue)

                If lFlagExternal = False Then
                    If lFavourite.LowValue = "" AndAlso lFavourite.LowValueNC = "" Then
                        If lFavourite.LowExternalValue <> "" OrElse lFavourite.LowExternalValueNC <> "" Then
                            lFlagExternal = True
                            param.Add("VALIDATE_EXTERNAL_VALUES", "X")
                        End If
                    End If
                End If


                param.Add("FILTER_OPTION", subscript + 1, SELConvert.ToAbap(lFavourite.Operator))
                param.Add("FILTER_SIGN", subscript + 1, SELConvert.ToAbap(lFavourite.Sign))

                If lFavourite.UID Is Nothing Then
                    lFavourite.UID = ""
                End If
                param.Add("FILTER_VALUE_PERS_ID", subscript + 1, lFavourite.UID)

                If lFavourite.NodeIObjName Is Nothing Then
                    lFavourite.NodeIObjName = ""
                End If
                param.Add("FILTER_NODE_IOBJNM", subscript + 1, lFavourite.NodeIObjName)

                If lFavourite.HierarchyName Is Nothing Then
                    lFavourite.HierarchyName = ""
                End If
                param.Add("HIENM", subscript + 1, lFavourite.HierarchyName)

                param.Add("PERS_LOW_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.LowFlag))
                param.Add("PERS_HIGH_FLAG", subscript + 1, SELConvert.ToAbap(lFavourite.HighFlag))

                If lFavourite.LowFlag <> SELTPersValFlag.PersValueSet Then
                    param.Add("PERS_SET_ID", subscript + 1, "")
                    param.Add("PERS_SET_TEXT", subscript + 1, "")
                Else
                    param.Add("PERS_SET_ID", subscript + 1, lFavourite.ValueSetId)
                    param.Add("PERS_SET_TEXT", subscript + 1, lFavourite.ValueSetText)
                End If

            Next

            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "SaveHierHistory")
        End If
    End Sub


    ''' <summary>
    ''' Holds the collection built by FillHierPersonalValues, whose order is the reverse of the
    ''' reply.
    ''' </summary>
    Public ReadOnly Property HierHistory() As com.sap.bi.et.selector.api.ISelPersonalValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.HierHistory
        Get
            Return pHierHistory
        End Get
    End Property

    Public ReadOnly Property SupportsAttributes() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsAttributes
        Get
            Return SELTSupport.Yes
        End Get
    End Property
    '*--------------------------------------------------------------------
    '   Settings
    '*--------------------------------------------------------------------
    Public ReadOnly Property SupportsSettings() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsSettings
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    '*--------------------------------------------------------------------
    '   LoadSettings
    '*--------------------------------------------------------------------
    Sub LoadSettings(ByVal cInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadSettings
        ' Reads MAX_ROWS, F4MODE and per-attribute presentation from GET_USER_SETTINGS through
        ' FillDisplaySettings. Attribute order and visibility change as positions are applied, so
        ' attribute metadata should already be loaded.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        param.Add("IOBJNM", cInfoObject.TechName)
        param.Add("HIENM", "!FLATLIST")

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_USER_SETTINGS")

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, cInfoObject.TechName, "LoadSettings")

        Me.FillDisplaySettings(lReturnMessage, cInfoObject)

    End Sub

    '*--------------------------------------------------------------------
    '   SaveSettings
    '*--------------------------------------------------------------------
    Sub SaveSettings(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) Implements com.sap.bi.et.selector.api.ISelGetMetaData.SaveSettings
        ' Counterpart of LoadSettings. Read mode, row limit and start mode are sent once, then the
        ' info object's own presentation, then each visible attribute (see FillSettingsInParam).
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        param.Add("IOBJNM", iInfoObject.TechName)
        param.Add("HIENM", "!FLATLIST")

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "SAVE_USER_SETTINGS")
        param.Add("F4MODE", SELConvert.ToAbap(iInfoObject.UserSetReadMode))
        param.Add("MAX_ROWS", iInfoObject.MaxRows.ToString)
        param.Add("START_MODE", SELConvert.ToAbap(iInfoObject.StartMode))

        Me.FillSettingsInParam(param, iInfoObject)

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "SaveSettings")

    End Sub


    Public Function LoadInfoObject(ByVal iInfoObjectName As String, ByVal cInfoObject As com.sap.bi.et.selector.api.ISelInfoObject) As com.sap.bi.et.selector.api.SELTProcessResult Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadInfoObject
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        ' Metadata replies are cached under the bare info object name, and the cached reply is
        ' parsed into cInfoObject again each time. InfoProviderName and the handle are sent but
        ' are not part of the key, so another object with the same name gets the first reply.
        Dim lMetaData As SelCacheEntry = SELDataCache.GetValue(iInfoObjectName)

        If lMetaData Is Nothing Then
            param.Add("IOBJNM", iInfoObjectName)
            ' Normalizes the caller's object, not just the request. A Nothing provider is stored
            ' back as an empty string.
            If cInfoObject.InfoProviderName = Nothing Then cInfoObject.InfoProviderName = ""
            param.Add("INFO_PROVIDER", cInfoObject.InfoProviderName)
            param.Add("HANDLE", cInfoObject.SessionHandle)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "GET_META_DATA")
            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObjectName, "LoadInfoObject")

            lMetaData = New SelCacheEntry(iInfoObjectName, lReturnMessage)
            SELDataCache.Add(lMetaData)
        Else
            lReturnMessage = CStr(lMetaData.Value)
        End If

        ' Always returns Success. Failures only reach the caller as exceptions from the backend
        ' call or from FillMetaData.
        Me.FillMetaData(lReturnMessage, cInfoObject)
        Return SELTProcessResult.Success
    End Function
    ''' <summary>
    ''' Set by LoadHierarchiesByVarId and read by LoadHierarchies. It persists across calls until
    ''' another LoadHierarchiesByVarId with VHParameters overwrites it.
    ''' </summary>
    Private VarId As String = ""
    Private VarHandle As String = ""

    ''' <summary>
    ''' With VHParameters Nothing, the earlier VarId and VarHandle stay in place, so a previous
    ''' variable context still applies to the next LoadHierarchies.
    ''' </summary>
    Public Sub LoadHierarchiesByVarId(ByVal iInfoObject As ISelInfoObject)
        If Not iInfoObject.VHParameters Is Nothing Then
            VarId = iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM
            VarHandle = iInfoObject.VHParameters.VHParameters.VAR_ID.HANDLE
        End If
    End Sub
    ''' <summary>
    ''' Fills cHierarchies from GET_HIERARCHIES. The stored variable name and handle are sent only
    ''' when isSELDR holds and VarId is not empty. Always returns Success, and failures surface as
    ''' exceptions.
    ''' </summary>
    Public Function LoadHierarchies(ByVal iInfoObjectName As String, ByVal cHierarchies As com.sap.bi.et.selector.api.ISelHierarchies) As com.sap.bi.et.selector.api.SELTProcessResult Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadHierarchies
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        param.Add("IOBJNM", iInfoObjectName)
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_HIERARCHIES")
        ' SEL_DR Changes
        If SELCapabilities.isSELDR = True AndAlso _
            VarId IsNot Nothing AndAlso _
            Not VarId.Equals(String.Empty) Then
            param.Add("VARNM", VarId)
            param.Add("HANDLE", VarHandle)
        End If
        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObjectName, "LoadHierarchies")

        Me.FillHierMetaData(lReturnMessage, cHierarchies)

        Return SELTProcessResult.Success
    End Function

    '* Searching
    Public Sub LoadSearchResults(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelectionConditions As com.sap.bi.et.selector.api.ISelSelectionConditions, ByVal iSelectedAttributes As com.sap.bi.et.selector.api.ISelAttributes, Optional ByVal iReturnValues As Boolean = False) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadSearchResults

        ' Follows LoadValues but without paging, the ConnectionSync lock or lDtTable filters.
        ' COUNT 0 with RETURN_DATA X asks for all rows, and the result goes to pSearchResults.
        ' pColumns is overwritten here, so a later MergeValues renames fetched pages using the
        ' search layout.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lPrevReadMode As SELTReadMode
        Dim lVarName As String

        ' Get all values as no paging is provided
        pFromLine = 0

        param.Add("MAX_ROWS", iInfoObject.MaxRows.ToString)
        param.Add("LINE", pFromLine.ToString)
        param.Add("COUNT", 0.ToString)
        param.Add("RETURN_DATA", "X")

        param.Add("IOBJNM", iInfoObject.TechName)

        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)

        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
        ' ReadMode is restored right after F4MODE is computed, following the same sequence as
        ' LoadValues.
        iInfoObject.ReadMode = lPrevReadMode


        If SELCapabilities.isSELDR = True Then
            If Not iInfoObject.VHParameters Is Nothing Then
                lVarName = iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM
            End If
            If Not lVarName Is Nothing AndAlso Not lVarName.Equals(String.Empty) Then
                param.Add("VARNM", iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM)
                param.Add("HANDLE", iInfoObject.VHParameters.VHParameters.VAR_ID.HANDLE)
            Else
                param.Add("VARNM", Nothing)
                param.Add("HANDLE", iInfoObject.SessionHandle)
            End If
        Else
            param.Add("HANDLE", iInfoObject.SessionHandle)
            Call Me.FillSelDrTable(param, iInfoObject.VHParameters)
        End If

        ' A Nothing provider is stored back on the caller's object as an empty string before it is
        ' sent.
        If iInfoObject.InfoProviderName Is Nothing Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)
        param.Add("ONLY_AUTH_VALUES", SELConvert.ToAbap(iInfoObject.ShowOnlyAuthorizedValues))
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_VALUE_STRUCTURE")
        param.Add("VARIABLE_VALUE_HELP", IIf(iInfoObject.IsInVariableScreen = True, "X", "").ToString)
        param.Add("LONG_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.LongTextExist))
        param.Add("MEDIUM_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.MediumTextExist))
        param.Add("SHORT_TEXT", SELConvert.ToAbap(DirectCast(iInfoObject, SelInfoObject).TextObject.ShortTextExist))

        If Me.FillSelectionConditions(param, iSelectionConditions, iInfoObject) = True Then
            Me.FillAttrNameTable(param, iSelectedAttributes)
            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadSearchResults1")

            pColumns = Me.GetValuesStructure(lReturnMessage)
            If Not pColumns Is Nothing AndAlso pColumns.Count > 0 Then
                param.Add("CMD", "GET_VALUES")
                pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadSearchResults2")
                Me.FillSearchResults(lReturnMessage, iInfoObject)
            Else
                ' With an empty structure, pSearchResults becomes Nothing, so SearchResults then
                ' returns Nothing rather than an empty list.
                If Not pSearchResults Is Nothing Then
                    pSearchResults = Nothing
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns Nothing before the first search and after a search whose structure came back empty.
    ''' </summary>
    Public ReadOnly Property SearchResults() As com.sap.bi.et.selector.api.ISelSelectionValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.SearchResults
        Get
            Return pSearchResults
        End Get
    End Property


    Public ReadOnly Property SupportsSearch() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsSearch
        Get
            Return SELTSupport.Yes
        End Get
    End Property


    '* Hierarchy Searching
    Sub LoadHierSearchResults(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iSelectionConditions As com.sap.bi.et.selector.api.ISelHierSelectionConditions, ByVal iSelectedAttributes As com.sap.bi.et.selector.api.ISelAttributes, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadHierSearchResults
        ' A request is sent only when iSelectionConditions is not Nothing. Each condition adds one
        ' subscripted block, and the hierarchy, object and handle fields follow once. pHierColumns
        ' is rebuilt before FillHierSearchResults parses the reply.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        Dim iSearchCondition As ISelHierSelectionCondition
        Dim lPrevReadMode As SELTReadMode

        Dim lVarName As String
        Dim lTmpSelLowValue As String
        Dim subscript As Integer = 1
        If Not (iSelectionConditions Is Nothing) Then

            For Each iSearchCondition In iSelectionConditions
                lTmpSelLowValue = iSearchCondition.LowValue
                param.Add("FILTER_IOBJNM", subscript, iSearchCondition.ObjName)
                param.Add("FILTER_OPTION", subscript, SELConvert.ToAbap(iSearchCondition.Operator))
                '*2 Sync: If Operator is "*" and no searchstring is given use only "*" as searchstring - Change(Issue:34936 "Hierarchysearch gets wrong searchpattern with Operator "Includes Pattern"")
                If iSearchCondition.Operator = SELTOperatorType.ContainsPattern Then
                    If Not lTmpSelLowValue Is Nothing Then
                        If lTmpSelLowValue.IndexOf("*") < 0 Then
                            ' A value without an asterisk gets one on each side, so ab becomes
                            ' *ab*. Values that already contain an asterisk are sent unchanged.
                            lTmpSelLowValue = "*" & lTmpSelLowValue & "*"
                        End If
                    Else
                        lTmpSelLowValue = "*"
                    End If
                End If
                param.Add("SEARCH_VALUE", subscript, lTmpSelLowValue)
                If iSearchCondition.ParentNodeId Is Nothing Then
                    ' ParentNodeId is normalized on the caller's condition object, not only for
                    ' the request.
                    iSearchCondition.ParentNodeId = ""
                End If
                param.Add("PARENT_NODEKEY", subscript, iSearchCondition.ParentNodeId)
                ' Searching in key and in text, and returning the tree, are always requested for
                ' every condition.
                param.Add("SEARCH_IN_KEY", subscript, "X")
                param.Add("SEARCH_IN_TEXT", subscript, "X")
                param.Add("SEARCH_RETURN_TREE", subscript, "X")
                param.Add("SEARCH_MAX_LEVEL", subscript, iSearchCondition.MaxSearchLevel)
                subscript = subscript + 1
            Next

            param.Add("HIENM", iHierarchy.TechName)
            param.Add("HIER_VERSION", iHierarchy.Version)
            param.Add("HIER_SID", iHierarchy.HierSID)
            param.Add("HIER_SVER", iHierarchy.HierSVER)
            param.Add("TEXT_DATE", iHierarchy.TextDate)
            param.Add("KEY_DATE_GIVEN", SELConvert.ToAbap(iHierarchy.UseKeyDate))
            param.Add("HIER_KEY_DATE", iHierarchy.DateTo)

            param.Add("IOBJNM", iInfoObject.TechName)

            lPrevReadMode = iInfoObject.ReadMode
            SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
            param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
            iInfoObject.ReadMode = lPrevReadMode

            If SELCapabilities.isSELDR = True Then
                If Not iInfoObject.VHParameters Is Nothing Then
                    lVarName = iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM
                End If
                If Not lVarName Is Nothing AndAlso Not lVarName.Equals(String.Empty) Then
                    param.Add("VARNM", iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM)
                    param.Add("HANDLE", iInfoObject.VHParameters.VHParameters.VAR_ID.HANDLE)
                Else
                    param.Add("VARNM", Nothing)
                    param.Add("HANDLE", iInfoObject.SessionHandle)
                End If
            Else
                param.Add("HANDLE", iInfoObject.SessionHandle)
                Call Me.FillSelDrTable(param, iInfoObject.VHParameters)
            End If

            If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
            param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)
            param.Add("APPLICATION", "SELECTOR")
            param.Add("CMD", "GET_HIER_SEARCH_NODES")

            pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadHierSearchResults")
            ' A new Hashtable is needed because GetHierSearchStructure uses Add, which throws on
            ' keys already present.
            pHierColumns = New System.Collections.Hashtable
            Me.GetHierSearchStructure(pHierColumns, iInfoObject.TechName)
            Me.FillHierSearchResults(lReturnMessage, iInfoObject)
        End If
    End Sub

    Public ReadOnly Property HierSearchResults() As com.sap.bi.et.selector.api.ISelSelectionValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.HierSearchResults
        Get
            Return pHierSearchResults
        End Get
    End Property

    Public ReadOnly Property SupportsHierSearch() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsHierSearch
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    '* Hierarchy Node Filling
    Public ReadOnly Property SupportsHierNodes() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsHierNodes
        Get
            Return SELTSupport.Yes
        End Get
    End Property
    Public ReadOnly Property HierNodeValues() As com.sap.bi.et.selector.api.ISelHierNodeValues Implements com.sap.bi.et.selector.api.ISelGetMetaData.HierNodeValues
        Get
            Return pHierValues
        End Get
    End Property

    '*--------------------------------------------------------------------
    '//    LoadHierNodes - Get Data
    '*--------------------------------------------------------------------
    Sub LoadHierNodes(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy, ByVal iSelectionConditions As com.sap.bi.et.selector.api.ISelSelectionConditions, Optional ByVal iReturnData As Boolean = False, Optional ByVal iWithRestNodes As Boolean = False) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadHierNodes
        ' Requests the initial nodes from level 1 with CMD GET_INITIAL_NODES and replaces
        ' pHierValues through FillHierNodeData. TextType is sent as S, M or L only for those three
        ' text types, and any other type sends no TextType.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lPrevReadMode As SELTReadMode


        ' lets get it at one time
        param.Add("START_LEVEL", "1")
        If iReturnData = True Then
            param.Add("RETURN_DATA", "X")
        End If
        param.Add("HIENM", iHierarchy.TechName)
        param.Add("HIER_VERSION", iHierarchy.Version)
        param.Add("HIER_SID", iHierarchy.HierSID)
        param.Add("HIER_SVER", iHierarchy.HierSVER)
        param.Add("TEXT_DATE", iHierarchy.TextDate)
        param.Add("KEY_DATE_GIVEN", SELConvert.ToAbap(iHierarchy.UseKeyDate))
        param.Add("HIER_KEY_DATE", iHierarchy.DateTo)
        param.Add("IOBJNM", iInfoObject.TechName)

        Dim lVarName As String
        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))


        ' ReadMode is restored once F4MODE is in the list, so the caller's object is left as it
        ' was.
        iInfoObject.ReadMode = lPrevReadMode

        If SELCapabilities.isSELDR = True Then
            If Not iInfoObject.VHParameters Is Nothing Then
                lVarName = iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM
            End If
            If Not lVarName Is Nothing AndAlso Not lVarName.Equals(String.Empty) Then
                param.Add("VARNM", iInfoObject.VHParameters.VHParameters.VAR_ID.VNAM)
                param.Add("HANDLE", iInfoObject.VHParameters.VHParameters.VAR_ID.HANDLE)
            Else
                param.Add("VARNM", Nothing)
                param.Add("HANDLE", iInfoObject.SessionHandle)
            End If
        Else
            param.Add("HANDLE", iInfoObject.SessionHandle)
            Call Me.FillSelDrTable(param, iInfoObject.VHParameters)
        End If
        ' A blank or whitespace-only provider is stored back on the caller's object as an empty
        ' string.
        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""

        ' selectiontype shortText | MediumText | Longtext
        If iInfoObject.TextType = SELTTextType.ShortText Then
            param.Add("TextType", "S")
        ElseIf iInfoObject.TextType = SELTTextType.MediumText Then
            param.Add("TextType", "M")
        ElseIf iInfoObject.TextType = SELTTextType.LongText Then
            param.Add("TextType", "L")
        End If
        ' REST_NODE carries iWithRestNodes, converted by ToAbap.
        param.Add("REST_NODE", SELConvert.ToAbap(iWithRestNodes))
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_INITIAL_NODES")
        param.Add("VARIABLE_VALUE_HELP", IIf(iInfoObject.IsInVariableScreen = True, "X", "").ToString)


        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadHierNodes")

        Me.FillHierNodeData(lReturnMessage, iHierarchy)

    End Sub

    ''' <summary>
    ''' Requests the children of one node by its NodeKey and appends them to cParentNode.Children.
    ''' Unlike LoadHierNodes, it sends no hierarchy fields and no VH or variable data, only the node
    ''' key, object, read mode, text type, handle and provider.
    ''' </summary>
    Sub LoadChildNodes(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal cParentNode As com.sap.bi.et.selector.api.ISelHierNodeValue, ByVal iSelectionConditions As com.sap.bi.et.selector.api.ISelSelectionConditions, Optional ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy = Nothing) Implements com.sap.bi.et.selector.api.ISelGetMetaData.LoadChildNodes
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        Dim lPrevReadMode As SELTReadMode

        param.Add("PARENT_NODEKEY", cParentNode.NodeKey)

        If iInfoObject.InfoProviderName Is Nothing Then iInfoObject.InfoProviderName = ""
        param.Add("IOBJNM", iInfoObject.TechName)


        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
        iInfoObject.ReadMode = lPrevReadMode

        ' selectiontype shortText | MediumText | Longtext
        If iInfoObject.TextType = SELTTextType.ShortText Then
            param.Add("TextType", "S")
        ElseIf iInfoObject.TextType = SELTTextType.MediumText Then
            param.Add("TextType", "M")
        ElseIf iInfoObject.TextType = SELTTextType.LongText Then
            param.Add("TextType", "L")
        End If


        param.Add("HANDLE", iInfoObject.SessionHandle)
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_CHILD_NODES")

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "LoadChildNodes")

        Me.FillChildNodeData(lReturnMessage, cParentNode)


    End Sub

    Public ReadOnly Property SupportsValidations() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsValidations
        Get
            Return SELTSupport.Yes
        End Get
    End Property


    ''' <summary>
    ''' Sends each selected value with subscripts from 1, then lets FillValidatedHierNodeValues
    ''' replace the contents of the same collection with the validated values. Some fields are added
    ''' only when a flag allows it: FILTER_NODE_IOBJNM when HighFlag is InfoObject (using
    ''' ValueHighExt), and per-value hierarchy name, version and date when their flags are Value.
    ''' </summary>
    Public Sub ValidateHierSelections(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy, ByRef cSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues) Implements com.sap.bi.et.selector.api.ISelGetMetaData.ValidateHierSelections
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim valueSubscript As Integer = 0
        Dim lPrevReadMode As SELTReadMode

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "VALIDATE_HIER_NODES")

        param.Add("IOBJNM", iInfoObject.TechName)
        If iInfoObject.UserEntryInInternalFormat Then
            param.Add("VAL_FORMAT", "I")
        Else
            param.Add("VAL_FORMAT", "E")
        End If

        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
        iInfoObject.ReadMode = lPrevReadMode
        param.Add("HANDLE", iInfoObject.SessionHandle)

        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

        ' Request-level hierarchy fields are sent only for a hierarchy with a non-empty name.
        ' Per-value hierarchy fields in the loop are sent independently of this.
        If Not iHierarchy Is Nothing AndAlso iHierarchy.TechName <> "" Then
            param.Add("HIENM", iHierarchy.TechName)
            param.Add("HIER_VERSION", iHierarchy.Version)
            param.Add("HIER_SID", iHierarchy.HierSID)
            param.Add("HIER_ID", iHierarchy.HierId)
            param.Add("HIER_SVER", iHierarchy.HierSVER)
        End If

        Dim lValue As ISelFullSelectedValue
        For Each lValue In cSelValues
            param.Add("FILTER_VALUE_LOW_EXT", valueSubscript + 1, lValue.ValueLowExt)
            param.Add("FILTER_VALUE_LOW_EXT_NC", valueSubscript + 1, lValue.ValueLowExtNC)
            param.Add("FILTER_VALUE_LOW_INT", valueSubscript + 1, lValue.ValueLowInt)
            param.Add("FILTER_VALUE_LOW_INT_NC", valueSubscript + 1, lValue.ValueLowIntNC)

            param.Add("FILTER_OPTION", valueSubscript + 1, lValue.ValueOperator)
            param.Add("FILTER_SIGN", valueSubscript + 1, lValue.ValueSign)
            param.Add("PERS_LOW_FLAG", valueSubscript + 1, SELConvert.ToAbap(lValue.LowFlag))
            param.Add("PERS_HIGH_FLAG", valueSubscript + 1, SELConvert.ToAbap(lValue.HighFlag))

            param.Add("FILTER_VALUE_HIGH_EXT", valueSubscript + 1, lValue.ValueHighExt)

            param.Add("FILTER_VALUE_HIGH_INT", valueSubscript + 1, lValue.ValueHighInt)

            If lValue.HighFlag = SELTLowHighFlag.InfoObject Then
                param.Add("FILTER_NODE_IOBJNM", valueSubscript + 1, lValue.ValueHighExt)
            End If
            If lValue.HierNameFlag = SELTLowHighFlag.Value Then
                param.Add("HIENM", valueSubscript + 1, lValue.HierName)
            End If
            If lValue.HierVersionFlag = SELTLowHighFlag.Value Then
                param.Add("HIER_VERSION", valueSubscript + 1, lValue.HierVersion)
            End If
            If lValue.HierDateToFlag = SELTLowHighFlag.Value Then
                param.Add("HIERARCHY_DATE", valueSubscript + 1, lValue.HierDateTo)
            End If
            valueSubscript = valueSubscript + 1
        Next

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "ValidateHierSelections")

        Me.FillValidatedHierNodeValues(lReturnMessage, iInfoObject, iHierarchy, cSelValues)
    End Sub

    ''' <summary>
    ''' Flat counterpart of ValidateHierSelections: only low values, operator, sign and flags are
    ''' sent. ValueLowExt and ValueLowInt go out under the _NC field names. The reply is parsed by
    ''' FillValidatedHierNodeValues with no hierarchy, and the call tag reads
    ''' ValidateHierSelections.
    ''' </summary>
    Public Sub ValidateSelections(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByRef cSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues)
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim valueSubscript As Integer = 0
        Dim lPrevReadMode As SELTReadMode

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "VALIDATE_FLAT_VALUES")

        param.Add("IOBJNM", iInfoObject.TechName)

        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
        iInfoObject.ReadMode = lPrevReadMode
        param.Add("HANDLE", iInfoObject.SessionHandle)

        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

        Dim lValue As ISelFullSelectedValue
        For Each lValue In cSelValues
            param.Add("FILTER_VALUE_LOW_EXT_NC", valueSubscript + 1, lValue.ValueLowExt)
            param.Add("FILTER_VALUE_LOW_INT_NC", valueSubscript + 1, lValue.ValueLowInt)

            param.Add("FILTER_OPTION", valueSubscript + 1, lValue.ValueOperator)
            param.Add("FILTER_SIGN", valueSubscript + 1, lValue.ValueSign)
            param.Add("PERS_LOW_FLAG", valueSubscript + 1, SELConvert.ToAbap(lValue.LowFlag))
            param.Add("PERS_HIGH_FLAG", valueSubscript + 1, SELConvert.ToAbap(lValue.HighFlag))

            valueSubscript = valueSubscript + 1
        Next

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "ValidateHierSelections")
        Me.FillValidatedHierNodeValues(lReturnMessage, iInfoObject, Nothing, cSelValues)
    End Sub

    ''' <summary>
    ''' Sends the raw typed string as VALUE_STRING for the backend to parse, and splits the reply
    ''' into eSelValues and eErrorValues through FillValidatedValues.
    ''' </summary>
    Public Sub ValidateInputString(ByVal iStringValue As String, ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iHierarchy As com.sap.bi.et.selector.api.ISelHierarchy, ByRef eSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues, ByRef eErrorValues As com.sap.bi.et.selector.api.ISelFullSelectedValues, ByRef eErrorString As String) Implements com.sap.bi.et.selector.api.ISelGetMetaData.ValidateInputString
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim lPrevReadMode As SELTReadMode

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "VALIDATE_VALUE_STRING")

        param.Add("IOBJNM", iInfoObject.TechName)

        lPrevReadMode = iInfoObject.ReadMode
        SELConvert.SetReadMode(iInfoObject, lPrevReadMode)
        param.Add("F4MODE", SELConvert.ToAbap(SELConvert.ToCorrectReadMode(iInfoObject.ReadMode, iInfoObject.UserSetReadMode)))
        iInfoObject.ReadMode = lPrevReadMode
        param.Add("HANDLE", iInfoObject.SessionHandle)

        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

        param.Add("VALUE_STRING", iStringValue)

        ' A slash in the input forces CONCATENATED_VALUE X even when UseConcatenatedValue is off,
        ' so A/100 is sent as concatenated. Otherwise the flag follows UseConcatenatedValue. When
        ' UseConcatenatedValue is False, a Nothing string throws at Contains.
        If Not iInfoObject.UseConcatenatedValue AndAlso iStringValue.Contains("/") Then
            param.Add("CONCATENATED_VALUE", "X")
        Else
            param.Add("CONCATENATED_VALUE", SELConvert.ToAbap(iInfoObject.UseConcatenatedValue))
        End If

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "ValidateInputString")
        Me.FillValidatedValues(lReturnMessage, iInfoObject, iHierarchy, eSelValues, eErrorValues)
    End Sub

    ''' <summary>
    ''' Validating variables is done by resolving their values through GetValuesForVariables.
    ''' </summary>
    Public Sub ValidateVariableValues(ByVal iVariables As com.sap.bi.et.selector.api.ISelVariables, ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByRef eSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues) Implements com.sap.bi.et.selector.api.ISelGetMetaData.ValidateVariableValues
        Me.GetValuesForVariables(iInfoObject, iVariables, eSelValues)
    End Sub


    Public ReadOnly Property SupportsContextFreeVariableConversion() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsContextFreeVariableConversion
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    ''' <summary>
    ''' Sends one VARNM per variable, numbered from 1, and fills eSelValues from the reply. With no
    ''' variables it returns at once and leaves eSelValues untouched.
    ''' </summary>
    Public Sub GetValuesForVariables(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iVariables As com.sap.bi.et.selector.api.ISelVariables, ByRef eSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues) Implements com.sap.bi.et.selector.api.ISelGetMetaData.GetValuesForVariables
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()
        Dim valueSubscript As Integer = 0
        Dim lVariable As ISelVariable
        If (iVariables Is Nothing) = True OrElse iVariables.Count < 1 Then
            Exit Sub
        End If
        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_VALUE_FOR_VARIABLES")

        param.Add("IOBJNM", iInfoObject.TechName)

        param.Add("HANDLE", iInfoObject.SessionHandle)

        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

        For valueSubscript = 0 To iVariables.Count - 1
            lVariable = iVariables(valueSubscript)
            param.Add("VARNM", valueSubscript + 1, lVariable.TechName)
        Next

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "ValidateInputString")
        Me.FillValidatedValues(lReturnMessage, iInfoObject, eSelValues)
    End Sub

    '*--------------------------------------------------------------------
    '// LoadValuesForTempHierarchy
    '*--------------------------------------------------------------------
    Friend Sub LoadValuesForTempHierarchy(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByRef eSelValues As SelHierValues)
        ' Asks GET_VALUES_FOR_TEMP_HIER for the object's values and fills eSelValues with their
        ' LOW_INT_NC keys through FillTempHierValues. The call tag reads ValidateInputString.
        Dim param As New SelParameter
        Dim lReturnMessage As String
        Dim lReturnData As Byte()

        param.Add("APPLICATION", "SELECTOR")
        param.Add("CMD", "GET_VALUES_FOR_TEMP_HIER")

        param.Add("IOBJNM", iInfoObject.TechName)

        param.Add("HANDLE", iInfoObject.SessionHandle)

        If iInfoObject.InfoProviderName Is Nothing OrElse Trim(iInfoObject.InfoProviderName).Length = 0 Then iInfoObject.InfoProviderName = ""
        param.Add("INFO_PROVIDER", iInfoObject.InfoProviderName)

        pSelRFCInterface.SAPNetInterfaceGet(param.ToString, lReturnMessage, lReturnData, iInfoObject.TechName, "ValidateInputString")

        Me.FillTempHierValues(lReturnMessage, iInfoObject, eSelValues)
    End Sub

    ''' <summary>
    ''' Lock object for LoadValues and LoadVariables. While connected it is the shared SAPConnection
    ''' object, so these methods also serialize with any other code that locks that connection. When
    ''' not connected, one Static ArrayList shared by all instances is used. Which object is
    ''' returned depends on the connection state at the moment of the call.
    ''' </summary>
    Public Shared ReadOnly Property ConnectionSync() As Object
        Get
            Dim lSyncObject As Object
            Static lSyncList As New ArrayList
            If CommunicationFactory.Connected Then
                lSyncObject = CommunicationFactory.SAPConnection
            Else
                lSyncObject = lSyncList
            End If
            Return lSyncObject
        End Get
    End Property
End Class
