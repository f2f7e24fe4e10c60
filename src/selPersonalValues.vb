' Typed collection of SelPersonalValue entries over SelCollectionBase, exposed as
' ISelPersonalValues. Typed public members forward to the base, and interface members cast
' incoming ISelPersonalValue arguments to SelPersonalValue and reuse the typed ones. Besides the
' entries it keeps one Boolean, ValidValues, which callers set and read; nothing in this class
' changes it.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Public Class SelPersonalValues
    Inherits SelCollectionBase
    Implements ISelPersonalValues

#Region "Declarations"

    ''' <summary>
    ''' Backing store for ValidValues; False until a caller sets it, and Clear does not reset it.
    ''' </summary>
    Private pValidValues As Boolean

#End Region

#Region "Constructors"

    Public Sub New(Optional ByVal iDebugId As String = "dummy")

        MyBase.New(iDebugId)

    End Sub

#End Region

#Region "Interface Implementation"

#Region "Methods"
    Public Overloads Function Add(ByVal iValue As SelPersonalValue) As Integer
        Return MyBase.Add(iValue)
    End Function
    Public Overloads Sub Remove(ByVal iValue As SelPersonalValue)
        MyBase.Remove(iValue)
    End Sub
    Public Overloads Function Contains(ByVal iValue As SelPersonalValue) As Boolean
        Return MyBase.Contains(iValue)
    End Function
    Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelPersonalValue)
        MyBase.Insert(iIndex, iValue)
    End Sub
#End Region

#Region "Properties"
    Public Shadows Property Item(ByVal iIndex As Integer) As SelPersonalValue
        Get
            Return CType(MyBase.Item(iIndex), SelPersonalValue)
        End Get
        Set(ByVal Value As SelPersonalValue)
            MyBase.Item(iIndex) = Value
        End Set
    End Property
    Public Shadows Property Item(ByVal iKey As String) As SelPersonalValue
        Get
            Return CType(MyBase.Item(iKey), SelPersonalValue)
        End Get
        Set(ByVal Value As SelPersonalValue)
            MyBase.Item(iKey) = Value
        End Set
    End Property
    Public ReadOnly Property IndexOf(ByVal iValue As SelPersonalValue) As Integer
        Get
            Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))
        End Get
    End Property
    ''' <summary>
    ''' Plain flag kept beside the entries; Add, Remove and Clear neither read nor change it.
    ''' </summary>
    Public Property ValidValues() As Boolean Implements ISelPersonalValues.ValidValues
        Get
            Return pValidValues
        End Get
        Set(ByVal value As Boolean)
            pValidValues = value
        End Set
    End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
    ''' <summary>
    ''' Drops the index the typed Add returns, because the interface Add is a Sub.
    ''' </summary>
    Public Sub Add1(ByVal iSelectionValue As ISelPersonalValue) Implements ISelPersonalValues.Add
        Add(CType(iSelectionValue, SelPersonalValue))
    End Sub
    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelPersonalValues.Contains
        Return Contains(iKey)
    End Function
#End Region

#Region "Properties"
    Private Property ISelPersonalValues_Item(ByVal iIndex As Integer) As ISelPersonalValue Implements ISelPersonalValues.Item
        Get
            Return Item(iIndex)
        End Get
        Set(ByVal Value As ISelPersonalValue)
            Item(iIndex) = CType(Value, SelPersonalValue)
        End Set
    End Property
    Private Property ISelPersonalValues_Item(ByVal iKey As String) As ISelPersonalValue Implements ISelPersonalValues.Item
        Get
            Return Item(iKey)
        End Get
        Set(ByVal Value As ISelPersonalValue)
            Item(iKey) = CType(Value, SelPersonalValue)
        End Set
    End Property
#End Region
#End Region
#End Region

#Region "ISelCollectionBase Implementation"

#Region "Methods"

    ''' <summary>
    ''' Empties the entries through the base; ValidValues keeps its current value.
    ''' </summary>
    Public Shadows Sub Clear() Implements ISelPersonalValues.Clear
        MyBase.Clear()
    End Sub


    ''' <summary>
    ''' Casts to SelPersonalValue and inserts at iIndex through the typed Insert, which calls the
    ''' base.
    ''' </summary>
    Public Sub Insert1(ByVal iIndex As Integer, ByVal iPersonalValue As ISelPersonalValue) Implements ISelPersonalValues.Insert
        Insert(iIndex, CType(iPersonalValue, SelPersonalValue))
    End Sub

#End Region

    Public Shadows ReadOnly Property Count() As Integer Implements ISelPersonalValues.Count
        Get
            Return MyBase.Count
        End Get
    End Property

#End Region

#Region "Interfacemethods"

    ''' <summary>
    ''' Removes by key rather than by entry. The String argument resolves to the inherited
    ''' Remove(String), unlike the node-value and condition collections, whose interface Remove
    ''' takes an entry.
    ''' </summary>
    Public Sub Remove1(ByVal iKey As String) Implements ISelPersonalValues.Remove
        Remove(iKey)
    End Sub

#End Region

End Class
