''' <summary>
''' Value collection with add, remove, count, key test, read-only lookup by index or key, and a
''' factory returning another ISelSelectionValues. Unlike its sibling collections it declares no
''' IEnumerable base, so callers iterate by index using Count.
''' </summary>
Public Interface ISelSelectionValues
    Sub Add(ByVal iSelectionValue As ISelSelectionValue)
    Sub Remove(ByVal iSelectionValue As ISelSelectionValue)
    ReadOnly Property Count As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default ReadOnly Property Item(ByVal iIndex As Integer) As ISelSelectionValue
    Default ReadOnly Property Item(ByVal iKey As String) As ISelSelectionValue
    Function CreateSelectionValues() As ISelSelectionValues
End Interface
