''' <summary>
''' One filter condition: object name, typed operator and sign, low and high values, and a
''' presentation format.
''' </summary>
Public Interface ISelSelectionCondition
    ReadOnly Property Key As String
    Property ObjName As String
    Property [Operator] As SELTOperatorType
    Property Sign As SELTSignType
    Property LowValue As String
    Property HighValue As String
    Property PresentationFormat As SELTPresFormat
End Interface
