' Supplies a selector with one kind of data: the hierarchies that exist for an info object, shown
' as selectable values in a WinForms DataGrid. LoadValues asks a SelGetMetaData built over a
' SelRfcInterface for the hierarchies. It copies each one's technical name and display text into a
' fresh SelHierValues collection kept in pValues, skipping repeats by technical name. BindValues
' binds that collection to a grid and lays out its columns, and Values hands the same collection
' out, so LoadValues has to run before either gives a filled result. Most remaining interface
' members return No, False, Nothing or ProcessDefault, or have empty bodies.
#Region "Imports"

Option Strict On
Option Explicit On

Imports System.Windows.Forms

#End Region

Public Class SelHierMetaData
    Implements ISelGetMetaData

    ''' <summary>
    ''' Values from the most recent LoadValues call. It is Nothing until LoadValues has run once,
    ''' and each later call replaces it rather than appending to it.
    ''' </summary>
    Private pValues As ISelSelectionValues
    ''' <summary>
    ''' Source the hierarchy list is read from; created once per instance in the constructor and
    ''' reused by every LoadValues call.
    ''' </summary>
    Private pHierSource As SelGetMetaData

#Region "Constructor"

    ''' <summary>
    ''' Builds the hierarchy source eagerly, so each instance owns its own SelGetMetaData and
    ''' SelRfcInterface pair.
    ''' </summary>
    Public Sub New()
        pHierSource = New SelGetMetaData(New SelRfcInterface())
    End Sub

#End Region

#Region "Interface Methods"

