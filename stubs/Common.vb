' Stand-in for the outside assembly of common services (namespace ...common and ...common.BExMsg):
' the request parameter list and the message classes the library calls. Messages are written to
' System.Diagnostics.Trace instead of a dialog, so that a run never waits on one.

Namespace com.sap.bi.et.common

    ''' <summary>
    ''' A request: named values, each plain (index 0) or indexed (1, 2, ...). A name and index added
    ''' again replace the earlier value. ToString gives the request text that the backend reads.
    ''' </summary>
    Public Class BExParameter
        Private ReadOnly mEntries As New List(Of String())

        Public Sub New()
        End Sub

        Public Sub Add(ByVal iName As String, ByVal iValue As String)
            Add(iName, 0, iValue)
        End Sub

        Public Overridable Sub Add(ByVal iName As String, ByVal iIndex As Integer, ByVal iValue As String)
            Dim lIndex As String = CStr(iIndex)
            For Each lEntry As String() In mEntries
                If lEntry(0) = iName AndAlso lEntry(1) = lIndex Then
                    lEntry(2) = iValue
                    Return
                End If
            Next
            mEntries.Add(New String() {iName, lIndex, iValue})
        End Sub

        ''' <summary>
        ''' XML text: PARAMETERS with one P element a value (attributes N name, I index; no V
        ''' attribute for a Nothing value).
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim lDoc As New XmlDocument
            Dim lRoot As XmlElement = lDoc.CreateElement("PARAMETERS")
            lDoc.AppendChild(lRoot)
            For Each lEntry As String() In mEntries
                Dim lElement As XmlElement = lDoc.CreateElement("P")
                lElement.SetAttribute("N", lEntry(0))
                lElement.SetAttribute("I", lEntry(1))
                If lEntry(2) IsNot Nothing Then lElement.SetAttribute("V", lEntry(2))
                lRoot.AppendChild(lElement)
            Next
            Return lDoc.OuterXml
        End Function
    End Class

End Namespace

Namespace com.sap.bi.et.common.BExMsg

    ''' <summary>Message types, compared by reference.</summary>
    Public NotInheritable Class BExMessageType
        Public Shared ReadOnly Information As New BExMessageType("I")
        Public Shared ReadOnly [Error] As New BExMessageType("E")
        Public Shared ReadOnly Warning As New BExMessageType("W")
        Public Shared ReadOnly XMessage As New BExMessageType("X")
        Public Shared ReadOnly Abort As New BExMessageType("A")
        Public ReadOnly Code As String

        Private Sub New(ByVal iCode As String)
            Code = iCode
        End Sub

        Public Shared Function FromCode(ByVal iCode As String) As BExMessageType
            For Each lType As BExMessageType In New BExMessageType() {Information, [Error], Warning, XMessage, Abort}
                If lType.Code = iCode Then Return lType
            Next
            Return Information
        End Function
    End Class

    Public Interface IBExMessage
        ReadOnly Property Number As String
        ReadOnly Property DomainID As String
        ReadOnly Property Type As BExMessageType
        ReadOnly Property Text As String
        ReadOnly Property LongText As String
    End Interface

    Public Class BExMessage
        Implements IBExMessage
        Private ReadOnly mType As BExMessageType
        Private ReadOnly mText, mLongText, mNumber, mDomainID As String

        Public Sub New(ByVal iType As BExMessageType, ByVal iText As String)
            Me.New(iType, iText, "")
        End Sub

        Public Sub New(ByVal iType As BExMessageType, ByVal iText As String, ByVal iLongText As String)
            Me.New(iType, iText, iLongText, "", "")
        End Sub

        Public Sub New(ByVal iType As BExMessageType, ByVal iText As String, ByVal iLongText As String, ByVal iNumber As String, ByVal iDomainID As String)
            mType = iType
            mText = iText
            mLongText = iLongText
            mNumber = iNumber
            mDomainID = iDomainID
        End Sub

        Public ReadOnly Property Number As String Implements IBExMessage.Number
            Get
                Return mNumber
            End Get
        End Property

        Public ReadOnly Property DomainID As String Implements IBExMessage.DomainID
            Get
                Return mDomainID
            End Get
        End Property

        Public ReadOnly Property Type As BExMessageType Implements IBExMessage.Type
            Get
                Return mType
            End Get
        End Property

        Public ReadOnly Property Text As String Implements IBExMessage.Text
            Get
                Return mText
            End Get
        End Property

        Public ReadOnly Property LongText As String Implements IBExMessage.LongText
            Get
                Return mLongText
            End Get
        End Property
    End Class

    Public Class BExMessages
        Implements IEnumerable
        Private ReadOnly mItems As New List(Of IBExMessage)

        Public Sub New()
        End Sub

        ''' <summary>The messages of a backend call's message table.</summary>
        Public Sub New(ByVal iMessages As com.sap.bi.et.Communication.RSR_XLS_RFC.BICS_PROV_T_MESSAGE, ByVal iWithAll As Boolean)
            If iMessages Is Nothing Then Return
            For Each lRow As com.sap.bi.et.Communication.RSR_XLS_RFC.BICS_PROV_S_MESSAGE In iMessages
                Append(New BExMessage(BExMessageType.FromCode(lRow.MSGTY), lRow.TEXT, "", lRow.MSGNO, lRow.MSGID))
            Next
        End Sub

        Public Sub Append(ByVal iMessage As IBExMessage)
            mItems.Add(iMessage)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mItems.GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class BExMessageGlobal
        Public Shared Sub BExMsgBox(ByVal iMessages As BExMessages, ByVal iTitle As String)
            Trace.WriteLine(iTitle)
            For Each lMessage As IBExMessage In iMessages
                Trace.WriteLine(lMessage.Type.Code & ": " & lMessage.Text & If(String.IsNullOrEmpty(lMessage.LongText), "", " - " & lMessage.LongText))
            Next
        End Sub

        Public Shared Sub BExMsgBox(ByVal iMessages As BExMessages, ByVal iTitle As String, ByVal iDetail As String, ByVal iOwner As Object, ByVal iAskContinue As Boolean, ByVal iHelp As String, ByRef eContinue As Boolean)
            BExMsgBox(iMessages, iTitle)
        End Sub
    End Class

End Namespace
