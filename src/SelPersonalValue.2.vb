''' <exclude />
Public Class SelPersonalValue
    Inherits SelCollectionEntryBase
    Implements ISelPersonalValue

#Region "overrides"
    ''' <summary>
    ''' The key is rebuilt from the current property values on every read. No setter in this class
    ''' raises KeyChanged, so a collection holding this entry is not told when the key changes.
    ''' </summary>
    Protected Overrides ReadOnly Property _Key() As String
        Get
            Return SELConvert.ToPersonalValueKey(Me)
        End Get
    End Property
#End Region

#Region "Constructors"

    ''' <exclude />
    Friend Sub New()

        ' Children is a fresh collection from construction on, so it is not Nothing until someone
        ' assigns Nothing through the setter.
        pChildren = New SelPersonalValues("dummy")

    End Sub

#End Region

#Region "SelPersonalValue"

    ''' <summary>
    ''' High and low values are stored independently. Nothing here checks their order or requires
    ''' the high value to be set.
    ''' </summary>
    Private pHighValue As String
    ''' <exclude />
    Public Property HighValue() As String Implements ISelPersonalValue.HighValue
        Get
            Return pHighValue
        End Get
        Set(ByVal Value As String)
            pHighValue = Value
        End Set
    End Property

    Private pLowValue As String
    ''' <exclude />
    Public Property LowValue() As String Implements ISelPersonalValue.LowValue
        Get
            Return pLowValue
        End Get
        Set(ByVal Value As String)
            pLowValue = Value
        End Set
    End Property

    Private pHighValueNC As String
    ''' <exclude />
    Public Property HighValueNC() As String Implements ISelPersonalValue.HighValueNC
        Get
            Return pHighValueNC
        End Get
        Set(ByVal Value As String)
            pHighValueNC = Value
        End Set
    End Property

    Private pLowValueNC As String
    ''' <exclude />
    Public Property LowValueNC() As String Implements ISelPersonalValue.LowValueNC
        Get
            Return pLowValueNC
        End Get
        Set(ByVal Value As String)
            pLowValueNC = Value
        End Set
    End Property

    Private pObjName As String
    ''' <exclude />
    Public Property ObjName() As String Implements ISelPersonalValue.ObjName
        Get
            Return pObjName
        End Get
        Set(ByVal Value As String)
            pObjName = Value
        End Set
    End Property

    Private pOperator As SELTOperatorType
    ''' <exclude />
    Public Property [Operator]() As SELTOperatorType Implements ISelPersonalValue.Operator
        Get
            Return pOperator
        End Get
        Set(ByVal Value As SELTOperatorType)
            pOperator = Value
        End Set
    End Property

    Private pSign As SELTSignType
    ''' <exclude />
    Public Property Sign() As SELTSignType Implements ISelPersonalValue.Sign
        Get
            Return pSign
        End Get
        Set(ByVal Value As SELTSignType)
            pSign = Value
        End Set
    End Property

    Private pFormat As SELTPresFormat
    ''' <exclude />
    Public Property PresentationFormat() As SELTPresFormat Implements ISelPersonalValue.PresentationFormat
        Get
            Return pFormat
        End Get
        Set(ByVal Value As SELTPresFormat)
            pFormat = Value
        End Set
    End Property

    Private pUID As String
    ''' <exclude />
    Public Property UID() As String Implements ISelPersonalValue.UID
        Get
            Return pUID
        End Get
        Set(ByVal Value As String)
            pUID = Value
        End Set
    End Property

    ''' <exclude />
    Public ReadOnly Property Key() As String Implements ISelCollectionEntry.Key, ISelPersonalValue.Key
        Get
            ' Returns the same string as ToString, since both end in
            ' SELConvert.ToPersonalValueKey.
            Return Me._Key
        End Get
    End Property

    Private pHierName As String
    ''' <exclude />
    Public Property HierarchyName() As String Implements ISelPersonalValue.HierarchyName
        Get
            Return pHierName
        End Get
        Set(ByVal Value As String)
            pHierName = Value
        End Set
    End Property

    Private pHierVersion As String
    ''' <exclude />
    Public Property HierVersion() As String Implements ISelPersonalValue.HierVersion
        Get
            Return pHierVersion
        End Get
        Set(ByVal Value As String)
            pHierVersion = Value
        End Set
    End Property

    Private pNodeIObjName As String
    ''' <exclude />
    Public Property NodeIObjName() As String Implements ISelPersonalValue.NodeIObjName
        Get
            Return pNodeIObjName
        End Get
        Set(ByVal Value As String)
            pNodeIObjName = Value
        End Set
    End Property

    Private pDisplayText As String
    ''' <exclude />
    Public Property DisplayText() As String Implements ISelPersonalValue.DisplayText
        Get
            Return pDisplayText
        End Get
        Set(ByVal Value As String)
            pDisplayText = Value
        End Set
    End Property

    Private pTechName As String
    ''' <exclude />
    Public Property TechName() As String Implements ISelPersonalValue.TechName
        Get
            Return pTechName
        End Get
        Set(ByVal Value As String)
            pTechName = Value
        End Set
    End Property

    Private pHighFlag As SELTPersValFlag
    ''' <exclude />
    Public Property HighFlag() As SELTPersValFlag Implements ISelPersonalValue.HighFlag
        Get
            Return pHighFlag
        End Get
        Set(ByVal Value As SELTPersValFlag)
            pHighFlag = Value
        End Set
    End Property

    Private pLowFlag As SELTPersValFlag
    ''' <exclude />
    Public Property LowFlag() As SELTPersValFlag Implements ISelPersonalValue.LowFlag
        Get
            Return pLowFlag
        End Get
        Set(ByVal Value As SELTPersValFlag)
            pLowFlag = Value
        End Set
    End Property

    Private pValueSetId As String
    ''' <exclude />
    Public Property ValueSetId() As String Implements ISelPersonalValue.ValueSetId
        Get
            Return pValueSetId
        End Get
        Set(ByVal Value As String)
            pValueSetId = Value
        End Set
    End Property

    Private pValueSetText As String
    ''' <exclude />
    Public Property ValueSetText() As String Implements ISelPersonalValue.ValueSetText
        Get
            Return pValueSetText
        End Get
        Set(ByVal Value As String)
            pValueSetText = Value
        End Set
    End Property

    Private pChildren As ISelPersonalValues
    ''' <summary>
    ''' Friend, yet it implements an interface member, so code outside the assembly reaches Children
    ''' only through ISelPersonalValue.
    ''' </summary>
    Friend Property Children() As ISelPersonalValues Implements ISelPersonalValue.Children
        Get
            Return pChildren
        End Get
        Set(ByVal iValue As ISelPersonalValues)
            pChildren = iValue
        End Set
    End Property

    Private pHighExternalValue As String
    ''' <exclude />
    Public Property HighExternalValue() As String Implements ISelPersonalValue.HighExternalValue
        Get
            Return pHighExternalValue
        End Get
        Set(ByVal Value As String)
            pHighExternalValue = Value
        End Set
    End Property

    Private pLowExternalValue As String
    ''' <exclude />
    Public Property LowExternalValue() As String Implements ISelPersonalValue.LowExternalValue
        Get
            Return pLowExternalValue
        End Get
        Set(ByVal Value As String)
            pLowExternalValue = Value
        End Set
    End Property

    Private pHighExternalValueNC As String
    ''' <exclude />
    Public Property HighExternalValueNC() As String Implements ISelPersonalValue.HighExternalValueNC
        Get
            Return pHighExternalValueNC
        End Get
        Set(ByVal Value As String)
            pHighExternalValueNC = Value
        End Set
    End Property

    Private pLowExternalValueNC As String
    ''' <exclude />
    Public Property LowExternalValueNC() As String Implements ISelPersonalValue.LowExternalValueNC
        Get
            Return pLowExternalValueNC
        End Get
        Set(ByVal Value As String)
            pLowExternalValueNC = Value
        End Set
    End Property

    Private pHighText As String
    ''' <exclude />
    Public Property HighText() As String Implements ISelPersonalValue.HighText
        Get
            Return pHighText
        End Get
        Set(ByVal Value As String)
            pHighText = Value
        End Set
    End Property

    Private pLowText As String
    ''' <exclude />
    Public Property LowText() As String Implements ISelPersonalValue.LowText
        Get
            Return pLowText
        End Get
        Set(ByVal Value As String)
            pLowText = Value
        End Set
    End Property

    Private pFlatValue As ISelSelectionValue
    ''' <exclude />
    Public Property FlatValue() As ISelSelectionValue Implements ISelPersonalValue.FlatValue
        Get
            Return pFlatValue
        End Get
        Set(ByVal Value As ISelSelectionValue)
            ' The field is assigned before Value is dereferenced. Assigning Nothing therefore
            ' clears pFlatValue and then throws NullReferenceException on the next line.
            pFlatValue = Value
            ' DisplayText and TechName are copied once, not linked. Later changes to either side
            ' are not mirrored, and setting them directly afterwards makes them differ from
            ' FlatValue.
            DisplayText = Value.DisplayText
            TechName = Value.TechName
        End Set
    End Property


#End Region

    ''' <exclude />
    Public Overrides Function ToString() As String
        ' Kept identical to Key so the logged text matches the lookup key.
        Return SELConvert.ToPersonalValueKey(Me)
    End Function

End Class
