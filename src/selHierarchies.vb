' Typed collection of hierarchies on SelCollectionBase, such as the list
' SelHierMetaData.LoadValues has pHierSource fill. Public members take SelHierarchy and forward to
' the base. Interface members cast ISelHierarchy values to SelHierarchy with CType before
' forwarding, so only that class can be stored through the interface. CreateHierarchy builds a
' hierarchy without adding it.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Friend Class SelHierarchies
  Inherits SelCollectionBase
  Implements ISelHierarchies

#Region "Declarations"

#End Region

#Region "Constructors"

  Public Sub New(Optional ByVal iDebugId As String = "dummy")

    MyBase.New(iDebugId)

  End Sub

#End Region

#Region "ISelHierarchies Implementation"
#Region "Methods"
  Public Overloads Function Add(ByVal iValue As SelHierarchy) As Integer

    Return MyBase.Add(iValue)

  End Function
  Public Overloads Sub Remove(ByVal iValue As SelHierarchy)

    MyBase.Remove(iValue)

  End Sub
  Public Overloads Function Contains(ByVal iValue As SelHierarchy) As Boolean

    Return MyBase.Contains(iValue)

  End Function
  Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelHierarchy)

    MyBase.Insert(iIndex, iValue)

  End Sub
#End Region

#Region "Properties"
  Public Shadows Property Item(ByVal iIndex As Integer) As SelHierarchy
    Get
      Return CType(MyBase.Item(iIndex), SelHierarchy)
    End Get
    Set(ByVal Value As SelHierarchy)
      MyBase.Item(iIndex) = Value
    End Set
  End Property
  Public Shadows Property Item(ByVal iKey As String) As SelHierarchy
    Get
      Return CType(MyBase.Item(iKey), SelHierarchy)
    End Get
    Set(ByVal Value As SelHierarchy)
      MyBase.Item(iKey) = Value
    End Set
  End Property
  ''' <summary>
  ''' Casting to ISelCollectionEntry picks the base overload that searches by entry.
  ''' </summary>
  Public ReadOnly Property IndexOf(ByVal iValue As SelHierarchy) As Integer
    Get

      Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

    End Get
  End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
  ''' <summary>
  ''' Returns the base Add result for the cast value. A value that is not a SelHierarchy fails the
  ''' cast with InvalidCastException before anything is stored.
  ''' </summary>
  Public Function Add1(ByVal iSelectedValue As ISelHierarchy) As Integer Implements ISelHierarchies.Add
    Return Add(CType(iSelectedValue, SelHierarchy))
  End Function
  Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelHierarchies.Contains
    Return Contains(iKey)
  End Function
#End Region
  ''' <summary>
  ''' Factory only: the new SelHierarchy is returned to the caller and is not added to this
  ''' collection.
  ''' </summary>
  Public Function CreateHierarchy(ByVal iHierName As String, ByVal iHierVersion As String, ByVal iHierDateTo As String) As ISelHierarchy Implements ISelHierarchies.CreateHierarchy

    Return New SelHierarchy(iHierName, iHierVersion, iHierDateTo)

  End Function
#Region "Properties"
  ''' <summary>
  ''' Unlike the node-value collection, this interface indexer is writable. The setter casts to
  ''' SelHierarchy and stores through the typed Item.
  ''' </summary>
  Private Property ISelHierarchies_Item(ByVal iIndex As Integer) As ISelHierarchy Implements ISelHierarchies.Item
    Get
      Return Item(iIndex)
    End Get
    Set(ByVal Value As ISelHierarchy)
      Item(iIndex) = CType(Value, SelHierarchy)
    End Set
  End Property
  Private Property ISelHierarchies_Item(ByVal iKey As String) As ISelHierarchy Implements ISelHierarchies.Item
    Get
      Return Item(iKey)
    End Get
    Set(ByVal Value As ISelHierarchy)
      Item(iKey) = CType(Value, SelHierarchy)
    End Set
  End Property
#End Region
#End Region

#Region "ISelCollectionBase Implementation"
#Region "Methods"
  ''' <summary>
  ''' Shadows the base Clear only to bind it to ISelHierarchies.Clear; the behaviour is the base's.
  ''' </summary>
  Public Shadows Sub Clear() Implements ISelHierarchies.Clear
    MyBase.Clear()
  End Sub
#End Region
  Public Shadows ReadOnly Property Count() As Integer Implements ISelHierarchies.Count
    Get
      Return MyBase.Count
    End Get
  End Property
#End Region
#End Region

End Class
