''' <summary>
''' One selected condition: info object name, operator and sign, and low and high bounds in
''' internal, external and text form, all stored as strings.
''' </summary>
Public Interface ISelSelectedValue
    Property InfoObjectName As String
    Property ValueLowInt As String
    Property ValueHighInt As String
    Property ValueLowExt As String
    Property ValueHighExt As String
    Property ValueOperator As String
    Property ValueSign As String
    Property ValueLowText As String
    Property ValueHighText As String
End Interface
