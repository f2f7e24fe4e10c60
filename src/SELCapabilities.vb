''' <summary>
''' Reports server capabilities by asking the shared SAP connection whether its version passes
''' CheckServerVersion for a pair of version strings. Each check calls through to the connection
''' when it is asked and stores nothing.
''' </summary>
Public Class SELCapabilities
    Public Sub New()
        MyBase.New()
    End Sub
    Public Shared Function isEHP1() As Boolean
        Return Communication.CommunicationFactory.SAPConnection.CheckServerVersion("700ZZ", "70117")
    End Function
    Public Shared Function isParameterEscaping() As Boolean
        Return Communication.CommunicationFactory.SAPConnection.CheckServerVersion("70016", "70116")
    End Function
    Public Shared Function isSELDR() As Boolean
        '701.18+ supports new XML Schema
        '70118+ supports new XML Schema
        Return Communication.CommunicationFactory.SAPConnection.CheckServerVersion("70018", "70118")
    End Function

End Class
