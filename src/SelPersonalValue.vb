Imports com.sap.bi.et.selector.xbase

''' <summary>
''' A saved personal favourite: the range ends in converted, not-converted, external and text forms,
''' plus sign, operator, hierarchy context and optional child values.
''' </summary>
Public Class SelPersonalValue
  Inherits SelCollectionEntryBase
  Implements ISelPersonalValue

#Region "Member variables"
  ''' <summary>Upper end of selection range.</summary>
  Private pHighValue As String
  ''' <summary>Lower end of selection range.</summary>
  Private pLowValue As String
  ''' <summary>Upper end of selection range - not converted.</summary>
  Private pHighValueNC As String
  ''' <summary>Lower end of selection range - not converted.</summary>
  Private pLowValueNC As String
  ''' <summary>Name of an InfoObject.</summary>
  Private pObjName As String
  ''' <summary>Selection operator.</summary>
  Private pOperator As SELTOperatorType
  ''' <summary>Selection sign.</summary>
  Private pSign As SELTSignType
  ''' <summary>Full selection key.</summary>
  Private pFormat As SELTPresFormat
  ''' <summary>Technical key</summary>
  Private pUID As String
  ''' <summary>Name of the hierarchy</summary>
  Private pHierName As String
  ''' <summary>HierVersion</summary>
  Private pHierVersion As String
  ''' <summary>Name of the hierarchy node</summary>
  Private pNodeIObjName As String
  ''' <summary>Display Name of the personal favorite.</summary>
  Private pDisplayText As String
  ''' <summary>Name of the personal favorite.</summary>
  Private pTechName As String
  ''' <summary>Indicator describing the kind of high value.</summary>
  Private pHighFlag As SELTPersValFlag
  ''' <summary>Indicator describing the kind of low value.</summary>
  Private pLowFlag As SELTPersValFlag
  ''' <summary>Value set name.</summary>
  Private pValueSetId As String
  ''' <summary>Value set text.</summary>
  Private pValueSetText As String
  ''' <summary>List of personal value nodes.</summary>
  Private pChildren As ISelPersonalValues
  ''' <summary>Upper end of the external selection range.</summary>
  Private pHighExternalValue As String
  ''' <summary>Lower end of the external selection range.</summary>
  Private pLowExternalValue As String
  ''' <summary>Upper end of the external selection range - not converted.</summary>
  Private pHighExternalValueNC As String
  ''' <summary>Lower end of the external selection range - not converted.</summary>
  Private pLowExternalValueNC As String
  ''' <summary>Text of the upper end of the selection range.</summary>
  Private pHighText As String
  ''' <summary>Text of the lower end of the selection range.</summary>
  Private pLowText As String
  ''' <summary>explicit value in SelectionCondition where property apply, as there are cases in which higher and lower values are not available</summary>
  Private pFlatValue As ISelSelectionValue
#End Region

#Region "Construction/ Destruction"
  Friend Sub New()
    ' Children start as an empty collection, so the property returns Nothing only if Nothing is
    ' assigned.
    pChildren = New SelPersonalValues("dummy")
  End Sub
#End Region

