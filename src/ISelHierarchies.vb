''' <summary>
''' Enumerable collection of ISelHierarchy items addressed by integer index or string key, with a
''' factory method, clearing and a count.
''' </summary>
Public Interface ISelHierarchies
    Inherits IEnumerable

    ''' <summary>
    ''' Add returns an Integer, whereas ISelInfoObject.AddHierarchy returns a Boolean.
    ''' </summary>
    Function Add(ByVal iHierarchy As ISelHierarchy) As Integer
    Function Contains(ByVal iKey As String) As Boolean
    Default Property Item(ByVal iIndex As Integer) As ISelHierarchy
    ''' <summary>
    ''' Both default properties overload by argument type: h(0) binds to the Integer index, h("x")
    ''' to the String key.
    ''' </summary>
    Default Property Item(ByVal iKey As String) As ISelHierarchy
    Function CreateHierarchy(ByVal iHierName As String, ByVal iHierVersion As String, ByVal iHierDateTo As String) As ISelHierarchy
    Sub Clear()
    ReadOnly Property Count As Integer
End Interface
