' Stand-in for the outside communication assembly (namespace ...Communication): the connection
' factory, the server connection, the text pool, documentation links, XML file services and the
' backend's exception. The connection hands every call to SelectorBackend (SelectorBackend*.vb),
' the stand-in for the remote reporting backend.

Namespace com.sap.bi.et.Communication

    Public NotInheritable Class CommunicationFactory
        Private Shared mBackend As SelectorBackend
        Private Shared ReadOnly mConnection As New SAPConnection

        Private Sub New()
        End Sub

        ''' <summary>Starts the backend stand-in on a data file and connects to it.</summary>
        Public Shared Sub Connect(ByVal iDataFile As String)
            mBackend = New SelectorBackend(iDataFile)
        End Sub

        Public Shared ReadOnly Property Connected As Boolean
            Get
                Return mBackend IsNot Nothing
            End Get
        End Property

        Public Shared ReadOnly Property Backend As SelectorBackend
            Get
                Return mBackend
            End Get
        End Property

        Public Shared ReadOnly Property SAPConnection As SAPConnection
            Get
                Return mConnection
            End Get
        End Property

        Public Shared ReadOnly Property RZX0 As RZX0.RZX0Functions
            Get
                Return New RZX0.RZX0Functions(mBackend)
            End Get
        End Property

        Public Shared ReadOnly Property RSR_XLS_RFC As RSR_XLS_RFC.RSR_XLS_RFCFunctions
            Get
                Return New RSR_XLS_RFC.RSR_XLS_RFCFunctions(mBackend)
            End Get
        End Property

        Public Shared Sub LogOff()
            mBackend = Nothing
        End Sub
    End Class

    ''' <summary>The connection to the server; its version is the connected backend's.</summary>
    Public Class SAPConnection
        Public ReadOnly Property ServerVersion As String
            Get
                If CommunicationFactory.Connected Then Return CommunicationFactory.Backend.ServerVersion
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Versions are release (3 characters) and support package (2): True when the server's
        ''' release equals one code's release and its support package is at least that code's, or
        ''' when the server's release is above both codes' releases.
        ''' </summary>
        Public Function CheckServerVersion(ByVal iVersion1 As String, ByVal iVersion2 As String) As Boolean
            Dim lServer As String = ServerVersion
            If lServer.Length < 5 Then Return False
            For Each lCode As String In New String() {iVersion1, iVersion2}
                If lServer.Substring(0, 3) = lCode.Substring(0, 3) Then
                    Return String.CompareOrdinal(lServer.Substring(3), lCode.Substring(3)) >= 0
                End If
            Next
            Return String.CompareOrdinal(lServer.Substring(0, 3), iVersion1.Substring(0, 3)) > 0 AndAlso
                   String.CompareOrdinal(lServer.Substring(0, 3), iVersion2.Substring(0, 3)) > 0
        End Function
    End Class

    ''' <summary>No text pool is here: each text is the default the caller hands in.</summary>
    Public NotInheritable Class BExTextPool
        Public Shared Function BWTextReport(ByVal iArea As String, ByVal iNumber As String, ByVal iDefault As String, ByVal ParamArray iParameters() As String) As String
            Return iDefault
        End Function

        Public Shared Function R3Text(ByVal iId As String, ByVal iDefault As String) As String
            Return iDefault
        End Function

        ''' <summary>The message followed by its parameters.</summary>
        Public Shared Function BWMessageLongText(ByVal iClass As String, ByVal iNumber As String, ByVal iText As String, ByVal iParameters() As String) As String
            If iParameters Is Nothing OrElse iParameters.Length = 0 Then Return iText
            Return iText & " (" & String.Join(", ", iParameters) & ")"
        End Function
    End Class

    Public NotInheritable Class BExURLServices
        Public Enum BExTopic
            eOpenInterface
            eOpenInterfaceSettings
            eOpenInterfaceSearch
            eOpenFilter
        End Enum

        Public Shared Function GetDocuUrl(ByVal iTopic As BExTopic) As String
            Return "http://localhost/docu/" & iTopic.ToString() & ".htm"
        End Function
    End Class

    Public NotInheritable Class BExFileServices
        Public Shared Function ForceUTF8EncodingDeclarationinXML(ByVal iXml As String) As String
            If String.IsNullOrEmpty(iXml) Then Return iXml
            Dim lDeclaration As New Regex("^\s*<\?xml[^>]*\?>")
            Dim lMatch As Match = lDeclaration.Match(iXml)
            If Not lMatch.Success Then Return "<?xml version=""1.0"" encoding=""utf-8""?>" & iXml
            Dim lNew As String = Regex.Replace(lMatch.Value, "encoding\s*=\s*[""'][^""']*[""']", "encoding=""utf-8""")
            If lNew = lMatch.Value AndAlso Not lNew.Contains("encoding=") Then lNew = lNew.Replace("?>", " encoding=""utf-8""?>")
            Return lNew & iXml.Substring(lMatch.Length)
        End Function
    End Class

    Public Class BExRfcException
        Inherits Exception

        Public Sub New(ByVal iMessage As String)
            MyBase.New(iMessage)
        End Sub
    End Class

End Namespace

Namespace com.sap.bi.et.Communication.RSR_XLS_RFC

    Public Class BICS_PROV_S_MESSAGE
        Public MSGID, MSGNO, MSGTY, TEXT As String
    End Class

    Public Class BICS_PROV_T_MESSAGE
        Inherits List(Of BICS_PROV_S_MESSAGE)
    End Class

    ''' <summary>The function module proxy: hands the call to the backend.</summary>
    Public Class RSR_XLS_RFCFunctions
        Private ReadOnly mBackend As SelectorBackend

        Public Sub New(ByVal iBackend As SelectorBackend)
            mBackend = iBackend
        End Sub

        Public Sub RSR_NET_INTERFACE(ByVal iInput As String, ByRef eOutput As String, ByRef eRaw As Byte(), ByVal etMessages As BICS_PROV_T_MESSAGE, ByVal iContext As Object)
            eOutput = mBackend.NetInterface(iInput, etMessages)
        End Sub
    End Class

End Namespace
