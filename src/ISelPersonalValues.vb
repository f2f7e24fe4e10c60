''' <summary>
''' Ordered collection of personal values with insertion by index, removal by key, clearing, and
''' lookup by position or key, plus a ValidValues flag stored on the collection itself.
''' </summary>
Public Interface ISelPersonalValues
    Inherits IEnumerable

    Sub Add(ByVal iPersonalValue As ISelPersonalValue)
    Sub Insert(ByVal iIndex As Integer, ByVal iPersonalValue As ISelPersonalValue)
    Sub Remove(ByVal iKey As String)
    ReadOnly Property Count As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelPersonalValue
    Default Property Item(ByVal iKey As String) As ISelPersonalValue
    Sub Clear()
    Property ValidValues As Boolean
End Interface
