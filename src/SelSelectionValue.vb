' Wraps one DataRow of a selection-value result. The constructor copies the external value, the
' long, medium and short texts and the node-info name out of columns named by a SelDataColumns
' map. The row itself is kept, so attribute keys, attribute texts and internal values are read
' from it on demand. The entry's key is the technical name taken from the external column. Texts
' live in a SelTextObject that DisplayText asks for its longest available text, and Children can
' hold a nested collection of values.
Imports System.Resources
Imports System.Data
''' <exclude />
Friend Class SelSelectionValue
    Inherits SelCollectionEntryBase
    Implements ISelSelectionValue

    Private pColumnNames As SelDataColumns

    ''' <exclude/>
    Friend Sub New(ByVal iValue As DataRow, ByVal iSelColumnNames As SelDataColumns)

        MyBase.New()
        ' The row must be stored before FillText runs, because FillText reads pDataRow. The
        ' pTextObject initializer has already run after MyBase.New, so its properties are
        ' available here.
        pDataRow = iValue

        pColumnNames = iSelColumnNames
        ' Passing a property ByRef copies its value in and writes it back through the setter
        ' afterwards, so an absent column leaves TechName as it was.
        FillText(pColumnNames.ExtColumnName, TechName)
        FillText(pColumnNames.TextLongColumnName, pTextObject.LongText)
        FillText(pColumnNames.TextMediumColumnName, pTextObject.MediumText)
        FillText(pColumnNames.TextShortColumnName, pTextObject.ShortText)
        FillText(pColumnNames.NodeInfoObjName, pNodeIObjName)

        ' Read by position, not by name. Only rows with more than nine items have a tenth item,
        ' and IsLeafNode is set to the negation of its converted value; shorter rows leave
        ' IsLeafNode False.
        If pDataRow.ItemArray.Length > 9 Then IsLeafNode = Not SELConvert.ToBoolean(CType(pDataRow.ItemArray(9), String))

    End Sub

    ''' <summary>
    ''' Initialized at declaration so the constructor can fill its texts. Replacing it through
    ''' TextObject also changes what LongText, MediumText, ShortText and DisplayText return.
    ''' </summary>
    Private pTextObject As SelTextObject = New SelTextObject
    Friend Property TextObject() As SelTextObject
        Get
            Return pTextObject
        End Get
        Set(ByVal Value As SelTextObject)
            pTextObject = Value
        End Set
    End Property

    Protected Overrides ReadOnly Property _Key() As String
        Get
            ' The key is the technical name filled from the external column in the constructor;
            ' changing TechName changes the key without calling OnKeyChanged.
            Return pTechName
        End Get
    End Property

    Private pDataRow As DataRow
    Friend ReadOnly Property DataRow() As DataRow
        Get
            Return pDataRow
        End Get
    End Property

    Private pTechName As String
    Public Property TechName() As String Implements ISelSelectionValue.TechName
        Get
            Return pTechName
        End Get
        Set(ByVal Value As String)
            pTechName = Value
        End Set
    End Property

    Private pIsLeafNode As Boolean
    ''' <exclude />
    Public Property IsLeafNode() As Boolean Implements ISelSelectionValue.IsLeafNode
        Get
            Return pIsLeafNode
        End Get
        Set(ByVal Value As Boolean)
            pIsLeafNode = Value
        End Set
    End Property

    Private pNodeIObjName As String
    ''' <exclude/>
    Public Property NodeIObjName() As String Implements ISelSelectionValue.NodeIObjName
        Get
            Return pNodeIObjName
        End Get
        Set(ByVal Value As String)
            pNodeIObjName = Value
        End Set
    End Property

    Public Property LongText() As String Implements ISelSelectionValue.LongText
        Get
            Return TextObject.LongText
        End Get
        Set(ByVal Value As String)
            TextObject.LongText = Value
        End Set
    End Property

    Public Property MediumText() As String Implements ISelSelectionValue.MediumText
        Get
            Return TextObject.MediumText
        End Get
        Set(ByVal Value As String)
            TextObject.MediumText = Value
        End Set
    End Property

    Public Property ShortText() As String Implements ISelSelectionValue.ShortText
        Get
            Return TextObject.ShortText
        End Get
        Set(ByVal Value As String)
            TextObject.ShortText = Value
        End Set
    End Property

    Private pChildren As ISelSelectionValues
    Public Property Children() As ISelSelectionValues Implements ISelSelectionValue.Children
        Get
            Return pChildren
        End Get
        Set(ByVal Value As ISelSelectionValues)
            pChildren = Value
        End Set
    End Property

    Public Function AttributeKey(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeKey

        Dim cKey As String = String.Empty
        ' Tries the attribute external column first, then the compound one; if the table has
        ' neither, the result is an empty string.
        If pDataRow.Table.Columns.IndexOf(pColumnNames.AttrExtColumnName(iAttributeName)) > -1 Then
            cKey = CType(pDataRow.Item(pColumnNames.AttrExtColumnName(iAttributeName)), String)
        ElseIf pDataRow.Table.Columns.IndexOf(pColumnNames.CompExtColumnName(iAttributeName)) > -1 Then
            cKey = CType(pDataRow.Item(pColumnNames.CompExtColumnName(iAttributeName)), String)
        End If

        Return cKey

    End Function

    Public Function AttributeText(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeText

        Dim cText As String = String.Empty
        ' The first column that exists wins, long before medium before short, even if its cell is
        ' empty.
        If pDataRow.Table.Columns.IndexOf(pColumnNames.AttrTextLongColumnName(iAttributeName)) > -1 Then
            cText = CType(pDataRow.Item(pColumnNames.AttrTextLongColumnName(iAttributeName)), String)
        ElseIf pDataRow.Table.Columns.IndexOf(pColumnNames.AttrTextMediumColumnName(iAttributeName)) > -1 Then
            cText = CType(pDataRow.Item(pColumnNames.AttrTextMediumColumnName(iAttributeName)), String)
        ElseIf pDataRow.Table.Columns.IndexOf(pColumnNames.AttrTextShortColumnName(iAttributeName)) > -1 Then
            cText = CType(pDataRow.Item(pColumnNames.AttrTextShortColumnName(iAttributeName)), String)
        End If

        Return cText

    End Function

    ''' <exclude/>
    Public ReadOnly Property DisplayText() As String Implements ISelSelectionValue.DisplayText
        Get
            Return TextObject.GetLongestAvailableText()
        End Get
    End Property

    Friend ReadOnly Property InternalValue() As String
        Get
            ' Unlike the NC properties, this reads the internal column without checking that the
            ' table has it.
            Return CType(pDataRow.Item(pColumnNames.IntColumnName), String)
        End Get
    End Property

    ''' <exclude/>
    Public ReadOnly Property InternalValueNC() As String Implements ISelSelectionValue.InternalValueNC  'for NC selector
        Get
            ' Prefers the non-concatenated column when the table has one and otherwise falls back
            ' to the plain internal column.
            If pDataRow.Table.Columns.Contains(pColumnNames.IntNonConcatenatedColumnName) Then
                'BW can deliver a 3rd column for NC-case
                Return CType(pDataRow.Item(pColumnNames.IntNonConcatenatedColumnName), String)
            Else
                Return CType(pDataRow.Item(pColumnNames.IntColumnName), String)
            End If
        End Get
    End Property

    ''' <exclude/>
    Public ReadOnly Property ExternalValueNC() As String Implements ISelSelectionValue.ExternalValueNC  'for NC selector
        Get
            If pDataRow.Table.Columns.Contains(pColumnNames.ExtNonConcatenatedColumnName) Then
                'BW can deliver a 3rd column for NC-case
                Return CType(pDataRow.Item(pColumnNames.ExtNonConcatenatedColumnName), String)
            Else
                ' Same fallback as InternalValueNC, using the external column.
                Return CType(pDataRow.Item(pColumnNames.ExtColumnName), String)
            End If
        End Get
    End Property

    Private Sub FillText(ByVal iColumnName As String, ByRef cText As String)

        ' Assigns only when the column exists, so the target keeps its prior value otherwise.
        If pDataRow.Table.Columns.Contains(iColumnName) Then cText = CType(pDataRow.Item(iColumnName), String)

    End Sub

End Class
