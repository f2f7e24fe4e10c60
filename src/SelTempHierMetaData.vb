#Region "Delegates"
#End Region


#Region "SelCoreError"


#End Region

#Region "class SelGetMetaData"

''' <summary>
''' Provides simplified read access to Selector meta data.
''' </summary>
Public Class SelTempHierMetaData

    Implements com.sap.bi.et.selector.api.ISelGetMetaData

#Region "Members"
    ''' <summary>
    ''' Stays Nothing until LoadValues runs, so Values and BindValues depend on LoadValues having
    ''' been called first.
    ''' </summary>
    Private pValues As ISelSelectionValues

    ''' <summary>
    ''' Each instance creates its own SelGetMetaData over a new SelRfcInterface.
    ''' </summary>
    Dim pHierSource As SelGetMetaData
    ''' <summary>
    ''' Only the delegate source is set up here; this class loads no values until LoadValues is
    ''' called, and every load afterwards goes through this one pHierSource.
    ''' </summary>
    Public Sub New()
        pHierSource = New SelGetMetaData(New SelRfcInterface())
    End Sub
#End Region


#Region "Methods"

#Region "supported methods"

    Public ReadOnly Property SupportsAttributes() As SELTSupport Implements ISelGetMetaData.SupportsAttributes
        Get
            ' Reported as No; LoadValues also ignores iSelectedAttributes, so passing attributes
            ' has no effect.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsFavourites() As SELTSupport Implements ISelGetMetaData.SupportsFavourites
        Get
            ' Reported as No; LoadFavourites, SaveFavourites, SaveUserFavourites and
            ' DeleteFavourites have empty bodies, and Favourites and LoadFavouriteChildren return
            ' Nothing.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHierNodes() As SELTSupport Implements ISelGetMetaData.SupportsHierNodes
        Get
            ' Reported as No; LoadHierNodes and LoadChildNodes do nothing, and HierNodeValues
            ' returns Nothing because its getter is empty.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHierSearch() As SELTSupport Implements ISelGetMetaData.SupportsHierSearch
        Get
            ' Reported as No; LoadHierSearchResults does nothing and HierSearchResults explicitly
            ' returns Nothing.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHistory() As SELTSupport Implements ISelGetMetaData.SupportsHistory
        Get
            ' Reported as No; LoadHistory and SaveHistory do nothing, and History's empty getter
            ' returns Nothing by Visual Basic's default return value.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsSearch() As SELTSupport Implements ISelGetMetaData.SupportsSearch
        Get
            ' Reported as No; LoadSearchResults does nothing, and SearchResults returns Nothing
            ' from an empty getter.
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsSettings() As SELTSupport Implements ISelGetMetaData.SupportsSettings
        Get
            ' Reported as No; LoadSettings and SaveSettings have empty bodies.
            Return SELTSupport.No
        End Get
    End Property

    ''' <summary>
    ''' Threading is reported as not supported.
    ''' </summary>
    Public ReadOnly Property SupportsThreading() As Boolean Implements ISelGetMetaData.SupportsThreading
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsValidations() As SELTSupport Implements ISelGetMetaData.SupportsValidations
        Get
            ' Reported as No; ValidateHierSelections, ValidateInputString and
            ' ValidateVariableValues leave their ByRef arguments exactly as the caller passed
            ' them.
            Return SELTSupport.No
        End Get
    End Property

    ''' <summary>
    ''' Values is the only capability reported as Yes.
    ''' </summary>
    Public ReadOnly Property SupportsValues() As SELTSupport Implements ISelGetMetaData.SupportsValues
        Get
            Return SELTSupport.Yes
        End Get
    End Property

    Public ReadOnly Property SupportsVariables() As SELTSupport Implements ISelGetMetaData.SupportsVariables
        Get
            ' Reported as No; Variables and CreateNewVariable both return Nothing.
            Return SELTSupport.No
        End Get
    End Property

#End Region

