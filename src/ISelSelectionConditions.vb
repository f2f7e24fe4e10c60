''' <summary>
''' Enumerable condition collection with add, remove, count, key test and read-write lookup by
''' position or string key.
''' </summary>
Public Interface ISelSelectionConditions
    Inherits IEnumerable

    Sub Add(ByVal iSelectionValue As ISelSelectionCondition)
    Sub Remove(ByVal iSelectionValue As ISelSelectionCondition)
    ReadOnly Property Count As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelSelectionCondition
    Default Property Item(ByVal iKey As String) As ISelSelectionCondition
End Interface
