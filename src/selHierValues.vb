#Region "Imports"

Option Strict On
Option Explicit On

#End Region

''' <summary>
''' Public collection of SelHierValue that SelHierMetaData fills and binds to a DataGrid. Its
''' type name is also the grid table style's MappingName, so renaming the class breaks that
''' style.
''' </summary>
Public Class SelHierValues
    Inherits SelCollectionBase
    Implements ISelSelectionValues

#Region "Declarations"

#End Region

#Region "Constructors"

    ''' <summary>
    ''' The debug id is handed unchanged to SelCollectionBase, and callers that omit it pass the
    ''' string "dummy".
    ''' </summary>
    Public Sub New(Optional ByVal iDebugId As String = "dummy")

        MyBase.New(iDebugId)

    End Sub

#End Region

#Region "ISelSelectionValues Implementation"

#Region "Methods"
    ''' <summary>
    ''' This typed overload accepts only SelHierValue and returns whatever index the base Add
    ''' reports.
    ''' </summary>
    Public Overloads Function Add(ByVal iValue As SelHierValue) As Integer

        Return MyBase.Add(iValue)

    End Function
    Public Overloads Sub Remove(ByVal iValue As SelHierValue)

        MyBase.Remove(iValue)

    End Sub
    ''' <summary>
    ''' Because of Overloads, the inherited Contains overloads stay visible next to this typed one.
    ''' </summary>
    Public Overloads Function Contains(ByVal iValue As SelHierValue) As Boolean

        Return MyBase.Contains(iValue)

    End Function
    Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelHierValue)

        MyBase.Insert(iIndex, iValue)

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Shadows hides the base indexer, so callers get a SelHierValue without casting. If a stored
    ''' entry is of another type, the CType in the getter throws InvalidCastException.
    ''' </summary>
    Public Shadows Property Item(ByVal iIndex As Integer) As SelHierValue
        Get
            Return CType(MyBase.Item(iIndex), SelHierValue)
        End Get
        Set(ByVal Value As SelHierValue)
            MyBase.Item(iIndex) = Value
        End Set
    End Property
    ''' <summary>
    ''' The key lookup applies the same cast as the index form, so a non-SelHierValue entry under a
    ''' key also throws.
    ''' </summary>
    Public Shadows Property Item(ByVal iKey As String) As SelHierValue
        Get
            Return CType(MyBase.Item(iKey), SelHierValue)
        End Get
        Set(ByVal Value As SelHierValue)
            MyBase.Item(iKey) = Value
        End Set
    End Property
    ''' <summary>
    ''' The cast to ISelCollectionEntry selects the base IndexOf overload that takes that interface.
    ''' </summary>
    Public ReadOnly Property IndexOf(ByVal iValue As SelHierValue) As Integer
        Get

            Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

        End Get
    End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
    ''' <summary>
    ''' The index returned by Add is discarded, because the interface member is a Sub.
    ''' </summary>
    Public Sub Add1(ByVal iSelectionValue As ISelSelectionValue) Implements ISelSelectionValues.Add
        ' Only SelHierValue instances are accepted. Any other ISelSelectionValue raises
        ' InvalidCastException.
        Add(CType(iSelectionValue, SelHierValue))
    End Sub
    ''' <summary>
    ''' Contains(iKey) binds to the inherited String overload, because the local overload only takes
    ''' a SelHierValue.
    ''' </summary>
    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelSelectionValues.Contains
        ' Key lookup that SelHierMetaData uses to skip duplicate TechNames.
        Return Contains(iKey)
    End Function
#End Region

#Region "Properties"
    ''' <summary>
    ''' The interface indexers are private and read-only. They delegate to the shadowed Item
    ''' properties, so they share those casts.
    ''' </summary>
    Private ReadOnly Property ISelSelectionValues_Item(ByVal iIndex As Integer) As ISelSelectionValue Implements ISelSelectionValues.Item
        Get
            Return Item(iIndex)
        End Get
    End Property
    Private ReadOnly Property ISelSelectionValues_Item(ByVal iKey As String) As ISelSelectionValue Implements ISelSelectionValues.Item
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
    ''' Counts the base collection entries.
    ''' </summary>
    Public Shadows ReadOnly Property Count() As Integer Implements ISelSelectionValues.Count
        Get
            ' Returns the base count unchanged, so the interface and the base collection always
            ' agree.
            Return MyBase.Count
        End Get
    End Property

#End Region

#End Region

#Region "ISelSelectionValues Implementation"

    Public Sub Remove1(ByVal iSelectionValue As ISelSelectionValue) Implements ISelSelectionValues.Remove
        ' A Nothing argument converts to Nothing and is passed to the base Remove as is.
        Remove(CType(iSelectionValue, SelHierValue))
    End Sub

    Public Function CreateSelectionValues() As ISelSelectionValues Implements api.ISelSelectionValues.CreateSelectionValues
        ' Returns a new, empty SelHierValues. No entries are copied.
        Return New SelHierValues()
    End Function

#End Region

End Class
