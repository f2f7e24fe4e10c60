' Shows messages to the user and writes errors to the trace output. ShowInformation, ShowError and
' ShowWarning each wrap one text in a single-entry BExMessages collection of the matching type.
' They then pass it to BExMessageGlobal.BExMsgBox under a title from SELTexts. The error and
' warning variants first build a long text from an optional message class and number. LogError
' writes one trace line, while LogWarning and LogInfo produce no output.
Imports com.sap.bi.et.common.BExMsg
Imports com.sap.bi.et.Communication
Imports System.Windows.Forms

'Class used by BexSelector for Messages handling
Public Class SELErrorHandler

  Private Const EXTRA_STRING As String = "The following values are not present in masterdata :"
  Private Const EMPTY_STRING As String = ""

  Public Shared Sub LogError(ByVal iClassName As String, ByVal iMethodName As String, ByVal iMessage As String)
    ' For class Grid, method Load and message x, the line reads "BexSelector.Grid.Load ->
    ' Exception x".
    Trace.WriteLine("BexSelector." + iClassName + "." + iMethodName + " -> Exception " + iMessage)
  End Sub

    Public Shared Sub LogWarning(ByVal iClassName As String, ByVal iMethodName As String, ByVal iMessage As String)
  End Sub

  Public Shared Sub LogInfo(ByVal iClassName As String, ByVal iMethodName As String, ByVal iMessage As String)
  End Sub

  Public Shared Sub ShowInformation(ByVal iInfo As String)

    Dim lInfo As IBExMessage
    lInfo = New BExMessage(BExMessageType.Information, iInfo)
    Dim lInfos As BExMessages = New BExMessages
    lInfos.Append(lInfo)
    BExMessageGlobal.BExMsgBox(lInfos, SELTexts.OccurredInformation)
  End Sub

  Public Shared Sub ShowError(ByVal iError As String, Optional ByVal iSelMessageClass As String = "", Optional ByVal iSelMessageNumber As String = "")
    Dim lLongText As String
    ' The full message stays the short text, but the lone substitution parameter has the
    ' masterdata prefix removed, so only the listed values are substituted.
    lLongText = BExTextPool.BWMessageLongText(iSelMessageClass, iSelMessageNumber, iError, New String() {iError.Replace(EXTRA_STRING, "")})
    Dim lError As IBExMessage = New BExMessage(BExMessageType.Error, iError, lLongText)
    Dim lErrors As BExMessages = New BExMessages
    lErrors.Append(lError)
    BExMessageGlobal.BExMsgBox(lErrors, SELTexts.CorrectErrors)
  End Sub

  Public Shared Sub ShowWarning(ByVal iWarning As String, Optional ByVal iSelMessageClass As String = "", Optional ByVal iSelMessageNumber As String = "")
    'NOTE: if you use the same method with parameters, please test to send empty parameters "" instead of "Nothing"   
    Dim lLongText As String
    lLongText = BExTextPool.BWMessageLongText(iSelMessageClass, iSelMessageNumber, iWarning, New String() {iWarning.Replace(EXTRA_STRING, "")})
    Dim lWarning As IBExMessage = New BExMessage(BExMessageType.Warning, iWarning, lLongText)
    Dim lWarnings As BExMessages = New BExMessages
    lWarnings.Append(lWarning)
    BExMessageGlobal.BExMsgBox(lWarnings, SELTexts.OccurredWarnings)
  End Sub

  End Class
