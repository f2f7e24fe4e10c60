    ''' <exclude />
Public Class SelSelectedValue
    Inherits SelCollectionEntryBase
    Implements ISelFullSelectedValue

#Region "overrides"
    ''' <summary>
    ''' The key is rebuilt from current values on every read. No setter here raises KeyChanged, so a
    ''' change to any value the key uses goes unreported.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return SELConvert.ToSelectedValueKey(Me)
        End Get
    End Property
#End Region

#Region "context"

    ''' <summary>
    ''' Set only from inside the assembly through Tag. Outside code reads it only through
    ''' ISelFullSelectedValue.Tag, which Tag1 implements privately.
    ''' </summary>
    Private pTag As Object

    Friend WriteOnly Property Tag() As Object
        Set(ByVal Value As Object)
            pTag = Value
        End Set
    End Property

#End Region

#Region "SelSelectedValue"

    ''' <summary>
    ''' Backs InfoObjectName. This and the value, sign, operator and text members up to ValueLowInt
    ''' are Friend. Outside the assembly they are reachable only through ISelFullSelectedValue.
    ''' </summary>
    Private pParentName As String
    ''' <exclude />
    Friend Property InfoObjectName() As String Implements ISelFullSelectedValue.InfoObjectName
        Get
            Return pParentName
        End Get
        Set(ByVal iFilterObjectName As String)
            pParentName = iFilterObjectName
        End Set
    End Property

    Private pValueHighExt As String
    ''' <exclude />
    Friend Property ValueHighExt() As String Implements ISelFullSelectedValue.ValueHighExt
        Get
            Return pValueHighExt
        End Get
        Set(ByVal iValue As String)
            pValueHighExt = iValue
        End Set
    End Property

    Private pValueLowExt As String
    ''' <exclude />
    Friend Property ValueLowExt() As String Implements ISelFullSelectedValue.ValueLowExt
        Get
            Return pValueLowExt
        End Get
        Set(ByVal iFilterValueLowExt As String)
            pValueLowExt = iFilterValueLowExt
        End Set
    End Property

    ''' <summary>
    ''' Operator and sign are held as strings here, unlike the enum types in SelPersonalValue and
    ''' SelSelectionCondition. SelSelectedValues.IsEqual compares them as text.
    ''' </summary>
    Private pOperator As String
    ''' <exclude />
    Friend Property ValueOperator() As String Implements ISelFullSelectedValue.ValueOperator
        Get
            Return pOperator
        End Get
        Set(ByVal iFilterValueOperator As String)
            pOperator = iFilterValueOperator
        End Set
    End Property

    Private pSign As String
    ''' <exclude />
    Friend Property ValueSign() As String Implements ISelFullSelectedValue.ValueSign
        Get
            Return pSign
        End Get
        Set(ByVal iValue As String)
            pSign = iValue
        End Set
    End Property

    Private pValueLowText As String
    ''' <exclude />
    Friend Property ValueLowText() As String Implements ISelFullSelectedValue.ValueLowText
        Get
            Return pValueLowText
        End Get
        Set(ByVal iValue As String)
            pValueLowText = iValue
        End Set
    End Property

    Private pValueHighText As String
    ''' <exclude />
    Friend Property ValueHighText() As String Implements ISelFullSelectedValue.ValueHighText
        Get
            Return pValueHighText
        End Get
        Set(ByVal iValue As String)
            pValueHighText = iValue
        End Set
    End Property

    ''' <summary>
    ''' ValueHighInt is compared by SelSelectedValues.IsEqual only when both sides are not Nothing.
    ''' </summary>
    Private pValueHighInt As String
    ''' <exclude />
    Friend Property ValueHighInt() As String Implements ISelFullSelectedValue.ValueHighInt
        Get
            Return pValueHighInt
        End Get
        Set(ByVal iValue As String)
            pValueHighInt = iValue
        End Set
    End Property

    ''' <summary>
    ''' ValueLowInt always takes part in SelSelectedValues.IsEqual. The external and text forms
    ''' never do.
    ''' </summary>
    Private pValueLowInt As String
    ''' <exclude />
    Friend Property ValueLowInt() As String Implements ISelFullSelectedValue.ValueLowInt
        Get
            Return pValueLowInt
        End Get
        Set(ByVal iValue As String)
            pValueLowInt = iValue
        End Set
    End Property

    ''' <summary>
    ''' The five SELTLowHighFlag members are stored independently; setting one never changes
    ''' another.
    ''' </summary>
    Private pHierDateToFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property HierDateToFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierDateToFlag
        Get
            Return pHierDateToFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pHierDateToFlag = Value
        End Set
    End Property

    Private pHierNameFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property HierNameFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierNameFlag
        Get
            Return pHierNameFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pHierNameFlag = Value
        End Set
    End Property

    Private pHierVersionFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property HierVersionFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierVersionFlag
        Get
            Return pHierVersionFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pHierVersionFlag = Value
        End Set
    End Property

    Private pHighFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property HighFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HighFlag
        Get
            Return pHighFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pHighFlag = Value
        End Set
    End Property

    Private pLowFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property LowFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.LowFlag
        Get
            Return pLowFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pLowFlag = Value
        End Set
    End Property

    Private pHierText As String
    ''' <exclude />
    Public Property HierText() As String Implements ISelFullSelectedValue.HierText
        Get
            Return pHierText
        End Get
        Set(ByVal Value As String)
            pHierText = Value
        End Set
    End Property

    Private pShiftHigh As String
    ''' <exclude />
    Public Property ShiftHigh() As String Implements ISelFullSelectedValue.ShiftHigh
        Get
            Return pShiftHigh
        End Get
        Set(ByVal Value As String)
            pShiftHigh = Value
        End Set
    End Property

    Private pShiftLow As String
    ''' <exclude />
    Public Property ShiftLow() As String Implements ISelFullSelectedValue.ShiftLow
        Get
            Return pShiftLow
        End Get
        Set(ByVal Value As String)
            pShiftLow = Value
        End Set
    End Property

    Private pDateTo As String
    ''' <exclude />
    Public Property HierDateTo() As String Implements ISelFullSelectedValue.HierDateTo
        Get
            Return pDateTo
        End Get
        Set(ByVal Value As String)
            pDateTo = Value
        End Set
    End Property

    Private pDateToExt As String
    ''' <exclude />
    Public Property HierDateToExt() As String Implements ISelFullSelectedValue.HierDateToExt
        Get
            Return pDateToExt
        End Get
        Set(ByVal Value As String)
            pDateToExt = Value
        End Set
    End Property

    Private pDateToText As String
    ''' <exclude />
    Public Property HierDateToText() As String Implements ISelFullSelectedValue.HierDateToText
        Get
            Return pDateToText
        End Get
        Set(ByVal Value As String)
            pDateToText = Value
        End Set
    End Property

    ''' <summary>
    ''' IsEqual checks HierName first. Values with different hierarchy names are never equal,
    ''' whatever their bounds.
    ''' </summary>
    Private pHierName As String
    ''' <exclude />
    Public Property HierName() As String Implements ISelFullSelectedValue.HierName
        Get
            Return pHierName
        End Get
        Set(ByVal Value As String)
            pHierName = Value
        End Set
    End Property

    Private pHierNameExt As String
    ''' <exclude />
    Public Property HierNameExt() As String Implements ISelFullSelectedValue.HierNameExt
        Get
            Return pHierNameExt
        End Get
        Set(ByVal Value As String)
            pHierNameExt = Value
        End Set
    End Property

    Private pHierVersion As String
    ''' <exclude />
    Public Property HierVersion() As String Implements ISelFullSelectedValue.HierVersion
        Get
            Return pHierVersion
        End Get
        Set(ByVal Value As String)
            pHierVersion = Value
        End Set
    End Property

    Private pHierVersionExt As String
    ''' <exclude />
    Public Property HierVersionExt() As String Implements ISelFullSelectedValue.HierVersionExt
        Get
            Return pHierVersionExt
        End Get
        Set(ByVal Value As String)
            pHierVersionExt = Value
        End Set
    End Property

    Private pHierVersionText As String
    ''' <exclude />
    Public Property HierVersionText() As String Implements ISelFullSelectedValue.HierVersionText
        Get
            Return pHierVersionText
        End Get
        Set(ByVal Value As String)
            pHierVersionText = Value
        End Set
    End Property

    Private pNodeIObjName As String
    ''' <exclude />
    Public Property NodeIObjName() As String Implements ISelFullSelectedValue.NodeIObjName
        Get
            Return pNodeIObjName
        End Get
        Set(ByVal Value As String)
            pNodeIObjName = Value
        End Set
    End Property

    ''' <summary>
    ''' Private so the tag is read-only through the interface and invisible on the class itself.
    ''' </summary>
    Private ReadOnly Property Tag1() As Object Implements ISelFullSelectedValue.Tag
        Get
            Return pTag
        End Get
    End Property

    Private pTempHierFlag As SELTLowHighFlag
    ''' <exclude />
    Public Property TempHierFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.TempHierFlag
        Get
            Return pTempHierFlag
        End Get
        Set(ByVal Value As SELTLowHighFlag)
            pTempHierFlag = Value
        End Set
    End Property

    Private pTempHierValue As String
    ''' <exclude />
    Public Property TempHierValue() As String Implements ISelFullSelectedValue.TempHierValue
        Get
            Return pTempHierValue
        End Get
        Set(ByVal Value As String)
            pTempHierValue = Value
        End Set
    End Property

    ''' <summary>
    ''' The NC fields are separate storage. Setting ValueLowInt or ValueLowExt does not update them,
    ''' and the reverse holds too.
    ''' </summary>
    Private pValueLowIntNC As String
    ''' <exclude />
    Public Property ValueLowIntNC() As String Implements ISelFullSelectedValue.ValueLowIntNC
        Get
            Return pValueLowIntNC
        End Get
        Set(ByVal Value As String)
            pValueLowIntNC = Value
        End Set
    End Property

    Private pValueHighIntNC As String
    ''' <exclude />
    Public Property ValueHighIntNC() As String Implements ISelFullSelectedValue.ValueHighIntNC
        Get
            Return pValueHighIntNC
        End Get
        Set(ByVal Value As String)
            pValueHighIntNC = Value
        End Set
    End Property

    Private pValueLowExtNC As String
    ''' <exclude />
    Public Property ValueLowExtNC() As String Implements ISelFullSelectedValue.ValueLowExtNC
        Get
            Return pValueLowExtNC
        End Get
        Set(ByVal Value As String)
            pValueLowExtNC = Value
        End Set
    End Property

    Private pValueHighExtNC As String
    ''' <exclude />
    Public Property ValueHighExtNC() As String Implements ISelFullSelectedValue.ValueHighExtNC
        Get
            Return pValueHighExtNC
        End Get
        Set(ByVal Value As String)
            pValueHighExtNC = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored only. Nothing in this class chooses between the NC and non-NC fields based on this
    ''' flag.
    ''' </summary>
    Private pNonConcatenatedMode As Boolean

    ''' <exclude />
    Public Property IsNonConcatenatedMode() As Boolean Implements ISelFullSelectedValue.IsNonConcatenatedMode
        Get
            Return pNonConcatenatedMode
        End Get
        Set(ByVal Value As Boolean)
            pNonConcatenatedMode = Value
        End Set
    End Property
#End Region

End Class
