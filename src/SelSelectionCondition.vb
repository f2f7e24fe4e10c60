''' <exclude/>
Public Class SelSelectionCondition
    Inherits SelCollectionEntryBase
    Implements ISelSelectionCondition

#Region "overrides"
    Protected Overrides ReadOnly Property _Key() As String
        Get
            ' The key is the ToString text, so it changes whenever any of the five fields it joins
            ' changes; the setters below do not call OnKeyChanged.
            Return ToString()
        End Get
    End Property
#End Region

#Region "SelSelectionCondition"

    Private pHighValue As String
    ''' <exclude/>
    Public Property HighValue() As String Implements ISelSelectionCondition.HighValue
        Get
            Return pHighValue
        End Get
        Set(ByVal Value As String)
            pHighValue = Value
        End Set
    End Property

    Private pLowValue As String
    ''' <exclude/>
    Public Property LowValue() As String Implements ISelSelectionCondition.LowValue
        Get
            Return pLowValue
        End Get
        Set(ByVal Value As String)
            pLowValue = Value
        End Set
    End Property

    Private pObjName As String
    ''' <exclude/>
    Public Property ObjName() As String Implements ISelSelectionCondition.ObjName
        Get
            Return pObjName
        End Get
        Set(ByVal Value As String)
            pObjName = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the enum; its numeric value is what enters the key.
    ''' </summary>
    Private pOperator As SELTOperatorType
    ''' <exclude/>
    Public Property [Operator]() As SELTOperatorType Implements ISelSelectionCondition.Operator
        Get
            Return pOperator
        End Get
        Set(ByVal Value As SELTOperatorType)
            pOperator = Value
        End Set
    End Property

    Private pSign As SELTSignType
    ''' <exclude/>
    Public Property Sign() As SELTSignType Implements ISelSelectionCondition.Sign
        Get
            Return pSign
        End Get
        Set(ByVal Value As SELTSignType)
            pSign = Value
        End Set
    End Property

    ''' <summary>
    ''' PresentationFormat is not part of ToString, so two conditions that differ only in format get
    ''' the same key.
    ''' </summary>
    Private pFormat As SELTPresFormat
    ''' <exclude/>
    Public Property PresentationFormat() As SELTPresFormat Implements ISelSelectionCondition.PresentationFormat
        Get
            Return pFormat
        End Get
        Set(ByVal Value As SELTPresFormat)
            pFormat = Value
        End Set
    End Property

#End Region

    ''' <exclude/>
    Public Overrides Function ToString() As String
        ' Enum values are written as integers and fields are joined with a pipe. For example,
        ' ObjName X, Operator 1, Sign 0, LowValue A and HighValue B give X|1|0|A|B, and an unset
        ' string adds nothing between its pipes.
        Return pObjName & "|" & CInt(pOperator) & "|" & CInt(pSign) & "|" & pLowValue & "|" & pHighValue
    End Function

    ''' <exclude />
    Public ReadOnly Property Key As String Implements ISelCollectionEntry.Key, ISelSelectionCondition.Key
        Get
            ' Reads the overridden _Key, so both interface keys equal ToString.
            Return Me._Key
        End Get
    End Property

End Class
