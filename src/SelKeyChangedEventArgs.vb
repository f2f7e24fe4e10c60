''' <summary>
''' Carries a key before and after a change. Neither value is checked, so either may be Nothing.
''' </summary>
Public Class SelKeyChangedEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' OldKey
    ''' </summary>
    Public OldKey As String

    ''' <summary>
    ''' New Key
    ''' </summary>
    Public NewKey As String


    Public Sub New(ByVal iOldKey As String, ByVal iNewKey As String)
        OldKey = iOldKey
        NewKey = iNewKey
    End Sub

End Class