#Region "not supported functions"

    ''' <summary>
    ''' Returns Abort and leaves cInfoObject unfilled.
    ''' </summary>
    Public Function LoadInfoObject(ByVal iInfoObjectName As String, ByVal cInfoObject As ISelInfoObject) As SELTProcessResult Implements ISelGetMetaData.LoadInfoObject
        ' iInfoObjectName is not read, so the result is Abort for any name, including Nothing or
        ' an empty string.
        Return SELTProcessResult.Abort
    End Function

    ''' <summary>
    ''' Each call replaces pValues with a new collection and discards the previous values. Only
    ''' iInfoObject is passed on; the selection conditions and the attributes are not used.
    ''' </summary>
    Public Sub LoadValues(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False) Implements ISelGetMetaData.LoadValues
        ' pValues is replaced before the source is called, so if LoadValuesForTempHierarchy
        ' throws, Values and BindValues see the new collection rather than the one from the
        ' previous load.
        pValues = New SelHierValues("dummy")
        ' The cast is needed because pValues is typed as ISelSelectionValues; it cannot fail here
        ' because the object was created as SelHierValues on the line above. All filling of the
        ' collection is done by pHierSource.
        pHierSource.LoadValuesForTempHierarchy(iInfoObject, CType(pValues, SelHierValues))
    End Sub

#Region "Set data binding"

    ''' <summary>
    ''' Binds the grid to the values from the last LoadValues call. The table style's MappingName
    ''' has to match the list name the grid uses for pValues, otherwise the default columns appear
    ''' instead.
    ''' </summary>
    Public Sub BindValues(ByVal cDataGrid As Windows.Forms.DataGrid, ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.BindValues
        ' The empty data member binds the grid to pValues itself; before any LoadValues call this
        ' binds Nothing. iInfoObject is not used by this method.
        cDataGrid.SetDataBinding(pValues, "")
        Dim cTextColumn1 As New System.Windows.Forms.DataGridTextBoxColumn()
        Dim cTextColumn2 As New System.Windows.Forms.DataGridTextBoxColumn()
        Dim cTextColumn3 As New System.Windows.Forms.DataGridTextBoxColumn()
        ' Holds the number of visible columns, two, for the division below, which then overwrites
        ' it with the width for each column.
        Dim iColumns As Integer = 2
        Dim cTableStyle As New System.Windows.Forms.DataGridTableStyle
        cTableStyle.MappingName = "SelHierValues"

        cTextColumn1.HeaderText = SELTexts.Key
        ' Column mapping names have to match the property names of the bound items.
        cTextColumn1.MappingName = "InternalValue"

        ' The column headed Value shows the TechName property, while the key header sits over the
        ' hidden InternalValue column.
        cTextColumn2.HeaderText = SELTexts.Value
        cTextColumn2.MappingName = "TechName"

        cTextColumn3.HeaderText = SELTexts.DisplayText
        cTextColumn3.MappingName = "DisplayText"

        Dim iCellWidth As Integer
        ' The "/" operator yields a Double, and CInt rounds half to even. For example, a grid 400
        ' wide with the table style's default RowHeaderWidth of 35 gives (400 - 35 - 10) / 2 =
        ' 177.5, which becomes 178. A grid narrower than RowHeaderWidth + 10 gives a negative
        ' result.
        iColumns = CInt((cDataGrid.Width - cTableStyle.RowHeaderWidth - 10) / iColumns)
        ' A width of 0 hides the key column while keeping its mapping in the style.
        cTextColumn1.Width = 0
        ' Both visible columns get the same width, so together they share the space left after the
        ' row header and the 10-pixel margin.
        cTextColumn2.Width = iColumns
        cTextColumn3.Width = iColumns
        ' Both style collections are cleared first, so repeated binds do not collide over the same
        ' MappingName.
        cTableStyle.GridColumnStyles.Clear()
        ' The order of the Add calls sets the display order: the hidden key first, then the value,
        ' then the display text.
        cTableStyle.GridColumnStyles.Add(cTextColumn1)
        cTableStyle.GridColumnStyles.Add(cTextColumn2)
        cTableStyle.GridColumnStyles.Add(cTextColumn3)
        cDataGrid.TableStyles.Clear()
        ' The columns take effect only once the style is in the grid's TableStyles, and only if
        ' its MappingName matches the bound list.
        cDataGrid.TableStyles.Add(cTableStyle)
    End Sub

#End Region

    ''' <summary>
    ''' Nothing before the first LoadValues call.
    ''' </summary>
    Public ReadOnly Property Values() As ISelSelectionValues Implements ISelGetMetaData.Values
        Get
            ' The property returns the current reference, so a caller that keeps it keeps the old
            ' collection after a later LoadValues call swaps in a new one.
            Return pValues
        End Get
    End Property

    ''' <summary>
    ''' Empty body; the defaults of the optional parameters are never read.
    ''' </summary>
    Public Sub DeleteFavourites(ByVal iInfoObject As ISelInfoObject, ByVal iDeleteValues As ISelPersonalValues, Optional ByVal iValueSetType As String = "F", Optional ByVal iValueSetId As String = Nothing) Implements ISelGetMetaData.DeleteFavourites

    End Sub

    Public ReadOnly Property Favourites() As ISelPersonalValues Implements ISelGetMetaData.Favourites
        Get

        End Get
    End Property

    ''' <summary>
    ''' The empty function body returns False, Visual Basic's default for Boolean, whatever the
    ''' name.
    ''' </summary>
    Public Function FetchValues(ByVal iInfoObjectName As String) As Boolean Implements ISelGetMetaData.FetchValues

    End Function

    Public ReadOnly Property HierNodeValues() As ISelHierNodeValues Implements ISelGetMetaData.HierNodeValues
        Get

        End Get
    End Property

    Public ReadOnly Property HierSearchResults() As ISelSelectionValues Implements ISelGetMetaData.HierSearchResults
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property History() As ISelPersonalValues Implements ISelGetMetaData.History
        Get
        End Get
    End Property

    ''' <summary>
    ''' No return statement runs, so the result is the zero value of SELTProcessResult, not the
    ''' explicit Abort that LoadInfoObject returns; cHierarchies is left untouched.
    ''' </summary>
    Public Function LoadHierarchies(ByVal iInfoObjectName As String, ByVal cHierarchies As ISelHierarchies) As SELTProcessResult Implements ISelGetMetaData.LoadHierarchies

    End Function

    Public Sub LoadSettings(ByVal cInfoObject As ISelInfoObject) Implements ISelGetMetaData.LoadSettings
    End Sub

    ''' <summary>
    ''' Returns False, the Boolean default, because the body is empty.
    ''' </summary>
    Public Function MergeValues() As Boolean Implements ISelGetMetaData.MergeValues

    End Function

    Public Sub SaveFavourites(ByVal iInfoObject As ISelInfoObject, Optional ByVal iValueSetType As String = "F") Implements ISelGetMetaData.SaveFavourites
    End Sub

    Public Sub SaveUserFavourites(ByVal iInfoObject As ISelInfoObject, ByVal iPersonalValues As ISelPersonalValues, ByVal iValueSetId As String, ByVal iValueSetText As String) Implements ISelGetMetaData.SaveUserFavourites
    End Sub

    Public Sub SaveHistory(ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.SaveHistory
    End Sub

    Public Sub SaveSettings(ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.SaveSettings
    End Sub

    Public ReadOnly Property SearchResults() As ISelSelectionValues Implements ISelGetMetaData.SearchResults
        Get

        End Get
    End Property

    ''' <summary>
    ''' iSelValues is passed ByRef, but the caller gets back the same reference it passed in.
    ''' </summary>
    Public Sub ValidateHierSelections(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef iSelValues As ISelFullSelectedValues) Implements ISelGetMetaData.ValidateHierSelections
    End Sub

    Public Sub LoadChildNodes(ByVal iInfoObject As ISelInfoObject, ByVal cParentNode As ISelHierNodeValue, ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iHierarchy As ISelHierarchy = Nothing) Implements ISelGetMetaData.LoadChildNodes
    End Sub

#Region "Load search results"

    Public Sub LoadHierSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelHierSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, ByVal iHierarchy As ISelHierarchy) Implements ISelGetMetaData.LoadHierSearchResults
    End Sub

    Public Sub LoadSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False) Implements ISelGetMetaData.LoadSearchResults
    End Sub

