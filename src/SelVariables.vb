''' <summary>
''' Narrows SelCollectionBase to SelVariable entries and exposes the result through ISelVariables.
''' The typed members forward to the base class, which keeps the key lookup and the event handling.
''' The interface members forward to the typed ones, casting between ISelVariable and SelVariable
''' where needed.
''' </summary>
Class SelVariables
    Inherits SelCollectionBase
    Implements ISelVariables


#Region "Constructor"
    Public Sub New(Optional ByVal iDebugId As String = "Dummy")
        MyBase.New(iDebugId)
    End Sub
#End Region

#Region "Methods"

    Public Overloads Function Add(ByVal iValue As SelVariable) As Integer
        Return MyBase.Add(iValue)
    End Function

    Public Sub Remove(ByVal iValue As SelVariable)
        MyBase.Remove(iValue)
    End Sub

    Public Overloads Function Contains(ByVal iValue As SelVariable) As Boolean
        Return MyBase.Contains(iValue)
    End Function

    Public Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelVariable)
        MyBase.Insert(iIndex, iValue)
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' CType throws InvalidCastException if the stored entry is not a SelVariable.
    ''' </summary>
    Default Public Shadows Property Item(ByVal iIndex As Integer) As SelVariable
        Get
            Return CType(MyBase.Item(iIndex), SelVariable)
        End Get
        Set(ByVal Value As SelVariable)
            MyBase.Item(iIndex) = Value
        End Set
    End Property

    Default Public Shadows Property Item(ByVal iKey As String) As SelVariable
        Get
            Return CType(MyBase.Item(iKey), SelVariable)
        End Get
        Set(ByVal Value As SelVariable)
            MyBase.Item(iKey) = Value
        End Set
    End Property

    Public ReadOnly Property IndexOf(ByVal iValue As SelVariable) As Integer
        Get
            Return MyBase.IndexOf(iValue)
        End Get
    End Property

#End Region

#Region "ISelVariables implementation"

    ''' <summary>
    ''' The base Add returns 0 both for a real add at position 0 and for a skipped duplicate, so
    ''' success is read from Count instead. A variable that is not a SelVariable throws
    ''' InvalidCastException.
    ''' </summary>
    Public Function Add1(ByVal iVariable As ISelVariable) As Boolean Implements ISelVariables.Add
        Dim lCount As Integer = Count
        Add(CType(iVariable, SelVariable))
        Return Count > lCount
    End Function

    Private ReadOnly Property ISelVariables_Item(ByVal iIndex As Integer) As ISelVariable Implements ISelVariables.Item
        Get
            Return Item(iIndex)
        End Get
    End Property

    Private ReadOnly Property ISelVariables_Item(ByVal iKey As String) As ISelVariable Implements ISelVariables.Item
        Get
            Return Item(iKey)
        End Get
    End Property

    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelVariables.Contains
        Return Contains(iKey)
    End Function

#End Region

#Region "ISelCollectionEntry overrides"

    Public Shadows Sub Clear() Implements ISelVariables.Clear
        MyBase.Clear()
    End Sub

    Public Shadows ReadOnly Property Count() As Integer Implements ISelVariables.Count
        Get
            Return MyBase.Count
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Returns a new, empty collection that shares no entries with this one.
    ''' </summary>
    Public Function CreateVariables() As ISelVariables Implements ISelVariables.CreateVariables
        Return New SelVariables("Dummy")
    End Function
End Class
