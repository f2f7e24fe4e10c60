''' <summary>
''' Enumerable collection of hierarchy nodes with add, remove, count, key test and read-only lookup
''' by position or string key; it is the type of a node's Children.
''' </summary>
Public Interface ISelHierNodeValues
    Inherits IEnumerable

    Sub Add(ByVal iSelectionValue As ISelHierNodeValue)
    Sub Remove(ByVal iSelectionValue As ISelHierNodeValue)
    ReadOnly Property Count As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default ReadOnly Property Item(ByVal iIndex As Integer) As ISelHierNodeValue
    Default ReadOnly Property Item(ByVal iKey As String) As ISelHierNodeValue
End Interface
