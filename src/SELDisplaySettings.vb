''' <summary>
''' Holds a selector's display options and converts the start mode between the SELTStartMode enum
''' and a one-letter code. GetBackEndStartMode turns Favourites, History, Olap and Restrictions into
''' "F", "H", "O" and "R", and Default into an empty string. SetFrontEndStartMode reverses this, and
''' any other text, including empty, becomes Default, so the two calls round-trip.
''' </summary>
Friend Class SelDisplaySettings

    Public Property FirstNValues As Integer
    Public Property OnlyAuthorizedValues As Boolean
    Friend Property StartMode As SELTStartMode
    Public Property ShowTechnicalNames As Boolean
    Public Property StartLevel As Integer = 3

    Public Function GetBackEndStartMode() As String
        Select Case StartMode
            Case SELTStartMode.Default
                Return ""
            Case SELTStartMode.Favourites
                Return "F"
            Case SELTStartMode.History
                Return "H"
            Case SELTStartMode.Olap
                Return "O"
            Case SELTStartMode.Restrictions
                Return "R"
            Case Else
                Return ""
        End Select
    End Function

    Public Sub SetFrontEndStartMode(ByVal iStartMode As String)
        Select Case iStartMode
            Case "F"
                StartMode = SELTStartMode.Favourites
            Case "H"
                StartMode = SELTStartMode.History
            Case "O"
                StartMode = SELTStartMode.Olap
            Case "R"
                StartMode = SELTStartMode.Restrictions
            Case Else
                StartMode = SELTStartMode.Default
        End Select
    End Sub

End Class
