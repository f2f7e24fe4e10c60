' Defines collection entries that share one base class: selection conditions, selection values
' read from a DataRow, and variables. Each subclass supplies its key through the abstract _Key,
' and the base returns it as ISelCollectionEntry.Key. The base raises IsDisposing on an explicit
' Dispose. Its Clone makes a memberwise copy and then clears the copy's event subscribers.
' SelSelectionValue copies its texts and technical name from the row once, in its constructor,
' while its attribute and internal-value members read the row again on every call.
Option Explicit On
Option Strict On
Option Infer Off

''' <summary>
''' A condition is identified by its full pipe-joined text rather than by a single field, so the key
''' is recomputed on each read and always reflects the current property values.
''' </summary>
Public Class SelSelectionCondition
	Inherits SelCollectionEntryBase
	Implements ISelSelectionCondition
#Region " Declarations "
	Private pLowValue As String
	Private pHighValue As String
	Private pObjName As String
	Private pOperator As SELTOperatorType
	Private pSign As SELTSignType
	Private pFormat As SELTPresFormat
#End Region
	Public Sub New()
		MyBase.New()
	End Sub

	Public Overloads Overrides Function ToString() As String
		' Enums are written as their numeric values, so with ObjName "X", operator value 1, sign
		' value 0, low "A" and high "B" the result is "X|1|0|A|B". PresentationFormat is left out,
		' so two conditions that differ only in format produce the same string and therefore the
		' same key. A Nothing string concatenates as empty, so an unset condition gives "|0|0||"
		' when both enums are zero.
		Return Me.pObjName & "|" & CInt(Me.pOperator) & "|" & CInt(Me.pSign) & "|" & Me.pLowValue & "|" & Me.pHighValue
	End Function

	#Region " override CollectionEntry "
	'<remarks>Please note the special behavior of SELECTION_CONDITION. We must use entire string as key or the whole function won't work anymore</remarks>
	Protected Overrides ReadOnly Property _Key() As String
		Get
			Return Me.ToString
		End Get
	End Property
	#End Region

#Region " Interface Methods and properties "
	Public ReadOnly Property Key() As String Implements ISelSelectionCondition.Key
		Get
			' Returns the same value the base class exposes through ISelCollectionEntry.Key, so
			' callers of either interface see one key.
			Return Me._Key
		End Get
	End Property
	Public Property HighValue() As String Implements ISelSelectionCondition.HighValue
		Get
			Return Me.pHighValue
		End Get
		Set(ByVal Value As String)
			Me.pHighValue = Value
		End Set
	End Property
	Public Property LowValue() As String Implements ISelSelectionCondition.LowValue
		Get
			Return Me.pLowValue
		End Get
		Set(ByVal Value As String)
			Me.pLowValue = Value
		End Set
	End Property
	Public Property ObjName() As String Implements ISelSelectionCondition.ObjName
		Get
			Return Me.pObjName
		End Get
		Set(ByVal Value As String)
			Me.pObjName = Value
		End Set
	End Property
	Public Property [Operator]() As SELTOperatorType Implements ISelSelectionCondition.Operator
		Get
			Return Me.pOperator
		End Get
		Set(ByVal Value As SELTOperatorType)
			Me.pOperator = Value
		End Set
	End Property
	Public Property Sign() As SELTSignType Implements ISelSelectionCondition.Sign
		Get
			Return Me.pSign
		End Get
		Set(ByVal Value As SELTSignType)
			Me.pSign = Value
		End Set
	End Property
	Public Property PresentationFormat() As SELTPresFormat Implements ISelSelectionCondition.PresentationFormat
		Get
			Return Me.pFormat
		End Get
		Set(ByVal Value As SELTPresFormat)
			Me.pFormat = Value
		End Set
	End Property
#End Region
End Class

