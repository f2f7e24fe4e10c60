' Typed collection of info objects over SelCollectionBase, with no state of its own. The public
' typed members forward to the base with SelInfoObject values. The private interface members
' expose those values as ISelInfoObject and cast incoming values back to SelInfoObject.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Friend Class SelInfoObjects
  Inherits SelCollectionBase
  Implements ISelInfoObjects

#Region "Declarations"

#End Region

#Region "Constructors"

  ''' <summary>
  ''' The default debug id here is "Dummy", passed unchanged to the base.
  ''' </summary>
  Public Sub New(Optional ByVal iDebugId As String = "Dummy")

    MyBase.New(iDebugId)

  End Sub

#End Region

#Region "ISelInfoObjects Implementation"
#Region "Methods"
  Public Overloads Function Add(ByVal iValue As SelInfoObject) As Integer

    Return MyBase.Add(iValue)

  End Function
  Public Overloads Sub Remove(ByVal iValue As SelInfoObject)

    MyBase.Remove(iValue)

  End Sub
  Public Overloads Function Contains(ByVal iValue As SelInfoObject) As Boolean

    Return MyBase.Contains(iValue)

  End Function
  Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelInfoObject)

    MyBase.Insert(iIndex, iValue)

  End Sub
#End Region

#Region "Properties"
  Public Shadows Property Item(ByVal iIndex As Integer) As SelInfoObject
    Get
      Return CType(MyBase.Item(iIndex), SelInfoObject)
    End Get
    Set(ByVal Value As SelInfoObject)
      MyBase.Item(iIndex) = Value
    End Set
  End Property
  Public Shadows Property Item(ByVal iKey As String) As SelInfoObject
    Get
      Return CType(MyBase.Item(iKey), SelInfoObject)
    End Get
    Set(ByVal Value As SelInfoObject)
      MyBase.Item(iKey) = Value
    End Set
  End Property
  Public ReadOnly Property IndexOf(ByVal iValue As SelInfoObject) As Integer
    Get

      Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

    End Get
  End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
#End Region
#Region "Properties"
  ''' <summary>
  ''' The setter casts to SelInfoObject, so an ISelInfoObject of another class is rejected with
  ''' InvalidCastException.
  ''' </summary>
  Private Property ISelInfoObjects_Item(ByVal iIndex As Integer) As ISelInfoObject Implements ISelInfoObjects.Item
    Get
      Return Item(iIndex)
    End Get
    Set(ByVal Value As ISelInfoObject)
      Item(iIndex) = CType(Value, SelInfoObject)
    End Set
  End Property
  ''' <summary>
  ''' A String argument selects the inherited key-based Contains overload.
  ''' </summary>
  Private Function ISelInfoObjects_Contains(ByVal iKey As String) As Boolean Implements ISelInfoObjects.Contains
    Return Contains(iKey)
  End Function
  ''' <summary>
  ''' Unlike the index overload, the key indexer reads and writes MyBase.Item directly instead of
  ''' going through the typed Item. The stored object is the same either way; the getter only casts
  ''' it to ISelInfoObject.
  ''' </summary>
  Private Property ISelInfoObjects_Item(ByVal iKey As String) As ISelInfoObject Implements ISelInfoObjects.Item
    Get
      Return CType(MyBase.Item(iKey), ISelInfoObject)
    End Get
    Set(ByVal Value As ISelInfoObject)
      MyBase.Item(iKey) = CType(Value, SelInfoObject)
    End Set
  End Property
#End Region
#End Region

#End Region

End Class
