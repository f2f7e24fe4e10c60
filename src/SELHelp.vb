' Supplies documentation URLs for the selector form, settings form, search view and general
' filter. Each function asks BExURLServices for the URL of its own BExTopic while
' CommunicationFactory reports a connection. Otherwise it returns an empty string.
Imports com.sap.bi.et.Communication

Public NotInheritable Class SELHelp

  ' Private Constructor because this class had been designed as a
  ' container for static functions.
  Private Sub New()

  End Sub

  Public Shared Function GetHelpForSelectorForm() As String
    Dim lURL As String
    ' The four functions share this pattern and differ only in the topic passed, so a new help
    ' entry would follow the same connected check.
    If CommunicationFactory.Connected Then
      lURL = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.eOpenInterface)
    Else
      lURL = ""
    End If
    Return lURL
  End Function

  Public Shared Function GetHelpForSettingsForm() As String
    Dim lURL As String
    If CommunicationFactory.Connected Then
      lURL = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.eOpenInterfaceSettings)
    Else
      lURL = ""
    End If
    Return lURL
  End Function

  Public Shared Function GetHelpForSearchView() As String
    Dim lURL As String
    If CommunicationFactory.Connected Then
      lURL = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.eOpenInterfaceSearch)
    Else
      lURL = ""
    End If
    Return lURL
  End Function

  Public Shared Function GetHelpForGeneralSelector() As String
    Dim lURL As String
    If CommunicationFactory.Connected Then
      lURL = BExURLServices.GetDocuUrl(BExURLServices.BExTopic.eOpenFilter)
    Else
      lURL = ""
    End If
    Return lURL
  End Function


End Class