''' <summary>
''' Wraps one DataRow together with a column-name map. Most display fields are copied out of the row
''' at construction, while attribute and internal values are looked up in the live row each time
''' they are requested.
''' </summary>
Friend Class SelSelectionValue
	Inherits SelCollectionEntryBase
	Implements ISelSelectionValue

#Region " Declarations "
	''' <summary>
	''' Created at declaration so the constructor can write the long, medium and short texts into it
	''' straight away.
	''' </summary>
	Private pTextObject As New SelTextObject
	Private pTechName As String
	Private pIsLeafNode As Boolean
	Private pNodeIObjName As String
	Private pChildren As ISelSelectionValues

	Private pColumnNames As SelDataColumns
	Private pDataRow As DataRow
#End Region


	#Region " override CollectionEntry "
	''' <summary>
	''' The key is the technical name, which the constructor takes from the external-value column;
	''' if the row has no such column the key stays Nothing.
	''' </summary>
	Protected Overrides ReadOnly Property _Key() As String
		Get
			Return pTechName
		End Get
	End Property
	#End Region

	Friend Sub New(ByVal iValue As DataRow, ByVal iSelColumnNames As SelDataColumns)
		MyBase.New()
		Me.pDataRow = iValue
		Me.pColumnNames = iSelColumnNames

		' Passing the TechName property ByRef makes VB copy the value back through the setter
		' after the call. Each FillText call leaves its target unchanged when the named column is
		' missing from the table.
		Me.FillText(Me.pColumnNames.ExtColumnName, Me.TechName)
		Me.FillText(Me.pColumnNames.TextLongColumnName, Me.pTextObject.LongText)
		Me.FillText(Me.pColumnNames.TextMediumColumnName, Me.pTextObject.MediumText)
		Me.FillText(Me.pColumnNames.TextShortColumnName, Me.pTextObject.ShortText)
		Me.FillText(Me.pColumnNames.NodeInfoObjName, Me.pNodeIObjName)

		' Column index 9 is read only when the row has at least ten items, otherwise IsLeafNode
		' keeps its default of False. The converted flag is negated, so a value that converts to
		' True makes the node a non-leaf.
		If Me.pDataRow.ItemArray.Length > 9 Then
            Me.IsLeafNode = Not SELConvert.ToBoolean(CType(Me.pDataRow.ItemArray(9), String))
        End If
	End Sub

	Friend Property TextObject() As SelTextObject
		Get
			Return Me.pTextObject
		End Get
		Set(ByVal Value As SelTextObject)
			Me.pTextObject = Value
		End Set
	End Property
	Friend ReadOnly Property DataRow() As DataRow
		Get
			Return Me.pDataRow
		End Get
	End Property

#Region " Interface methods and properties "
	Public Property TechName() As String Implements ISelSelectionValue.TechName
		Get
			Return Me.pTechName
		End Get
		Set(ByVal Value As String)
			Me.pTechName = Value
		End Set
	End Property
	Public Property IsLeafNode() As Boolean Implements ISelSelectionValue.IsLeafNode
		Get
			Return Me.pIsLeafNode
		End Get
		Set(ByVal Value As Boolean)
			Me.pIsLeafNode = Value
		End Set
	End Property
	Public Property NodeIObjName() As String Implements ISelSelectionValue.NodeIObjName
		Get
			Return Me.pNodeIObjName
		End Get
		Set(ByVal Value As String)
			Me.pNodeIObjName = Value
		End Set
	End Property
	Public Property LongText() As String Implements ISelSelectionValue.LongText
		Get
			Return Me.TextObject.LongText
		End Get
		Set(ByVal Value As String)
			Me.TextObject.LongText = Value
		End Set
	End Property
	Public Property MediumText() As String Implements ISelSelectionValue.MediumText
		Get
			Return Me.TextObject.MediumText
		End Get
		Set(ByVal Value As String)
			Me.TextObject.MediumText = Value
		End Set
	End Property
	Public Property ShortText() As String Implements ISelSelectionValue.ShortText
		Get
			Return Me.TextObject.ShortText
		End Get
		Set(ByVal Value As String)
			Me.TextObject.ShortText = Value
		End Set
	End Property
	Public Property Children() As ISelSelectionValues Implements ISelSelectionValue.Children
		Get
			Return Me.pChildren
		End Get
		Set(ByVal Value As ISelSelectionValues)
			Me.pChildren = Value
		End Set
	End Property
    ''' <summary>
    ''' Checks the attribute column first and the compound column second, and returns the first one
    ''' present. If the table has neither column, the result is String.Empty.
    ''' </summary>
    Public Function AttributeKey(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeKey
		Dim lInternalValue As String = String.Empty
		If Me.pDataRow.Table.Columns.IndexOf(Me.pColumnNames.AttrExtColumnName(iAttributeName)) > -1 Then
			'InternalValue for Attribute
			lInternalValue = CType(Me.pDataRow.Item(Me.pColumnNames.AttrExtColumnName(iAttributeName)), String)

		ElseIf Me.pDataRow.Table.Columns.IndexOf(Me.pColumnNames.CompExtColumnName(iAttributeName)) > -1 Then
			'InternalValue for Master Data Compound
            lInternalValue = CType(Me.pDataRow.Item(Me.pColumnNames.CompExtColumnName(iAttributeName)), String)

		End If

		Return lInternalValue

	End Function
    ''' <summary>
    ''' Tries the long, medium and short text columns in that order. The first column that exists
    ''' wins even when its cell is empty, and String.Empty is returned when none exist.
    ''' </summary>
    Public Function AttributeText(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeText
		Dim lDisplayValue As String = String.Empty

		If Me.pDataRow.Table.Columns.IndexOf(Me.pColumnNames.AttrTextLongColumnName(iAttributeName)) > -1 Then
			'DisplayValue for Attribute
            lDisplayValue = CType(Me.pDataRow.Item(Me.pColumnNames.AttrTextLongColumnName(iAttributeName)), String)

		ElseIf Me.pDataRow.Table.Columns.IndexOf(Me.pColumnNames.AttrTextMediumColumnName(iAttributeName)) > -1 Then
			'DisplayText for Attribute
            lDisplayValue = CType(Me.pDataRow.Item(Me.pColumnNames.AttrTextMediumColumnName(iAttributeName)), String)

		ElseIf Me.pDataRow.Table.Columns.IndexOf(Me.pColumnNames.AttrTextShortColumnName(iAttributeName)) > -1 Then
			'DisplayText for Attribute
            lDisplayValue = CType(Me.pDataRow.Item(Me.pColumnNames.AttrTextShortColumnName(iAttributeName)), String)

		End If

		Return lDisplayValue

    End Function
    Public ReadOnly Property [DisplayText]() As String Implements ISelSelectionValue.DisplayText
		Get
            ' Reads the texts filled in by the constructor or set later through the text
            ' properties, not the row itself.
            Return Me.TextObject.GetLongestAvailableText()
        End Get
	End Property

	Friend ReadOnly Property InternalValue() As String Implements ISelSelectionValue.InternalValue
        Get
            ' Reads the row on every call; DataRow.Item throws ArgumentException if the table has
            ' no column with the internal-value name.
            Return CType(Me.pDataRow.Item(Me.pColumnNames.IntColumnName), String)
        End Get
	End Property

	Public ReadOnly Property InternalValueNC() As String Implements ISelSelectionValue.InternalValueNC
        Get
            ' Falls back to the concatenated internal column when the table has no
            ' non-concatenated column, so the result is never empty merely because of a missing
            ' column.
            If Me.pDataRow.Table.Columns.Contains(Me.pColumnNames.IntNonConcatenatedColumnName) Then
                Return CType(Me.pDataRow.Item(Me.pColumnNames.IntNonConcatenatedColumnName), String)
            End If
            Return CType(Me.pDataRow.Item(Me.pColumnNames.IntColumnName), String)
        End Get
	End Property
	Public ReadOnly Property ExternalValueNC() As String Implements ISelSelectionValue.ExternalValueNC
        Get
            ' Same fallback as InternalValueNC, applied to the external value.
            If Me.pDataRow.Table.Columns.Contains(Me.pColumnNames.ExtNonConcatenatedColumnName) Then
                Return CType(Me.pDataRow.Item(Me.pColumnNames.ExtNonConcatenatedColumnName), String)
            End If
            Return CType(Me.pDataRow.Item(Me.pColumnNames.ExtColumnName), String)
        End Get
	End Property
#End Region

	''' <summary>
	''' Writes to cText only when the column exists, which lets the constructor call it for optional
	''' columns without clearing values already present.
	''' </summary>
	Private Sub FillText(ByVal iColumnName As String, ByRef cText As String)
		If Me.pDataRow.Table.Columns.Contains(iColumnName) Then
            cText = CType(Me.pDataRow.Item(iColumnName), String)
        End If
	End Sub
End Class

''' <summary>
''' Variable metadata with writable Friend properties. The ISelVariable interface sees it only
''' through read-only private implementations, so code working against the interface cannot change
''' it.
''' </summary>
Friend Class SelVariable
    Inherits SelCollectionEntryBase
    Implements ISelVariable
    Public Sub New()
        MyBase.New()
	End Sub

	#Region " Declarations "
	Private pLongText As String
	Private pParameterSelection As SELTParameterSelection
	Private pTechName As String
	Private pUid As String
	Private pVariableType As SELTVariableType
	Private pContextFree As Boolean
	Private pIsDate As Boolean
	Private pIsVersion As Boolean
	Private pProcessingType As String
	Private pFLAGR As String
	#End Region

    Friend Property LongText() As String
        Get
            Return Me.pLongText
        End Get
        Set(ByVal Value As String)
            Me.pLongText = Value
        End Set
    End Property
	Friend Property ParameterSelection() As SELTParameterSelection
		Get
			Return Me.pParameterSelection
		End Get
		Set(ByVal Value As SELTParameterSelection)
			Me.pParameterSelection = Value
		End Set
	End Property
	Friend Property TechName() As String
		Get
			Return Me.pTechName
		End Get
		Set(ByVal Value As String)
			Me.pTechName = Value
		End Set
	End Property
	Friend Property Uid() As String
		Get
			Return Me.pUid
		End Get
		Set(ByVal Value As String)
			Me.pUid = Value
		End Set
	End Property
	Friend Property VariableType() As SELTVariableType
		Get
			Return Me.pVariableType
		End Get
		Set(ByVal Value As SELTVariableType)
			Me.pVariableType = Value
		End Set
	End Property
	Friend Property IsContextFree() As Boolean
		Get
			Return Me.pContextFree
		End Get
		Set(ByVal Value As Boolean)
			Me.pContextFree = Value
		End Set
	End Property
	Friend Property IsDate() As Boolean
		Get
			Return Me.pIsDate
		End Get
		Set(ByVal Value As Boolean)
			Me.pIsDate = Value
		End Set
	End Property
	Friend Property IsVersion() As Boolean
		Get
			Return Me.pIsVersion
		End Get
		Set(ByVal Value As Boolean)
			Me.pIsVersion = Value
		End Set
	End Property
	Friend Property ProcessingType() As String
		Get
			Return Me.pProcessingType
		End Get
		Set(ByVal Value As String)
			Me.pProcessingType = Value
		End Set
	End Property
	Friend Property FLAGR() As String
		Get
			Return Me.pFLAGR
		End Get
		Set(ByVal Value As String)
			Me.pFLAGR = Value
		End Set
	End Property

    #Region " Interface Methods and Properties "
    #Region " override CollectionEntry "
    ''' <summary>
    ''' Variables are keyed by Uid, so two variables with the same technical name but different Uids
    ''' are separate entries.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
		Get
			Return Me.Uid
		End Get
	End Property
    #End Region

    Private ReadOnly Property ISelVariable_LongText() As String Implements ISelVariable.LongText
		Get
            Return Me.LongText
        End Get
	End Property
	Private ReadOnly Property ISelVariable_ParameterSelection() As SELTParameterSelection Implements ISelVariable.ParameterSelection
		Get
			Return Me.ParameterSelection
		End Get
	End Property
	Private ReadOnly Property ISelVariable_TechName() As String Implements ISelVariable.TechName
		Get
			Return Me.TechName
		End Get
	End Property
	Private ReadOnly Property ISelVariable_Uid() As String Implements ISelVariable.Uid
		Get
			Return Me.Uid
		End Get
	End Property
	Private ReadOnly Property ISelVariable_VariableType() As SELTVariableType Implements ISelVariable.VariableType
		Get
			Return Me.VariableType
		End Get
	End Property

	#Region " DSH workaround - bw#25744"
	''' <summary>
	''' Interface display text is simply the long text, with no fallback to shorter texts as in
	''' SelSelectionValue.
	''' </summary>
	Public ReadOnly Property DisplayText() As String Implements ISelVariable.DisplayText
		Get
            Return Me.LongText
        End Get
	End Property
    Private ReadOnly Property ISelVariable_IsContextFree() As Boolean Implements ISelVariable.IsContextFree
        Get
            Return Me.IsContextFree
        End Get
    End Property
    Private ReadOnly Property ISelVariable_IsDate() As Boolean Implements ISelVariable.IsDate
        Get
            Return Me.IsDate
        End Get
    End Property
    Private ReadOnly Property ISelVariable_IsVersion() As Boolean Implements ISelVariable.IsVersion
        Get
            Return Me.IsVersion
        End Get
    End Property

    #End Region

    #End Region

End Class

#Region " SelCollectionEntryBase "
''' <summary>
''' Base for all entries: it turns each subclass's _Key into the interface key and provides disposal
''' notification and event-free cloning.
''' </summary>
Public MustInherit Class SelCollectionEntryBase
    Implements ISelCollectionEntry, ICloneable

    Protected Sub New()
        MyBase.New()
    End Sub

#Region " Overrides "
    ''' <summary>
    ''' Setting the compiler-generated event fields to Nothing drops every subscriber at once; Clone
    ''' relies on this to detach the copy.
    ''' </summary>
    Protected Overridable Sub RemoveEventHandlers()
        Me.IsDisposingEvent = Nothing
        Me.KeyChangedEvent = Nothing
    End Sub

    ''' <summary>
    ''' Each subclass decides what identifies it: the full text for conditions, the technical name
    ''' for values, and the Uid for variables.
    ''' </summary>
    Protected MustOverride ReadOnly Property _Key() As String
#End Region

#Region " Public Events "
    Public Event IsDisposing As ISelCollectionEntry.IsDisposingEventHandler Implements ISelCollectionEntry.IsDisposing
	''' <summary>
	''' Subclasses can override this to add behaviour, but Dispose(Boolean) raises IsDisposing
	''' directly and so does not go through this method.
	''' </summary>
	Protected Overridable Sub OnIsDisposing(ByVal iEventArgs As EventArgs)
		RaiseEvent IsDisposing(Me, iEventArgs)
    End Sub
    Public Event KeyChanged As ISelCollectionEntry.KeyChangedEventHandler Implements ISelCollectionEntry.KeyChanged
    Protected Overridable Sub OnKeyChanged(ByVal iEventArgs As SelKeyChangedEventArgs)
        RaiseEvent KeyChanged(Me, iEventArgs)
    End Sub


#End Region

    ''' <summary>
    ''' Private explicit implementation, so the key is reachable only through the interface or a
    ''' subclass's own property.
    ''' </summary>
    Private ReadOnly Property ISelCollectionEntry_Key() As String Implements ISelCollectionEntry.Key
        Get
            Return Me._Key
        End Get
    End Property

#Region " IDisposable "
    ''' <summary>
    ''' Calls Dispose(True) before SuppressFinalize, so listeners are notified before the object is
    ''' marked as needing no finalization.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ' Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals true, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals false, the method has been called by the
    ' runtime from inside the finalizer and you should not reference
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Listeners hear about disposal only on an explicit call; a finalizer-path call with False
        ' raises nothing.
        If disposing Then
            RaiseEvent IsDisposing(Me, New System.EventArgs)
        End If
    End Sub
#End Region

#Region " ICloneable "
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the runtime subclass with all of its fields, but only shallowly.
        ' A cloned SelSelectionValue shares its DataRow, text object and children with the
        ' original, so setting LongText on the clone also changes the original.
        Dim lClone As SelCollectionEntryBase = DirectCast(Me.MemberwiseClone(), SelCollectionEntryBase)
        ' Without this, the copied delegate fields would make the clone raise IsDisposing and
        ' KeyChanged to the original's subscribers.
        lClone.RemoveEventHandlers()
        Return lClone
    End Function
#End Region
End Class
#End Region
