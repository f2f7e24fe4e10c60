''' <summary>
''' Long, medium and short texts plus a read-only DisplayText.
''' </summary>
Public Interface ISelTexts
    Property LongText As String
    Property MediumText As String
    Property ShortText As String
    ReadOnly Property DisplayText As String
End Interface
