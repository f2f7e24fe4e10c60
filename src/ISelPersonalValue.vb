''' <summary>
''' Saved favourite or history entry: operator, sign, and low and high bounds. Each bound is kept in
''' internal, non-concatenated, text and external forms and has its own SELTPersValFlag. ValueSetId
''' and ValueSetText group entries, Children allows nesting, and FlatValue links a plain selection
''' value.
''' </summary>
Public Interface ISelPersonalValue
    ReadOnly Property Key As String
    Property ObjName As String
    Property [Operator] As SELTOperatorType
    Property Sign As SELTSignType
    Property LowFlag As SELTPersValFlag
    Property HighFlag As SELTPersValFlag
    Property LowValue As String
    Property LowValueNC As String
    Property LowText As String
    Property LowExternalValue As String
    Property LowExternalValueNC As String
    Property HighValue As String
    Property HighValueNC As String
    Property HighText As String
    Property HighExternalValue As String
    Property HighExternalValueNC As String
    Property DisplayText As String
    Property TechName As String
    Property UID As String
    Property HierarchyName As String
    Property NodeIObjName As String
    Property ValueSetId As String
    Property ValueSetText As String
    Property PresentationFormat As SELTPresFormat
    Property Children As ISelPersonalValues
    Property HierVersion As String
    Property FlatValue As ISelSelectionValue
End Interface
