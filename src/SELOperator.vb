''' <summary>
''' Pairs an SELTOperatorType with English display text that the constructor sets once. A type it
''' does not know is shown as "Equal To", and DisplayText can later be changed without touching
''' OperatorType. The shared GetSelOptOperatorType maps the same types to the two-letter option
''' codes BT, CP, EQ, GE, GT, LE and LT. Unlike the constructor, it has no fallback: any other value
''' gives Nothing rather than "EQ". Callers that build selection options from it must therefore
''' handle a Nothing result themselves.
''' </summary>
Public Class SelOperator

    Public Property DisplayText As String
    Public Property OperatorType As SELTOperatorType

    Public Sub New(ByVal iOpType As SELTOperatorType)
        OperatorType = iOpType
        Select Case iOpType
            Case SELTOperatorType.Between
                DisplayText = "Between"
            Case SELTOperatorType.ContainsPattern
                DisplayText = "Contains Pattern"
            Case SELTOperatorType.Equal
                DisplayText = "Equal To"
            Case SELTOperatorType.GreaterEqual
                DisplayText = "Greater Than or Equal To"
            Case SELTOperatorType.GreaterThan
                DisplayText = "Greater Than"
            Case SELTOperatorType.LessEqual
                DisplayText = "Less Than or Equal To"
            Case SELTOperatorType.LessThan
                DisplayText = "Less Than"
            Case Else
                DisplayText = "Equal To"
        End Select
    End Sub

    '*
    '* Converts an SELTOperatorType into a string compatible with SELOpt Value COption
    '* @param iOpType  The SELTOperatorType
    '* @return         The corresponding string value
    '* @exception      none
    Public Shared Function GetSelOptOperatorType(ByVal iOpType As SELTOperatorType) As String
        If iOpType = SELTOperatorType.Between Then
            Return "BT"
        ElseIf iOpType = SELTOperatorType.ContainsPattern Then
            Return "CP"
        ElseIf iOpType = SELTOperatorType.Equal Then
            Return "EQ"
        ElseIf iOpType = SELTOperatorType.GreaterEqual Then
            Return "GE"
        ElseIf iOpType = SELTOperatorType.GreaterThan Then
            Return "GT"
        ElseIf iOpType = SELTOperatorType.LessEqual Then
            Return "LE"
        ElseIf iOpType = SELTOperatorType.LessThan Then
            Return "LT"
        End If
        Return Nothing
    End Function

End Class
