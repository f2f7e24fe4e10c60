''' <summary>
''' Enumerable variable collection with a Boolean-returning Add, key test, read-only lookup by index
''' or key, count, clearing, and a factory returning another ISelVariables.
''' </summary>
Public Interface ISelVariables
    Inherits IEnumerable

    Function Add(ByVal iVariable As ISelVariable) As Boolean
    Function Contains(ByVal iKey As String) As Boolean
    Default ReadOnly Property Item(ByVal iIndex As Integer) As ISelVariable
    Default ReadOnly Property Item(ByVal iKey As String) As ISelVariable
    ReadOnly Property Count As Integer
    Function CreateVariables() As ISelVariables
    Sub Clear()
End Interface
