' Selection values backed by a DataTable, with a DataView over that table used for Count. The
' interface members work directly on the table's rows: Add1 imports a copy of a value's row, Item
' wraps a row in a new SelSelectionValue, and Contains1 and the key indexer search the primary key
' set up in the constructor. The typed Add, Remove, Insert and Item members go to
' SelCollectionBase instead, which neither the table nor the view sees.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Friend Class SelSelectionValues
    Inherits SelCollectionBase
    Implements ISelSelectionValues

#Region "Declarations"

    ''' <summary>
    ''' Row store for the interface members; Contains1 and the key indexer search its case-sensitive
    ''' primary key, when one is set.
    ''' </summary>
    Private pDataTable As DataTable
    ''' <summary>
    ''' Created once over pDataTable. A DataView follows later row changes in its table, so Count
    ''' stays current without rebuilding the view.
    ''' </summary>
    Private pDataView As DataView
    Private pColumnNames As SelDataColumns

#End Region

#Region "Constructors"

    Public Sub New(ByVal iValueTable As DataTable, ByVal iSelColumnNames As SelDataColumns, Optional ByVal iPrimaryKeyColumnName As String = "", Optional ByVal iDebugId As String = "dummy")

        MyBase.New(iDebugId)
        pColumnNames = iSelColumnNames
        pDataTable = iValueTable
        ' Case-sensitive comparison makes keys "abc" and "ABC" distinct for Rows.Find and
        ' Rows.Contains.
        pDataTable.CaseSensitive = True
        pDataView = New DataView(pDataTable)
        ' An empty key column name falls back to the column named by ExtColumnName.
        If iPrimaryKeyColumnName = "" Then iPrimaryKeyColumnName = iSelColumnNames.ExtColumnName
        ' The key is set only if that column exists. Without it the table has no primary key, and
        ' Rows.Find and Rows.Contains throw MissingPrimaryKeyException.
        If pDataTable.Columns.Contains(iPrimaryKeyColumnName) Then pDataTable.PrimaryKey = New DataColumn() {pDataTable.Columns(iPrimaryKeyColumnName)}

    End Sub

#End Region

#Region "ISelSelectionValues Implementation"

#Region "Methods"
    Public Overloads Function Add(ByVal iValue As SelSelectionValue) As Integer

        Return MyBase.Add(iValue)

    End Function
    Public Overloads Sub Remove(ByVal iValue As SelSelectionValue)

        MyBase.Remove(iValue)

    End Sub
    Public Overloads Function Contains(ByVal iValue As SelSelectionValue) As Boolean

        Return MyBase.Contains(iValue)

    End Function
    Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelSelectionValue)

        MyBase.Insert(iIndex, iValue)

    End Sub
#End Region

#Region "Properties"
    Public Shadows Property Item(ByVal iIndex As Integer) As SelSelectionValue
        Get
            Return CType(MyBase.Item(iIndex), SelSelectionValue)
        End Get
        Set(ByVal Value As SelSelectionValue)
            MyBase.Item(iIndex) = Value
        End Set
    End Property
    Public Shadows Property Item(ByVal iKey As String) As SelSelectionValue
        Get
            Return CType(MyBase.Item(iKey), SelSelectionValue)
        End Get
        Set(ByVal Value As SelSelectionValue)
            MyBase.Item(iKey) = Value
        End Set
    End Property
    Public ReadOnly Property IndexOf(ByVal iValue As SelSelectionValue) As Integer
        Get

            Return MyBase.IndexOf(CType(iValue, ISelCollectionEntry))

        End Get
    End Property

#End Region
#Region "Interfacemethods"
#Region "Methods"
#End Region
#Region "Properties"
    Private ReadOnly Property ISelSelectionValues_Item(ByVal iIndex As Integer) As ISelSelectionValue Implements ISelSelectionValues.Item
        Get
            ' Builds a new wrapper on every read, so two reads of the same index return different
            ' objects over the same DataRow.
            Return New SelSelectionValue(Me.pDataTable.Rows(iIndex), Me.pColumnNames)
        End Get
    End Property
    Private ReadOnly Property ISelSelectionValues_Item(ByVal iKey As String) As ISelSelectionValue Implements ISelSelectionValues.Item
        Get
            ' Rows.Find returns Nothing when no row has iKey, and that Nothing is passed on to the
            ' SelSelectionValue constructor.
            Return New SelSelectionValue(pDataTable.Rows.Find(iKey), Me.pColumnNames)
        End Get
    End Property
#End Region
#End Region

#End Region

#Region "ISelCollectionBase Implementation"
#Region "Methods"

#End Region

#End Region

#Region "Interfacemethods"
#Region "Methods"
    Public Sub Add1(ByVal iSelectionValue As ISelSelectionValue) Implements ISelSelectionValues.Add
        ' ImportRow copies the value's row into this table with its values and row state; the
        ' caller's row stays in its own table.
        Me.pDataTable.ImportRow((CType(iSelectionValue, SelSelectionValue)).DataRow)
    End Sub
    Public Sub Remove1(ByVal iSelectionValue As ISelSelectionValue) Implements ISelSelectionValues.Remove
        ' Removes the row object itself, so the value must wrap a row that belongs to this table,
        ' not a copy of one.
        Me.pDataTable.Rows.Remove((CType(iSelectionValue, SelSelectionValue)).DataRow)
    End Sub
    Public Function Contains1(ByVal iKey As String) As Boolean Implements ISelSelectionValues.Contains
        Return Me.pDataTable.Rows.Contains(iKey)
    End Function

    ''' <summary>
    ''' Returns an empty collection with this one's column names and types and the same ColumnNames.
    ''' The columns are added after the constructor has run on a table with no columns, so the new
    ''' table gets no primary key and no rows.
    ''' </summary>
    Public Function CreateSelectionValues() As ISelSelectionValues Implements api.ISelSelectionValues.CreateSelectionValues
        Dim lSelectionValues As New SelSelectionValues(New DataTable, ColumnNames)
        Dim lColoumn As DataColumn
        For Each lColoumn In Me.DataTable.Columns
            lSelectionValues.DataTable.Columns.Add(lColoumn.ColumnName, lColoumn.DataType)
        Next
        Return lSelectionValues
    End Function


    Public ReadOnly Property DataTable() As DataTable
        Get
            Return pDataTable
        End Get
    End Property
    Public ReadOnly Property ColumnNames() As SelDataColumns
        Get
            Return pColumnNames
        End Get
    End Property

#End Region
#End Region

    ''' <summary>
    ''' Counts the current rows seen through pDataView, not entries added to SelCollectionBase
    ''' through the typed Add.
    ''' </summary>
    Public Shadows ReadOnly Property Count() As Integer Implements ISelSelectionValues.Count
        Get
            Return pDataView.Count
        End Get
    End Property

    ''' <summary>
    ''' The live view that Count reads.
    ''' </summary>
    Public ReadOnly Property DataView() As System.Data.DataView
        Get
            Return pDataView
        End Get
    End Property
End Class
