''' <summary>
''' Enumerable collection of hierarchy personal values, with add, remove, count, key test and lookup
''' by position or string key.
''' </summary>
Public Interface ISelHierPersonalValues
    Inherits IEnumerable

    Sub Add(ByVal iPersonalValue As ISelHierPersonalValue)
    Sub Remove(ByVal iPersonalValue As ISelHierPersonalValue)
    ReadOnly Property Count As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelHierPersonalValue
    Default Property Item(ByVal iKey As String) As ISelHierPersonalValue
End Interface