#Region "Public Properties"
  ''' <summary>Upper end of selection range.</summary>
  Public Property HighValue() As String Implements ISelPersonalValue.HighValue
    Get
      Return pHighValue
    End Get
    Set(ByVal Value As String)
      pHighValue = Value
    End Set
  End Property

  ''' <summary>Lower end of selection range.</summary>
  Public Property LowValue() As String Implements ISelPersonalValue.LowValue
    Get
      Return pLowValue
    End Get
    Set(ByVal Value As String)
      pLowValue = Value
    End Set
  End Property

  ''' <summary>Upper end of selection range - not converted.</summary>
  Public Property HighValueNC() As String Implements ISelPersonalValue.HighValueNC
    Get
      Return pHighValueNC
    End Get
    Set(ByVal Value As String)
      pHighValueNC = Value
    End Set
  End Property

  ''' <summary>Lower end of selection range - not converted.</summary>
  Public Property LowValueNC() As String Implements ISelPersonalValue.LowValueNC
    Get
      Return pLowValueNC
    End Get
    Set(ByVal Value As String)
      pLowValueNC = Value
    End Set
  End Property

  ''' <summary>Name of an InfoObject.</summary>
  Public Property ObjName() As String Implements ISelPersonalValue.ObjName
    Get
      Return pObjName
    End Get
    Set(ByVal Value As String)
      pObjName = Value
    End Set
  End Property

  ''' <summary>Selection operator.</summary>
  Public Property [Operator]() As SELTOperatorType Implements ISelPersonalValue.Operator
    Get
      Return pOperator
    End Get
    Set(ByVal Value As SELTOperatorType)
      pOperator = Value
    End Set
  End Property


  ''' <summary>Selection sign.</summary>
  Public Property Sign() As SELTSignType Implements ISelPersonalValue.Sign
    Get
      Return pSign
    End Get
    Set(ByVal Value As SELTSignType)
      pSign = Value
    End Set
  End Property

  ''' <summary>Full selection key.</summary>
  Public Property PresentationFormat() As SELTPresFormat Implements ISelPersonalValue.PresentationFormat
    Get
      Return pFormat
    End Get
    Set(ByVal Value As SELTPresFormat)
      pFormat = Value
    End Set
  End Property

  ''' <summary>Technical key</summary>
  Public Property UID() As String Implements ISelPersonalValue.UID
    Get
      Return pUID
    End Get
    Set(ByVal Value As String)
      pUID = Value
    End Set
  End Property

  Public Overloads ReadOnly Property Key() As String Implements ISelPersonalValue.Key
    Get
      ' Exposes the computed key, so it changes whenever the fields used by the key conversion
      ' change.
      Return _Key
    End Get
  End Property

  ''' <summary>Name of the hierarchy</summary>
  Public Property HierarchyName() As String Implements ISelPersonalValue.HierarchyName
    Get
      Return pHierName
    End Get
    Set(ByVal Value As String)
      pHierName = Value
    End Set
  End Property

  ''' <summary>HierVersion</summary>
  Public Property HierVersion() As String Implements ISelPersonalValue.HierVersion
    Get
      Return pHierVersion
    End Get
    Set(ByVal Value As String)
      pHierVersion = Value
    End Set
  End Property

  ''' <summary>Name of the hierarchy node</summary>
  Public Property NodeIObjName() As String Implements ISelPersonalValue.NodeIObjName
    Get
      Return pNodeIObjName
    End Get
    Set(ByVal Value As String)
      pNodeIObjName = Value
    End Set
  End Property

  ''' <summary>Display name of the personal favorite.</summary>
  Public Property DisplayText() As String Implements ISelPersonalValue.DisplayText
    Get
      Return pDisplayText
    End Get
    Set(ByVal Value As String)
      pDisplayText = Value
    End Set
  End Property

  ''' <summary>Name of the personal favorite.</summary>
  Public Property TechName() As String Implements ISelPersonalValue.TechName
    Get
      Return pTechName
    End Get
    Set(ByVal Value As String)
      pTechName = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of high value.</summary>
  Public Property HighFlag() As SELTPersValFlag Implements ISelPersonalValue.HighFlag
    Get
      Return pHighFlag
    End Get
    Set(ByVal Value As SELTPersValFlag)
      pHighFlag = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of low value.</summary>
  Public Property LowFlag() As SELTPersValFlag Implements ISelPersonalValue.LowFlag
    Get
      Return pLowFlag
    End Get
    Set(ByVal Value As SELTPersValFlag)
      pLowFlag = Value
    End Set
  End Property

  ''' <summary>Value set name.</summary>
  Public Property ValueSetId() As String Implements ISelPersonalValue.ValueSetId
    Get
      Return pValueSetId
    End Get
    Set(ByVal Value As String)
      pValueSetId = Value
    End Set
  End Property

  ''' <summary>Value set text.</summary>
  Public Property ValueSetText() As String Implements ISelPersonalValue.ValueSetText
    Get
      Return pValueSetText
    End Get
    Set(ByVal Value As String)
      pValueSetText = Value
    End Set
  End Property

  ''' <summary>List of personal value nodes.</summary>
  Friend Property Children() As ISelPersonalValues Implements ISelPersonalValue.Children
    Get
      Return pChildren
    End Get
    Set(ByVal iValue As ISelPersonalValues)
      pChildren = iValue
    End Set
  End Property

  ''' <summary>Upper end of the external selection range.</summary>
  Public Property HighExternalValue() As String Implements ISelPersonalValue.HighExternalValue
    Get
      Return pHighExternalValue
    End Get
    Set(ByVal Value As String)
      pHighExternalValue = Value
    End Set
  End Property

  ''' <summary>Lower end of the external selection range.</summary>
  Public Property LowExternalValue() As String Implements ISelPersonalValue.LowExternalValue
    Get
      Return pLowExternalValue
    End Get
    Set(ByVal Value As String)
      pLowExternalValue = Value
    End Set
  End Property

  ''' <summary>Upper end of the external selection range - not converted.</summary>
  Public Property HighExternalValueNC() As String Implements ISelPersonalValue.HighExternalValueNC
    Get
      Return pHighExternalValueNC
    End Get
    Set(ByVal Value As String)
      pHighExternalValueNC = Value
    End Set
  End Property

  ''' <summary>Lower end of the external selection range - not converted.</summary>
  Public Property LowExternalValueNC() As String Implements ISelPersonalValue.LowExternalValueNC
    Get
      Return pLowExternalValueNC
    End Get
    Set(ByVal Value As String)
      pLowExternalValueNC = Value
    End Set
  End Property

  ''' <summary>Text of the upper end of the selection range.</summary>
  Public Property HighText() As String Implements ISelPersonalValue.HighText
    Get
      Return pHighText
    End Get
    Set(ByVal Value As String)
      pHighText = Value
    End Set
  End Property

  ''' <summary>Text of the lower end of the selection range.</summary>
  Public Property LowText() As String Implements ISelPersonalValue.LowText
    Get
      Return pLowText
    End Get
    Set(ByVal Value As String)
      pLowText = Value
    End Set
  End Property

  ''' <summary>
  '''   Explicit value in SelectionCondition where property applies, as there are cases in which
  '''   higher and lower values are not available
  ''' </summary>
  Public Property FlatValue() As ISelSelectionValue Implements ISelPersonalValue.FlatValue
    Get
      Return pFlatValue
    End Get
    Set(ByVal value As ISelSelectionValue)
      ' The value must not be Nothing: it is stored before its texts are read, so Nothing is kept
      ' and then NullReferenceException is thrown.
      pFlatValue = value
      'DisplayText handled as personalized property only!
      DisplayText = value.DisplayText
      'tech name still version depending on selector client
      TechName = value.TechName
    End Set
  End Property

#End Region

#Region "Key implementation"
  Protected Overrides ReadOnly Property _Key() As String
    Get
      ' The key is computed by SELConvert.ToPersonalValueKey from the current field values on
      ' every read; it is not cached.
      Return SELConvert.ToPersonalValueKey(Me)
    End Get
  End Property
#End Region

  ''' <summary>Returns a string representation of this personal value.</summary>
  ''' <returns>String representation of this personal value</returns>
  Public Overrides Function ToString() As String
    ' Returns the same string as Key, so the displayed form and the collection key always agree.
    Return SELConvert.ToPersonalValueKey(Me)
  End Function

End Class
