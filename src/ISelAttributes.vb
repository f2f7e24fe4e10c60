''' <summary>
''' Collection of ISelAttribute that can be enumerated and addressed by position or by string key,
''' with insertion at an index, removal and clearing.
''' </summary>
Public Interface ISelAttributes
    Inherits IEnumerable

    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelAttribute
    Default Property Item(ByVal iKey As String) As ISelAttribute
    Sub Remove(ByVal iValue As ISelAttribute)
    Sub Insert(ByVal iIndex As Integer, ByVal iValue As ISelAttribute)
    Sub Clear()
    ReadOnly Property Count As Integer
End Interface
