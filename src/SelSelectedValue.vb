Imports com.sap.bi.et.selector.xbase

''' <summary>
''' One picked filter value. It holds the sign, the operator and the low and high bounds in
''' internal, external, not-converted and text forms, plus hierarchy context. Its collection key is
''' computed by SELConvert.ToSelectedValueKey from the current state on every read.
''' </summary>
Partial Public Class SelSelectedValue
  Inherits SelCollectionEntryBase
  Implements ISelFullSelectedValue

#Region "Private Membervariables"
  ''' <summary>Key of the selected values object.</summary>
  Private pKey As String
  ''' <summary>Technical name of the parent object.</summary>
  Private pParentName As String
  ''' <summary>Upper end of selection range - external format.</summary>
  Private pValueHighExt As String
  ''' <summary>Lower end of selection range - external format.</summary>
  Private pValueLowExt As String
  ''' <summary>Selection operator.</summary>
  Private pOperator As String
  ''' <summary>Selection sign.</summary>
  Private pSign As String
  ''' <summary>Lower end of selection range - displayable format.</summary>
  Private pValueLowText As String
  ''' <summary>Upper end of selection range - displayable format.</summary>
  Private pValueHighText As String
  ''' <summary>Upper end of selection range - internal format.</summary>
  Private pValueHighInt As String
  ''' <summary>Lower end of selection range - internal format.</summary>
  Private pValueLowInt As String
  ''' <summary>Type of the date restriction.</summary>
  Private pHierDateToFlag As SELTLowHighFlag
  ''' <summary>Indicator describing the kind of high or low hierarchy name.</summary>
  Private pHierNameFlag As SELTLowHighFlag
  ''' <summary>Indicator describing the kind of hierarchy version.</summary>
  Private pHierVersionFlag As SELTLowHighFlag
  ''' <summary>Indicator describing the kind of high value.</summary>
  Private pHighFlag As SELTLowHighFlag
  ''' <summary>Indicator describing the kind of low value.</summary>
  Private pLowFlag As SELTLowHighFlag
  ''' <summary>Field is ignored, even if the corresponding flag specifies otherwise.</summary>
  Private pIgnoredAdd As String
  ''' <summary>Text of a hierarchy node.</summary>
  Private pHierText As String
  ''' <summary>Up to date of a hierarchy.</summary>
  Private pDateTo As String
  ''' <summary>Up to date of a hierarchy in external format.</summary>
  Private pDateToExt As String
  ''' <summary>Up to date of a hierarchy (name).</summary>
  Private pDateToText As String
  ''' <summary>Technical name of a hierarchy.</summary>
  Private pHierName As String
  ''' <summary>Technical name of a hierarchy in external format.</summary>
  Private pHierNameExt As String
  ''' <summary>Technical name of a hierarchy version.</summary>
  Private pHierVersion As String
  ''' <summary>Technical name of a hierarchy version in external format.</summary>
  Private pHierVersionExt As String
  ''' <summary>Technical name of the hierarchy version.</summary>
  Private pHierVersionText As String
  ''' <summary>Technical name of a hierarchy node.</summary>
  Private pNodeIObjName As String
  ''' <summary>Object for internal purposes.</summary>
  Private pTag As Object
  ''' <summary>Temp Hier Join Flag.</summary>
  Private pTempHierFlag As SELTLowHighFlag
  ''' <summary>Temp Hier Value.</summary>
  Private pTempHierValue As String
  ''' <summary>Lower end of selection range - internal not converted format.</summary>
  Private pValueLowIntNC As String
  ''' <summary>Upper end of selection range - internal not converted format.</summary>
  Private pValueHighIntNC As String
  ''' <summary>Lower end of selection range - external not converted format.</summary>
  Private pValueLowExtNC As String
  ''' <summary>Upper end of selection range - external not converted format.</summary>
  Private pValueHighExtNC As String
  ''' <summary>Only non-concatenated values should be used.</summary>
  Private pNonConcatenatedMode As Boolean

#End Region

#Region "Construction/ Destruction"
  ''' <summary>
  ''' Strings start as Nothing, every SELTLowHighFlag field starts at its zero value, and
  ''' IsNonConcatenatedMode starts as False.
  ''' </summary>
  Public Sub New()
  End Sub
#End Region

#Region "Public properties"

  ''' <summary>Technical name of the parent object.</summary>
  Friend Property InfoObjectName() As String Implements ISelFullSelectedValue.InfoObjectName
    Get
      ' The value properties are Friend on the class, so code outside the assembly reaches them
      ' only through ISelFullSelectedValue.
      Return pParentName
    End Get
    Set(ByVal iFilterObjectName As String)
      pParentName = iFilterObjectName
    End Set
  End Property


  ''' <summary>Upper end of selection range - external format.</summary>
  Friend Property ValueHighExt() As String Implements ISelFullSelectedValue.ValueHighExt
    Get
      Return pValueHighExt
    End Get
    Set(ByVal iValue As String)
      pValueHighExt = iValue
    End Set
  End Property

  ''' <summary>Lower end of selection range - external format.</summary>
  Friend Property ValueLowExt() As String Implements ISelFullSelectedValue.ValueLowExt
    Get
      Return pValueLowExt
    End Get
    Set(ByVal iFilterValueLowExt As String)
      pValueLowExt = iFilterValueLowExt
    End Set
  End Property

  ''' <summary>Selection operator.</summary>
  Friend Property ValueOperator() As String Implements ISelFullSelectedValue.ValueOperator
    Get
      Return pOperator
    End Get
    Set(ByVal iFilterValueOperator As String)
      pOperator = iFilterValueOperator
    End Set
  End Property

  ''' <summary>Selection sign.</summary>
  Friend Property ValueSign() As String Implements ISelFullSelectedValue.ValueSign
    Get
      Return pSign
    End Get
    Set(ByVal iValue As String)
      pSign = iValue
    End Set
  End Property

  ''' <summary>Lower end of selection range - displayable format.</summary>
  Friend Property ValueLowText() As String Implements ISelFullSelectedValue.ValueLowText
    Get
      Return pValueLowText
    End Get
    Set(ByVal iValue As String)
      pValueLowText = iValue
    End Set
  End Property

  ''' <summary>Upper end of selection range - displayable format.</summary>
  Friend Property ValueHighText() As String Implements ISelFullSelectedValue.ValueHighText
    Get
      Return pValueHighText
    End Get
    Set(ByVal iValue As String)
      pValueHighText = iValue
    End Set
  End Property

  ''' <summary>Upper end of selection range - internal format.</summary>
  Friend Property ValueHighInt() As String Implements ISelFullSelectedValue.ValueHighInt
    Get
      ' When this is Nothing on either side, SelSelectedValues.Equals does not compare the high
      ' bound at all.
      Return pValueHighInt
    End Get
    Set(ByVal iValue As String)
      pValueHighInt = iValue
    End Set
  End Property

  ''' <summary>Lower end of selection range - internal format.</summary>
  Friend Property ValueLowInt() As String Implements ISelFullSelectedValue.ValueLowInt
    Get
      ' The internal low value, sign and operator, together with HierName and the internal high
      ' value, are the only fields SelSelectedValues.Equals compares; other fields do not affect
      ' equality.
      Return pValueLowInt
    End Get
    Set(ByVal iValue As String)
      pValueLowInt = iValue
    End Set
  End Property


  ''' <summary>Type of the date restriction.</summary>
  Public Property HierDateToFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierDateToFlag
    Get
      Return pHierDateToFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pHierDateToFlag = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of high or low hierarchy name.</summary>
  Public Property HierNameFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierNameFlag
    Get
      Return pHierNameFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pHierNameFlag = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of hierarchy version.</summary>
  Public Property HierVersionFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HierVersionFlag
    Get
      Return pHierVersionFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pHierVersionFlag = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of high value.</summary>
  Public Property HighFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.HighFlag
    Get
      Return pHighFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pHighFlag = Value
    End Set
  End Property

  ''' <summary>Indicator describing the kind of low value.</summary>
  Public Property LowFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.LowFlag
    Get
      Return pLowFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pLowFlag = Value
    End Set
  End Property

  ''' <summary>Text of a hierarchy node.</summary>
  Public Property HierText() As String Implements ISelFullSelectedValue.HierText
    Get
      Return pHierText
    End Get
    Set(ByVal Value As String)
      pHierText = Value
    End Set
  End Property

  ''' <summary>Up to date of a hierarchy.</summary>
  Public Property HierDateTo() As String Implements ISelFullSelectedValue.HierDateTo
    Get
      Return pDateTo
    End Get
    Set(ByVal Value As String)
      pDateTo = Value
    End Set
  End Property

  ''' <summary>Up to date of a hierarchy in external format.</summary>
  Public Property HierDateToExt() As String Implements ISelFullSelectedValue.HierDateToExt
    Get
      Return pDateToExt
    End Get
    Set(ByVal Value As String)
      pDateToExt = Value
    End Set
  End Property

  ''' <summary>Up to date of a hierarchy (name).</summary>
  Public Property HierDateToText() As String Implements ISelFullSelectedValue.HierDateToText
    Get
      Return pDateToText
    End Get
    Set(ByVal Value As String)
      pDateToText = Value
    End Set
  End Property

  ''' <summary>Technical name of a hierarchy.</summary>
  Public Property HierName() As String Implements ISelFullSelectedValue.HierName
    Get
      Return pHierName
    End Get
    Set(ByVal Value As String)
      pHierName = Value
    End Set
  End Property

  ''' <summary>Technical name of a hierarchy in external format.</summary>
  Public Property HierNameExt() As String Implements ISelFullSelectedValue.HierNameExt
    Get
      Return pHierNameExt
    End Get
    Set(ByVal Value As String)
      pHierNameExt = Value
    End Set
  End Property

  ''' <summary>Technical name of a hierarchy version.</summary>
  Public Property HierVersion() As String Implements ISelFullSelectedValue.HierVersion
    Get
      Return pHierVersion
    End Get
    Set(ByVal Value As String)
      pHierVersion = Value
    End Set
  End Property

  ''' <summary>Technical name of a hierarchy version in external format.</summary>
  Public Property HierVersionExt() As String Implements ISelFullSelectedValue.HierVersionExt
    Get
      Return pHierVersionExt
    End Get
    Set(ByVal Value As String)
      pHierVersionExt = Value
    End Set
  End Property

  ''' <summary>Technical name of the hierarchy version.</summary>
  Public Property HierVersionText() As String Implements ISelFullSelectedValue.HierVersionText
    Get
      Return pHierVersionText
    End Get
    Set(ByVal Value As String)
      pHierVersionText = Value
    End Set
  End Property

  ''' <summary>Technical name of a hierarchy node.</summary>
  Public Property NodeIObjName() As String Implements ISelFullSelectedValue.NodeIObjName
    Get
      Return pNodeIObjName
    End Get
    Set(ByVal Value As String)
      pNodeIObjName = Value
    End Set
  End Property

  ''' <summary>Object for internal purposes.</summary>
  Friend Property Tag() As Object Implements ISelFullSelectedValue.Tag
    Get
      ' Opaque object carried with the value; nothing in this class reads it.
      Return pTag
    End Get
    Set(ByVal Value As Object)
      pTag = Value
    End Set
  End Property

  Public Property TempHierFlag() As SELTLowHighFlag Implements ISelFullSelectedValue.TempHierFlag
    Get
      Return pTempHierFlag
    End Get
    Set(ByVal Value As SELTLowHighFlag)
      pTempHierFlag = Value
    End Set
  End Property

  Public Property TempHierValue() As String Implements ISelFullSelectedValue.TempHierValue
    Get
      Return pTempHierValue
    End Get
    Set(ByVal Value As String)
      pTempHierValue = Value
    End Set
  End Property

  ''' <summary>Lower end of selection range - internal not converted format.</summary>
  Public Property ValueLowIntNC() As String Implements ISelFullSelectedValue.ValueLowIntNC
    Get
      Return pValueLowIntNC
    End Get
    Set(ByVal Value As String)
      pValueLowIntNC = Value
    End Set
  End Property

  ''' <summary>Upper end of selection range - internal not converted format.</summary>
  Public Property ValueHighIntNC() As String Implements ISelFullSelectedValue.ValueHighIntNC
    Get
      Return pValueHighIntNC
    End Get
    Set(ByVal Value As String)
      pValueHighIntNC = Value
    End Set
  End Property

  ''' <summary>Lower end of selection range - external not converted format.</summary>
  Public Property ValueLowExtNC() As String Implements ISelFullSelectedValue.ValueLowExtNC
    Get
      Return pValueLowExtNC
    End Get
    Set(ByVal Value As String)
      pValueLowExtNC = Value
    End Set
  End Property

  ''' <summary>Upper end of selection range - external not converted format.</summary>
  Public Property ValueHighExtNC() As String Implements ISelFullSelectedValue.ValueHighExtNC
    Get
      Return pValueHighExtNC
    End Get
    Set(ByVal Value As String)
      pValueHighExtNC = Value
    End Set
  End Property

  ''' <summary>Only non-concatenated values are used.</summary>
  Public Property IsNonConcatenatedMode() As Boolean Implements ISelFullSelectedValue.IsNonConcatenatedMode
    Get
      ' Only stored here; nothing in this class changes behaviour based on it.
      Return pNonConcatenatedMode
    End Get
    Set(ByVal value As Boolean)
      pNonConcatenatedMode = value
    End Set
  End Property

#End Region

#Region "Key implementation"

  Protected Overrides ReadOnly Property _Key() As String
    Get
      Return SELConvert.ToSelectedValueKey(Me)
    End Get
  End Property

#End Region

End Class
