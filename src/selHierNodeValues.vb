' Typed collection of hierarchy node values built on SelCollectionBase, which does all the
' storing. The public Add, Remove, Contains, Insert and Item members take and return
' SelHierNodeValue. The interface members convert ISelHierNodeValue arguments to that class with
' CType and forward to them, so any value passed through the interface must actually be a
' SelHierNodeValue.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Friend Class SelHierNodeValues
  Inherits SelCollectionBase
  Implements ISelHierNodeValues


#Region "Declarations"

#End Region

#Region "Constructors"

  ''' <summary>
  ''' The debug id goes straight to the base constructor; "dummy" is used when none is given.
  ''' </summary>
  Public Sub New(Optional ByVal iDebugId As String = "dummy")

    MyBase.New(iDebugId)

  End Sub

#End Region

#Region "ISelHierNodeValues Implementation"
#Region "Methods"
  Public Overloads Function Add(ByVal iValue As SelHierNodeValue) As Integer

    Return MyBase.Add(iValue)

  End Function
  Public Overloads Sub Remove(ByVal iValue As SelHierNodeValue)

    MyBase.Remove(iValue)

  End Sub
  Public Overloads Function Contains(ByVal iValue As SelHierNodeValue) As Boolean

    Return MyBase.Contains(iValue)

  End Function
  Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelHierNodeValue)

    MyBase.Insert(iIndex, iValue)

  End Sub
#End Region

#Region "Properties"
  ''' <summary>
  ''' Shadows the base indexer so reads come back already cast to SelHierNodeValue; the string-key
  ''' overload below does the same for keys.
  ''' </summary>
  Public Shadows Property Item(ByVal iIndex As Integer) As SelHierNodeValue
    Get
      Return CType(MyBase.Item(iIndex), SelHierNodeValue)
    End Get
    Set(ByVal Value As SelHierNodeValue)
      MyBase.Item(iIndex) = Value
    End Set
  End Property
  Public Shadows Property Item(ByVal iKey As String) As SelHierNodeValue
    Get
      Return CType(MyBase.Item(iKey), SelHierNodeValue)
    End Get
    Set(ByVal Value As SelHierNodeValue)
      MyBase.Item(iKey) = Value
    End Set
  End Property
  ''' <summary>
  ''' The cast selects the base IndexOf overload that takes an ISelCollectionEntry.
  ''' </summary>
  Public ReadOnly Property IndexOf(ByVal iValue As SelHierNodeValue) As Integer
    Get

      Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

    End Get
  End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
  Public Sub Add1(ByVal iSelNodeValue As ISelHierNodeValue) Implements ISelHierNodeValues.Add
    Add(CType(iSelNodeValue, SelHierNodeValue))
  End Sub
  ''' <summary>
  ''' Passing a String resolves to the inherited key-based Contains, not the typed overload above.
  ''' </summary>
  Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelHierNodeValues.Contains
    Return Contains(iKey)
  End Function
#End Region
#Region "Properties"
  ''' <summary>
  ''' The interface view is read-only; writes by index or key have to go through the public Item.
  ''' </summary>
  Private ReadOnly Property ISelHierNodeValues_Item(ByVal iIndex As Integer) As ISelHierNodeValue Implements ISelHierNodeValues.Item
    Get
      Return Item(iIndex)
    End Get
  End Property
  Private ReadOnly Property ISelHierNodeValues_Item(ByVal iKey As String) As ISelHierNodeValue Implements ISelHierNodeValues.Item
    Get
      Return Item(iKey)
    End Get
  End Property
#End Region
#End Region

#Region "ISelCollectionBase Implementation"
#Region "Methods"
#End Region
  ''' <summary>
  ''' Shadows the base Count only to bind it to ISelHierNodeValues.Count; the number is the base's.
  ''' </summary>
  Public Shadows ReadOnly Property Count() As Integer Implements ISelHierNodeValues.Count
    Get
      Return MyBase.Count
    End Get
  End Property
#End Region
#End Region

#Region "Interfacemethods"
  Public Sub Remove1(ByVal iSelectionValue As ISelHierNodeValue) Implements ISelHierNodeValues.Remove
    Remove(CType(iSelectionValue, SelHierNodeValue))
  End Sub
#End Region

End Class
