''' <summary>
''' Backend contract that the selector queries, grouped by capability: values, variables,
''' favourites, history, hierarchy history, search, hierarchy search, settings, hierarchy nodes,
''' validations and context-free variable conversion. Each group has a SELTSupport flag, Load or
''' Save members, and usually a read-only property for its results. Most Load members are Subs, so
''' their results arrive through the matching property or a passed-in object. Validation and
''' conversion return results through ByRef collections. LoadInfoObject and LoadHierarchies fill a
''' passed-in object and report a SELTProcessResult.
''' </summary>
Public Interface ISelGetMetaData
    ReadOnly Property SupportsValues As SELTSupport
    ReadOnly Property SupportsThreading As Boolean
    ReadOnly Property Values As ISelSelectionValues
    Sub LoadValues(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False)
    Sub BindValues(ByVal cDataGrid As System.Windows.Forms.DataGrid, ByVal iInfoObject As ISelInfoObject)
    Function FetchValues(ByVal iInfoObjectName As String) As Boolean
    Function MergeValues() As Boolean

    ReadOnly Property SupportsVariables As SELTSupport
    Sub LoadVariables(ByVal iInfoObject As ISelInfoObject)
    Function CreateNewVariable() As ISelVariable
    ReadOnly Property Variables As ISelVariables

    ReadOnly Property SupportsFavourites As SELTSupport
    Sub LoadFavourites(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions As SelPersFilterCondition(), Optional ByVal iValueSetType As String = "F")
    Function LoadFavouriteChildren(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions As SelPersFilterCondition(), ByVal iValueSetId As String) As ISelPersonalValues
    Sub SaveFavourites(ByVal iInfoObject As ISelInfoObject, Optional ByVal iValueSetType As String = "F")
    Sub SaveUserFavourites(ByVal iInfoObject As ISelInfoObject, ByVal iPersonalValues As ISelPersonalValues, ByVal iValueSetId As String, ByVal iValueSetText As String)
    Sub DeleteFavourites(ByVal iInfoObject As ISelInfoObject, ByVal iDeleteValues As ISelPersonalValues, Optional ByVal iValueSetType As String = "F", Optional ByVal iValueSetId As String = Nothing)
    ReadOnly Property Favourites As ISelPersonalValues

    ReadOnly Property SupportsHistory As SELTSupport
    Sub LoadHistory(ByVal cInfoObject As ISelInfoObject, ByVal iSelConditions As SelPersFilterCondition(), Optional ByVal bFlagAllowContainsPattern As Boolean = False)
    Sub SaveHistory(ByVal iInfoObject As ISelInfoObject)
    ReadOnly Property History As ISelPersonalValues

    ReadOnly Property SupportsHierHistory As SELTSupport
    Sub LoadHierHistory(ByVal cInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByVal iSelConditions As SelPersFilterCondition())
    Sub SaveHierHistory(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy)
    ReadOnly Property HierHistory As ISelPersonalValues

    ReadOnly Property SupportsSearch As SELTSupport
    Sub LoadSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, Optional ByVal iReturnValues As Boolean = False)
    ReadOnly Property SearchResults As ISelSelectionValues

    ReadOnly Property SupportsHierSearch As SELTSupport
    Sub LoadHierSearchResults(ByVal iInfoObject As ISelInfoObject, ByVal iSelectionConditions As ISelHierSelectionConditions, ByVal iSelectedAttributes As ISelAttributes, ByVal iHierarchy As ISelHierarchy)
    ReadOnly Property HierSearchResults As ISelSelectionValues

    ReadOnly Property SupportsSettings As SELTSupport
    ReadOnly Property SupportsAttributes As SELTSupport
    Sub LoadSettings(ByVal cInfoObject As ISelInfoObject)
    Sub SaveSettings(ByVal iInfoObject As ISelInfoObject)
    Function LoadInfoObject(ByVal iInfoObjectName As String, ByVal cInfoObject As ISelInfoObject) As SELTProcessResult
    Function LoadHierarchies(ByVal iInfoObjectName As String, ByVal cHierarchies As ISelHierarchies) As SELTProcessResult

    ReadOnly Property SupportsHierNodes As SELTSupport
    ReadOnly Property HierNodeValues As ISelHierNodeValues
    Sub LoadHierNodes(ByVal iInfoObject As ISelInfoObject, ByVal iHierachy As ISelHierarchy, ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iReturnValues As Boolean = False, Optional ByVal iWithRestNodes As Boolean = False)
    Sub LoadChildNodes(ByVal iInfoObject As ISelInfoObject, ByVal cParentNode As ISelHierNodeValue, ByVal iSelectionConditions As ISelSelectionConditions, Optional ByVal iHierarchy As ISelHierarchy = Nothing)

    ReadOnly Property SupportsValidations As SELTSupport
    Sub ValidateHierSelections(ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef iSelValues As ISelFullSelectedValues)
    Sub ValidateInputString(ByVal iStringValue As String, ByVal iInfoObject As ISelInfoObject, ByVal iHierarchy As ISelHierarchy, ByRef eSelValues As ISelFullSelectedValues, ByRef eErrorValues As ISelFullSelectedValues, ByRef eErrorString As String)
    Sub ValidateVariableValues(ByVal iVariables As ISelVariables, ByVal iInfoObject As ISelInfoObject, ByRef eSelValues As ISelFullSelectedValues)

    ReadOnly Property SupportsContextFreeVariableConversion As SELTSupport
    Sub GetValuesForVariables(ByVal iInfoObject As ISelInfoObject, ByVal iVariables As ISelVariables, ByRef eSelValues As ISelFullSelectedValues)
End Interface
