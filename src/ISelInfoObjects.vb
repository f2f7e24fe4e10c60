''' <summary>
''' Enumerable collection of info objects with key test and read-write lookup by position or string
''' key.
''' </summary>
Public Interface ISelInfoObjects
    Inherits IEnumerable

    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelInfoObject
    Default Property Item(ByVal iKey As String) As ISelInfoObject
End Interface
