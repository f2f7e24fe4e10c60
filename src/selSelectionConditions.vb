' Typed collection of selection conditions on SelCollectionBase, exposed as
' ISelSelectionConditions. It differs from the sibling collections in one respect: its constructor
' sets the base flag mNoErrorOnDuplicateKey to True for every instance. Otherwise the typed
' members forward to the base, and the interface members cast ISelSelectionCondition values to
' SelSelectionCondition and reuse them.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Public Class SelSelectionConditions
    Inherits SelCollectionBase
    Implements ISelSelectionConditions

#Region "Declarations"

#End Region

#Region "Constructors"

    Public Sub New(Optional ByVal iDebugId As String = "dummy")

        MyBase.New(iDebugId)
        ' Set right after the base constructor, so the flag is already True before the first Add.
        ' How duplicate keys are treated under this flag is decided in SelCollectionBase.
        mNoErrorOnDuplicateKey = True

    End Sub

#End Region

#Region "ISelSelectionConditions Implementation"

#Region "Methods"

    ''' <summary>
    ''' Returns the base Add result; whether a condition with an existing key raises an error
    ''' depends on the flag set in the constructor.
    ''' </summary>
    Public Overloads Function Add(ByVal iValue As SelSelectionCondition) As Integer

        Return MyBase.Add(iValue)

    End Function

    Public Overloads Sub Remove(ByVal iValue As SelSelectionCondition)

        MyBase.Remove(iValue)

    End Sub

    Public Overloads Function Contains(ByVal iValue As SelSelectionCondition) As Boolean

        Return MyBase.Contains(iValue)

    End Function

    Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelSelectionCondition)

        MyBase.Insert(iIndex, iValue)

    End Sub

#End Region

#Region "Properties"

    Public Shadows Property Item(ByVal iIndex As Integer) As SelSelectionCondition
        Get
            Return CType(MyBase.Item(iIndex), SelSelectionCondition)
        End Get
        Set(ByVal Value As SelSelectionCondition)
            MyBase.Item(iIndex) = Value
        End Set
    End Property

    Public Shadows Property Item(ByVal iKey As String) As SelSelectionCondition
        Get
            Return CType(MyBase.Item(iKey), SelSelectionCondition)
        End Get
        Set(ByVal Value As SelSelectionCondition)
            MyBase.Item(iKey) = Value
        End Set
    End Property

    Public ReadOnly Property IndexOf(ByVal iValue As SelSelectionCondition) As Integer
        Get

            Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

        End Get
    End Property

#End Region

#Region "Interfacemethods"

#Region "Methods"
    ''' <summary>
    ''' Casts, then adds through the typed Add; the returned index is dropped because the interface
    ''' Add is a Sub.
    ''' </summary>
    Public Sub Add1(ByVal iSelectionValue As ISelSelectionCondition) Implements ISelSelectionConditions.Add
        Add(CType(iSelectionValue, SelSelectionCondition))
    End Sub

    ''' <summary>
    ''' A String argument selects the inherited key-based Contains.
    ''' </summary>
    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelSelectionConditions.Contains
        Return Contains(iKey)
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' Both interface indexers are writable; the setters cast to SelSelectionCondition before
    ''' storing.
    ''' </summary>
    Private Property ISelSelectionConditions_Item(ByVal iIndex As Integer) As ISelSelectionCondition Implements ISelSelectionConditions.Item
        Get
            Return Item(iIndex)
        End Get
        Set(ByVal Value As ISelSelectionCondition)
            Item(iIndex) = CType(Value, SelSelectionCondition)
        End Set
    End Property

    Private Property ISelSelectionConditions_Item(ByVal iKey As String) As ISelSelectionCondition Implements ISelSelectionConditions.Item
        Get
            Return Item(iKey)
        End Get
        Set(ByVal Value As ISelSelectionCondition)
            Item(iKey) = CType(Value, SelSelectionCondition)
        End Set
    End Property
#End Region
#End Region

#End Region
#Region "ISelSelectionValues Implementation"

#Region "Methods"

    ''' <summary>
    ''' Shadows Count only to bind it to the interface; the value is the base Count.
    ''' </summary>
    Public Shadows ReadOnly Property Count() As Integer Implements ISelSelectionConditions.Count
        Get
            Return MyBase.Count
        End Get
    End Property

#End Region

#End Region

#Region "Interfacemethods"

    ''' <summary>
    ''' Removes by entry, casting to SelSelectionCondition first.
    ''' </summary>
    Public Sub Remove1(ByVal iSelectionValue As ISelSelectionCondition) Implements ISelSelectionConditions.Remove
        Remove(CType(iSelectionValue, SelSelectionCondition))
    End Sub

#End Region

End Class