#End Region

    Public Sub LoadVariables(ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.LoadVariables
    End Sub

#Region "Laod Favourites and History"

    Public Sub LoadFavourites(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions() As SelPersFilterCondition, Optional ByVal iValueSetType As String = "F") Implements ISelGetMetaData.LoadFavourites
    End Sub

    Public Sub LoadHistory(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions() As SelPersFilterCondition, Optional ByVal bFlagAllowContainsPattern As Boolean = False) Implements ISelGetMetaData.LoadHistory
    End Sub

    ''' <summary>
    ''' Returns Nothing from the empty body, so callers must handle a Nothing result.
    ''' </summary>
    Public Function LoadFavouriteChildren(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions() As SelPersFilterCondition, ByVal iValueSetId As String) As ISelPersonalValues Implements ISelGetMetaData.LoadFavouriteChildren
    End Function

#End Region

#Region "Load Hier Nodes"

    Public Sub LoadHierNodes(ByVal iInfoObject As ISelInfoObject, ByVal iHierachy As ISelHierarchy, ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iReturnValues As Boolean = False, Optional ByVal iWithRestNodes As Boolean = False) Implements ISelGetMetaData.LoadHierNodes
    End Sub

#End Region

#Region "SelVariables"

    Public ReadOnly Property Variables() As ISelVariables Implements ISelGetMetaData.Variables
        Get
            ' Explicit Nothing, matching SupportsVariables reporting No.
            Return Nothing
        End Get
    End Property

    Public Function CreateNewVariable() As ISelVariable Implements ISelGetMetaData.CreateNewVariable
        ' Returns Nothing, so no variable object is ever created through this class.
        Return Nothing
    End Function

#End Region


#Region "Hier History"

    Public ReadOnly Property HierHistory() As ISelPersonalValues Implements ISelGetMetaData.HierHistory
        Get

        End Get
    End Property


    Public Sub LoadHierHistory(ByVal cInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByVal iSelConditions() As SelPersFilterCondition) Implements ISelGetMetaData.LoadHierHistory
    End Sub
    Public Sub SaveHierHistory(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy) Implements ISelGetMetaData.SaveHierHistory
    End Sub

    ''' <summary>
    ''' The getter assigns nothing, so the property returns SELTSupport's zero value rather than the
    ''' explicit No used by the other Supports properties.
    ''' </summary>
    Public ReadOnly Property SupportsHierHistory() As SELTSupport Implements ISelGetMetaData.SupportsHierHistory
        Get

        End Get
    End Property

#End Region

#Region "Validate input string (PlugIn)"

    ''' <summary>
    ''' None of the ByRef outputs is assigned, so eSelValues, eErrorValues and eErrorString come
    ''' back exactly as the caller passed them.
    ''' </summary>
    Public Sub ValidateInputString(ByVal iStringValue As String, ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef eSelValues As ISelFullSelectedValues, ByRef eErrorValues As ISelFullSelectedValues, ByRef eErrorString As String) Implements ISelGetMetaData.ValidateInputString
    End Sub

#End Region


#Region "Methods for variable validation"

    Public Sub ValidateVariableValues(ByVal iVariables As ISelVariables, ByVal iInfoObject As ISelInfoObject, ByRef eSelValues As ISelFullSelectedValues) Implements ISelGetMetaData.ValidateVariableValues
    End Sub

    Public Sub GetValuesForVariables(ByVal iInfoObject As ISelInfoObject, ByVal iVariables As ISelVariables, ByRef eSelValues As ISelFullSelectedValues) Implements ISelGetMetaData.GetValuesForVariables
    End Sub

    ''' <summary>
    ''' Reported as No; ValidateVariableValues and GetValuesForVariables leave eSelValues unchanged.
    ''' </summary>
    Public ReadOnly Property SupportsContextFreeVariableConversion() As SELTSupport Implements ISelGetMetaData.SupportsContextFreeVariableConversion
        Get
            Return SELTSupport.No
        End Get
    End Property

#End Region

#End Region

#End Region

End Class

#End Region
