''' <summary>
''' Typed wrapper over SelCollectionBase for SelCollectionEntryTemplate entries: each member shadows
''' a base member with the same name, narrows the parameter or return type, and passes the call on
''' unchanged, so storage, key lookup and order all stay in the base. The Item getters cast the
''' stored object back with CType, and a stored object of another type throws InvalidCastException.
''' Because the members use Shadows rather than Overrides, code that holds the collection as
''' SelCollectionBase calls the base members directly and skips these typed signatures.
''' </summary>
Friend Class SelCollectionTemplate
    Inherits SelCollectionBase
#Region "Construction and destruction"
    Public Sub New(ByVal iDebugId As String)
        MyBase.New(iDebugId)
    End Sub
#End Region 'Construction and destruction
#Region "List"
    Public Shadows Function Add(ByVal iValue As SelCollectionEntryTemplate) As Integer
        Return MyBase.Add(iValue)
    End Function
    Public Shadows Sub Remove(ByVal iValue As SelCollectionEntryTemplate)
        MyBase.Remove(iValue)
    End Sub
    Public Shadows Function Contains(ByVal iValue As SelCollectionEntryTemplate) As Boolean
        Return MyBase.Contains(iValue)
    End Function
    Public Shadows Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelCollectionEntryTemplate)
        MyBase.Insert(iIndex, iValue)
    End Sub
#End Region 'List
#Region "Collection"
    Default Public Shadows Property Item(ByVal iIndex As Integer) As SelCollectionEntryTemplate
        Get
            Return CType(MyBase.Item(iIndex), SelCollectionEntryTemplate)
        End Get
        Set(ByVal value As SelCollectionEntryTemplate)
            MyBase.Item(iIndex) = value
        End Set
    End Property
    Default Public Shadows Property Item(ByVal iKey As String) As SelCollectionEntryTemplate
        Get
            Return CType(MyBase.Item(iKey), SelCollectionEntryTemplate)
        End Get
        Set(ByVal value As SelCollectionEntryTemplate)
            MyBase.Item(iKey) = value
        End Set
    End Property
    Public Shadows ReadOnly Property IndexOf(ByVal iValue As SelCollectionEntryTemplate) As Integer
        Get
            ' Gets the position through the base IndexOf that takes an entry.
            Return MyBase.IndexOf(iValue)
        End Get
    End Property
#End Region 'Collection
End Class