#Region "Properties"

    ''' <summary>
    ''' SupportsValues returns Yes, while the other flags in this block return No and
    ''' SupportsThreading returns False. This matches the members below that return Nothing or do
    ''' nothing.
    ''' </summary>
    Public ReadOnly Property SupportsAttributes() As SELTSupport Implements ISelGetMetaData.SupportsAttributes
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsFavourites() As SELTSupport Implements ISelGetMetaData.SupportsFavourites
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHierNodes() As SELTSupport Implements ISelGetMetaData.SupportsHierNodes
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHierSearch() As SELTSupport Implements ISelGetMetaData.SupportsHierSearch
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsHistory() As SELTSupport Implements ISelGetMetaData.SupportsHistory
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsSearch() As SELTSupport Implements ISelGetMetaData.SupportsSearch
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsSettings() As SELTSupport Implements ISelGetMetaData.SupportsSettings
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsThreading() As Boolean Implements ISelGetMetaData.SupportsThreading
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SupportsValidations() As com.sap.bi.et.selector.api.SELTSupport Implements com.sap.bi.et.selector.api.ISelGetMetaData.SupportsValidations
        Get
            Return SELTSupport.No
        End Get
    End Property

    Public ReadOnly Property SupportsValues() As SELTSupport Implements ISelGetMetaData.SupportsValues
        Get
            ' Yes here corresponds to LoadValues, BindValues and Values, the members of this class
            ' with working bodies.
            Return SELTSupport.Yes
        End Get
    End Property

    Public ReadOnly Property SupportsVariables() As SELTSupport Implements ISelGetMetaData.SupportsVariables
        Get
            Return SELTSupport.No
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Reports ProcessDefault without reading or changing cInfoObject.
    ''' </summary>
    Public Function LoadInfoObject(ByVal iInfoObjectName As String, ByVal cInfoObject As ISelInfoObject) As SELTProcessResult Implements ISelGetMetaData.LoadInfoObject
        Return SELTProcessResult.ProcessDefault
    End Function

    ''' <summary>
    ''' Rebuilds the value list on every call. Only iInfoObject is used; the selection conditions,
    ''' selected attributes and iReturnValues are ignored, so the result is the whole hierarchy list
    ''' for the object's technical name.
    ''' </summary>
    Public Sub LoadValues(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False) Implements ISelGetMetaData.LoadValues
        ' A fresh, empty list on each call, so hierarchies from an earlier call never carry over
        ' into this one.
        Dim lHierarchies As ISelHierarchies = New SelHierarchies()
        Dim lHierValue As SelHierValue

        pValues = New SelHierValues()

        ' Runs before LoadHierarchies on the same pHierSource. Both calls use the same info
        ' object, the second through its TechName, and only the second fills lHierarchies.
        pHierSource.LoadHierarchiesByVarId(iInfoObject)
        pHierSource.LoadHierarchies(iInfoObject.TechName, lHierarchies)

        For Each lHier As ISelHierarchy In lHierarchies
            lHierValue = New SelHierValue()
            lHierValue.TechName = lHier.TechName
            lHierValue.Text = lHier.DisplayText

            ' Deduplicates by technical name. For example, hierarchies A, B, A yield two entries:
            ' A with the first A's text, then B.
            If Not pValues.Contains(lHierValue.TechName) Then
                pValues.Add(lHierValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows pValues in the grid with a hidden key column and two equal-width visible columns for
    ''' technical name and display text. iInfoObject is not used. LoadValues must have run first,
    ''' since pValues is Nothing before that.
    ''' </summary>
    Public Sub BindValues(ByVal cDataGrid As DataGrid, ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.BindValues
        Dim lDataGridTableStyle As DataGridTableStyle
        ' Define the DataGridTableStyle.
        Dim textColKey As New DataGridTextBoxColumn()
        textColKey.HeaderText = SelTexts.Key
        ' MappingName ties each column to a property of the bound items. The key column maps to
        ' InternalValue and is later given zero width, so it is part of the style but not visible.
        textColKey.MappingName = "InternalValue"

        Dim textColValue As New DataGridTextBoxColumn()
        textColValue.HeaderText = SelTexts.Value
        textColValue.MappingName = "TechName"

        Dim textColText As New DataGridTextBoxColumn()
        textColText.HeaderText = SelTexts.DisplayText
        textColText.MappingName = "DisplayText"

        ' Number of visible columns that share the width; the key column is left out because its
        ' width is set to 0.
        Dim liRows As Integer = 2

        lDataGridTableStyle = New DataGridTableStyle()

        ' For a bound collection, the DataGrid picks a table style whose MappingName matches the
        ' collection's type name, so this string has to stay in step with the SelHierValues type.
        lDataGridTableStyle.MappingName = "SelHierValues"
        ' An empty data member makes the grid show pValues itself rather than a child list of it.
        cDataGrid.SetDataBinding(pValues, "")

        'Set proper width of columns 
        Dim liWidth As Integer = CInt((cDataGrid.Width - lDataGridTableStyle.RowHeaderWidth - 10) / (liRows))
        textColKey.Width = 0
        textColValue.Width = liWidth
        textColText.Width = liWidth
        ' Add the columns to the GridColumnStyles.
        lDataGridTableStyle.GridColumnStyles.Clear()
        ' The style's column list was just cleared, so these three are its only columns, in key,
        ' value, text order.
        lDataGridTableStyle.GridColumnStyles.Add(textColKey)
        lDataGridTableStyle.GridColumnStyles.Add(textColValue)
        lDataGridTableStyle.GridColumnStyles.Add(textColText)
        ' Replaces any style left from an earlier BindValues call, so repeated calls don't stack
        ' styles on the grid.
        cDataGrid.TableStyles.Clear()
        cDataGrid.TableStyles.Add(lDataGridTableStyle)

    End Sub

    ''' <summary>
    ''' The list built by the last LoadValues call, the same instance BindValues bound, or Nothing
    ''' before the first LoadValues.
    ''' </summary>
    Public ReadOnly Property Values() As ISelSelectionValues Implements ISelGetMetaData.Values
        Get
            Return pValues
        End Get
    End Property

    ''' <summary>
    ''' Empty body; with SupportsFavourites returning No, favourites are neither stored nor deleted
    ''' by this class.
    ''' </summary>
    Public Sub DeleteFavourites(ByVal iInfoObject As ISelInfoObject, ByVal iDeleteValues As ISelPersonalValues, Optional ByVal iValueSetType As String = "F", Optional ByVal iValueSetId As String = Nothing) Implements ISelGetMetaData.DeleteFavourites

    End Sub

    ''' <summary>
    ''' Nothing, in line with favourites, history, hierarchy nodes and searches all being flagged No
    ''' above.
    ''' </summary>
    Public ReadOnly Property Favourites() As ISelPersonalValues Implements ISelGetMetaData.Favourites
        Get
            Return Nothing
        End Get
    End Property

    Public Function FetchValues(ByVal iInfoObjectName As String) As Boolean Implements ISelGetMetaData.FetchValues
        ' This always reports failure.
        Return False
    End Function

    Public ReadOnly Property HierNodeValues() As ISelHierNodeValues Implements ISelGetMetaData.HierNodeValues
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property HierSearchResults() As ISelSelectionValues Implements ISelGetMetaData.HierSearchResults
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property History() As ISelPersonalValues Implements ISelGetMetaData.History
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Nothing converts to the default value of SELTProcessResult, and cHierarchies is left
    ''' untouched. LoadValues reads hierarchies through pHierSource, not through this method.
    ''' </summary>
    Public Function LoadHierarchies(ByVal iInfoObjectName As String, ByVal cHierarchies As ISelHierarchies) As SELTProcessResult Implements ISelGetMetaData.LoadHierarchies
        Return Nothing
    End Function

    Public Sub LoadSettings(ByVal cInfoObject As ISelInfoObject) Implements ISelGetMetaData.LoadSettings

    End Sub

    ''' <summary>
    ''' Returns False and touches no state, so pValues is never merged with another list.
    ''' </summary>
    Public Function MergeValues() As Boolean Implements ISelGetMetaData.MergeValues
        Return False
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
            Return Nothing
        End Get
    End Property
    
    ''' <summary>
    ''' Leaves iSelValues as it was passed, in line with SupportsValidations returning No.
    ''' </summary>
    Public Sub ValidateHierSelections(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef iSelValues As ISelFullSelectedValues) Implements ISelGetMetaData.ValidateHierSelections

    End Sub
    
    ''' <summary>
    ''' Node, search, variable, favourite and history loading all have empty bodies here, matching
    ''' their No flags.
    ''' </summary>
    Public Sub LoadChildNodes(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal cParentNode As com.sap.bi.et.selector.api.ISelHierNodeValue ,ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iHierarchy As ISelHierarchy = Nothing ) Implements ISelGetMetaData.LoadChildNodes
        'nop
    End Sub
    
    Public Sub LoadHierSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelHierSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, ByVal iHierarchy as ISelHierarchy) Implements ISelGetMetaData.LoadHierSearchResults
        'nop
    End Sub
    
    Public Sub LoadSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False) Implements ISelGetMetaData.LoadSearchResults
        'nop
    End Sub
    
    Public Sub LoadVariables(ByVal iInfoObject As ISelInfoObject) Implements ISelGetMetaData.LoadVariables
        'nop
    End Sub
    
    Public Sub LoadFavourites(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions() As SelPersFilterCondition, Optional ByVal iValueSetType As String = "F") Implements ISelGetMetaData.LoadFavourites
        'nop
    End Sub
    
    Public Sub LoadHistory(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions() As SelPersFilterCondition, Optional ByVal bFlagAllowContainsPattern As Boolean = False) Implements ISelGetMetaData.LoadHistory
        'nop
    End Sub

    Public Function LoadFavouriteChildren(ByVal cInfoObject As ISelInfoObject, ByVal iselConditions() As SelPersFilterCondition, ByVal iValueSetId As String) As ISelPersonalValues Implements ISelGetMetaData.LoadFavouriteChildren
        Return Nothing
    End Function

    Public Sub LoadHierNodes(ByVal iInfoObject As ISelInfoObject, ByVal iHierachy As ISelHierarchy , ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iReturnValues As Boolean = False, Optional ByVal iWithRestNodes As Boolean = False ) Implements ISelGetMetaData.LoadHierNodes
    End Sub

    ''' <summary>
    ''' Variables and CreateNewVariable both return Nothing, in line with SupportsVariables
    ''' returning No.
    ''' </summary>
    Public ReadOnly Property Variables() As ISelVariables Implements ISelGetMetaData.Variables
        Get
            Return Nothing
        End Get
    End Property
    
    Public Function CreateNewVariable() As ISelVariable Implements ISelGetMetaData.CreateNewVariable
        Return Nothing
    End Function
    
    Public ReadOnly Property HierHistory() As ISelPersonalValues Implements ISelGetMetaData.HierHistory
        Get
            Return Nothing
        End Get
    End Property

    Public Sub LoadHierHistory(ByVal cInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByVal iSelConditions() As SelPersFilterCondition) Implements ISelGetMetaData.LoadHierHistory
        'nop
    End Sub

    Public Sub SaveHierHistory(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy) Implements ISelGetMetaData.SaveHierHistory
    End Sub

    ''' <summary>
    ''' Nothing converts to the default value of SELTSupport rather than naming a member explicitly.
    ''' </summary>
    Public ReadOnly Property SupportsHierHistory() As SELTSupport Implements ISelGetMetaData.SupportsHierHistory
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Leaves eSelValues, eErrorValues and eErrorString as they were passed, so callers get no
    ''' added values and no error text.
    ''' </summary>
    Public Sub ValidateInputString(ByVal iStringValue As String, ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef eSelValues As ISelFullSelectedValues, ByRef eErrorValues As ISelFullSelectedValues, ByRef eErrorString As String) Implements ISelGetMetaData.ValidateInputString
    End Sub

    Public Sub ValidateVariableValues(ByVal iVariables As ISelVariables, ByVal iInfoObject As ISelInfoObject, ByRef eSelValues As ISelFullSelectedValues) Implements ISelGetMetaData.ValidateVariableValues
    End Sub

Public Sub GetValuesForVariables(ByVal iInfoObject As com.sap.bi.et.selector.api.ISelInfoObject, ByVal iVariables As com.sap.bi.et.selector.api.ISelVariables, ByRef eSelValues As com.sap.bi.et.selector.api.ISelFullSelectedValues) Implements com.sap.bi.et.selector.api.ISelGetMetaData.GetValuesForVariables
    End Sub

    Public ReadOnly Property SupportsContextFreeVariableConversion() As SELTSupport Implements ISelGetMetaData.SupportsContextFreeVariableConversion
        Get
            Return SELTSupport.No
        End Get
    End Property
#End Region
#End Region

End Class
