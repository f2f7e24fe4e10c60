' Keeps an ordered collection of SelAttribute items that can be reached by position or by string
' key. The typed public members pass straight through to SelCollectionBase. The ISelAttributes
' members cast between ISelAttribute and SelAttribute and then reuse those typed members or the
' base, so both views share a single store.
Option Strict On
Option Explicit On

Imports System


Partial Friend Class SelAttributes
    Inherits SelCollectionBase
    Implements ISelAttributes


    ''' <summary>
    ''' The debug id only goes to the base constructor. It defaults to an empty string.
    ''' </summary>
    Public Sub New(Optional ByVal iDebugId As String = "")
        MyBase.New(iDebugId)
    End Sub

    Public Function Add(ByVal iValue As SelAttribute) As Integer
        Add = MyBase.Add(iValue)
    End Function

    Public Sub Remove(ByVal iValue As SelAttribute)
        MyBase.Remove(iValue)
    End Sub

    Public Function Contains(ByVal iValue As SelAttribute) As Boolean
        Contains = MyBase.Contains(iValue)
    End Function

    Public Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelAttribute)
        MyBase.Insert(iIndex, iValue)
    End Sub

    ''' <summary>
    ''' The getter casts the base item with CType, so an item that is not a SelAttribute throws
    ''' InvalidCastException.
    ''' </summary>
    Default Public Overloads Property Item(ByVal iIndex As Integer) As SelAttribute
        Get
            Item = CType(MyBase.Item(iIndex), SelAttribute)
        End Get
        Set(ByVal value As SelAttribute)
            MyBase.Item(iIndex) = value
        End Set
    End Property

    Public Default Overloads Property Item(ByVal iKey As String) As SelAttribute
        Get
            Item = CType(MyBase.Item(iKey), SelAttribute)
        End Get
        Set(ByVal Value As SelAttribute)
            MyBase.Item(iKey) = Value
        End Set
    End Property

    Public ReadOnly Property IndexOf(ByVal iValue As SelAttribute) As Integer
        Get
            IndexOf = MyBase.IndexOf(iValue)
        End Get
    End Property

    ''' <summary>
    ''' This is reachable only through ISelAttributes. Its setter casts to SelAttribute, so passing
    ''' any other ISelAttribute implementation throws.
    ''' </summary>
    Private Property ISelAttributes_Item(ByVal iIndex As Integer) As ISelAttribute Implements ISelAttributes.Item
        Get
            Return Item(iIndex)
        End Get
        Set(ByVal value As ISelAttribute)
            Item(iIndex) = CType(value, SelAttribute)
        End Set
    End Property

    Private Function ISelAttributes_Contains(ByVal iKey As String) As Boolean Implements ISelAttributes.Contains
        Return MyBase.Contains(iKey)
    End Function

    Private Property ISelAttributes_Item(ByVal iKey As String) As ISelAttribute Implements ISelAttributes.Item
        Get
            Return CType(MyBase.Item(iKey), ISelAttribute)
        End Get
        Set(ByVal value As ISelAttribute)
            MyBase.Item(iKey) = CType(value, SelAttribute)
        End Set
    End Property

    ''' <summary>
    ''' Named with a suffix because it takes the interface type. It routes through the typed Insert
    ''' after casting.
    ''' </summary>
    Public Sub Insert1(ByVal iIndex As Integer, ByVal iValue As ISelAttribute) Implements ISelAttributes.Insert
        Insert(iIndex, CType(iValue, SelAttribute))
    End Sub

    Public Sub Remove1(ByVal iValue As ISelAttribute) Implements ISelAttributes.Remove
        Remove(CType(iValue, SelAttribute))
    End Sub

    ''' <summary>
    ''' Shadows replaces the base Clear by name, but this version only delegates, so both give the
    ''' same result.
    ''' </summary>
    Public Shadows Sub Clear() Implements ISelAttributes.Clear
        MyBase.Clear()
    End Sub

    Public ReadOnly Property Count() As Integer Implements ISelAttributes.Count
        Get
            Return MyBase.Count
        End Get
    End Property
End Class
