' Stand-in for the remote reporting backend: keeps a small data set loaded from a data file (or
' given by the caller) and answers each call by computing its reply from that data. What callers
' save is kept in memory while connected. Not a rebuilt server. The commands are answered in the
' other SelectorBackend*.vb files; this file holds the data, the request parser and the dispatch.
'
' Data file: a DataSet XML document (root BACKEND) with these tables, every column a string:
'   SERVER         VERSION (release and support package, e.g. 70118)
'   CHARACTERISTIC IOBJNM, TEXT, IOBJTP, CHABASNM, DATATP, LOWERCASE, IS_COMPOUND, HIETABFL,
'                  HIEVERFL, HIENMTFL, HIENDTFL, HIETJOINFL, F4DEFAULT, F4QUERYEXEC, CHAPRSNT,
'                  SELOPTS (operators, blank separated), READ_MODES (M D Q A P, blank
'                  separated), ATTRIBUTES (attribute characteristics, blank separated),
'                  COMPOUNDS (compounding characteristics, blank separated)
'   VALUE          IOBJNM, KEY (internal), EXT (external), TXTSH, TXTMD, TXTLG
'   ATTRVALUE      IOBJNM, KEY, ATTRINM, VALUE (internal key of the attribute's value)
'   HIERARCHY      IOBJNM, HIENM, VERSION, HIEID, HIESID, SVER, DATETO, TXTLG, STARTLEVEL
'   NODE           HIENM, NODEKEY, RELATKEY, CHAVL, CHAVL_EXT, NIOBJNM, TXTLG
'   VARIABLE       IOBJNM, VNAM, VARUNIID, TEXT, VARTYPE (VALUE, HNODE, HIER, VERS, DATE),
'                  VPARSEL, VPROCTP, FLAGR, CONTEXT_FREE, VALUES (internal keys, blank separated)
Imports com.sap.bi.et.Communication.RZX0
Imports com.sap.bi.et.Communication.RSR_XLS_RFC

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend
        Private ReadOnly mData As DataSet
        ''' <summary>The messages of the last call, for rszxMessagesGet.</summary>
        Private ReadOnly mLastMessages As New List(Of RRX_MESG)

        Public Sub New(ByVal iDataFile As String)
            Me.New(ReadData(iDataFile))
        End Sub

        Public Sub New(ByVal iData As DataSet)
            mData = iData
        End Sub

        Private Shared Function ReadData(ByVal iDataFile As String) As DataSet
            Dim lData As New DataSet("BACKEND")
            lData.ReadXml(iDataFile)
            Return lData
        End Function

        Public ReadOnly Property ServerVersion As String
            Get
                Dim lServer As DataRow() = Rows("SERVER")
                If lServer.Length = 0 Then Return ""
                Return Field(lServer(0), "VERSION")
            End Get
        End Property

        ''' <summary>The rows of a table whose named columns equal the given values (pairs).</summary>
        Friend Function Rows(ByVal iTable As String, ByVal ParamArray iColumnValues() As String) As DataRow()
            If Not mData.Tables.Contains(iTable) Then Return New DataRow() {}
            Return (From lRow As DataRow In mData.Tables(iTable).Rows
                    Where Enumerable.Range(0, iColumnValues.Length \ 2).All(Function(i) Field(lRow, iColumnValues(2 * i)) = iColumnValues(2 * i + 1))).ToArray()
        End Function

        ''' <summary>A column's value; "" when the column or value is missing.</summary>
        Friend Shared Function Field(ByVal iRow As DataRow, ByVal iColumn As String) As String
            If iRow Is Nothing OrElse Not iRow.Table.Columns.Contains(iColumn) OrElse iRow.IsNull(iColumn) Then Return ""
            Return CStr(iRow(iColumn))
        End Function

        ''' <summary>A blank separated list column.</summary>
        Friend Shared Function List(ByVal iRow As DataRow, ByVal iColumn As String) As String()
            Return Field(iRow, iColumn).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        ''' <summary>The characteristic's row; an unknown one is an error of the call.</summary>
        Friend Function Characteristic(ByVal iName As String) As DataRow
            Dim lRows As DataRow() = Rows("CHARACTERISTIC", "IOBJNM", iName)
            If lRows.Length = 0 Then Throw New BackendError("Characteristic " & iName & " does not exist")
            Return lRows(0)
        End Function

        ''' <summary>A call's failure: its text goes to the message table.</summary>
        Friend Class BackendError
            Inherits Exception

            Public Sub New(ByVal iText As String)
                MyBase.New(iText)
            End Sub
        End Class

        ''' <summary>RSR_NET_INTERFACE: answers one selector request.</summary>
        Public Function NetInterface(ByVal iInput As String, ByVal etMessages As BICS_PROV_T_MESSAGE) As String
            mLastMessages.Clear()
            Try
                Dim lRequest As New Request(iInput, SupportsEscaping())
                If lRequest.Value("APPLICATION") <> "SELECTOR" Then Throw New BackendError("Application " & lRequest.Value("APPLICATION") & " is not known")
                Dim lReply As XElement = Dispatch(lRequest)
                If lReply Is Nothing Then Return ""
                Return lReply.ToString(SaveOptions.DisableFormatting)
            Catch ex As BackendError
                AddMessage(etMessages, "E", ex.Message)
                Throw New BExRfcException(ex.Message)
            End Try
        End Function

        Private Function SupportsEscaping() As Boolean
            Return CommunicationFactory.SAPConnection.CheckServerVersion("70016", "70116")
        End Function

        Private Sub AddMessage(ByVal etMessages As BICS_PROV_T_MESSAGE, ByVal iType As String, ByVal iText As String)
            If etMessages IsNot Nothing Then etMessages.Add(New BICS_PROV_S_MESSAGE With {.MSGID = "SELECTOR", .MSGNO = "001", .MSGTY = iType, .TEXT = iText})
            mLastMessages.Add(New RRX_MESG With {.ARBGB = "SELECTOR", .TXTNR = "001", .MSGTY = iType, .TEXT = iText})
        End Sub

        ''' <summary>
        ''' Answers CMD. Each command is answered by a function in one of the SelectorBackend*.vb
        ''' files; Save and Delete commands answer Nothing (no reply text).
        ''' </summary>
        Private Function Dispatch(ByVal iRequest As Request) As XElement
            Dim lCommand As String = iRequest.Value("CMD")
            Select Case lCommand
                Case "GET_META_DATA"
                    Return AnswerGetMetaData(iRequest)
                Case "GET_VALUE_STRUCTURE"
                    Return AnswerGetValueStructure(iRequest)
                Case "GET_VALUES"
                    Return AnswerGetValues(iRequest)
                Case "FETCH"
                    Return AnswerFetch(iRequest)
                Case "GET_HIERARCHIES"
                    Return AnswerGetHierarchies(iRequest)
                Case "GET_INITIAL_NODES"
                    Return AnswerGetInitialNodes(iRequest)
                Case "GET_CHILD_NODES"
                    Return AnswerGetChildNodes(iRequest)
                Case "GET_HIER_SEARCH_NODES"
                    Return AnswerGetHierSearchNodes(iRequest)
                Case "GET_VALUES_FOR_TEMP_HIER"
                    Return AnswerGetValuesForTempHier(iRequest)
                Case "GET_FAVOURITES"
                    Return AnswerGetFavourites(iRequest)
                Case "SAVE_FAVOURITES"
                    Return AnswerSaveFavourites(iRequest)
                Case "DELETE_FAVOURITES"
                    Return AnswerDeleteFavourites(iRequest)
                Case "GET_HISTORY"
                    Return AnswerGetHistory(iRequest)
                Case "SAVE_HISTORY"
                    Return AnswerSaveHistory(iRequest)
                Case "GET_USER_SETTINGS"
                    Return AnswerGetUserSettings(iRequest)
                Case "SAVE_USER_SETTINGS"
                    Return AnswerSaveUserSettings(iRequest)
                Case "GET_VALUE_FOR_VARIABLES"
                    Return AnswerGetValueForVariables(iRequest)
                Case "VALIDATE_VALUE_STRING"
                    Return AnswerValidateValueString(iRequest)
                Case "VALIDATE_HIER_NODES"
                    Return AnswerValidateHierNodes(iRequest)
                Case "VALIDATE_FLAT_VALUES"
                    Return AnswerValidateFlatValues(iRequest)
                Case Else
                    Throw New BackendError("Command " & lCommand & " is not known")
            End Select
        End Function

        ''' <summary>rszxMessagesGet: the messages of the last failing call.</summary>
        Public Sub MessagesGet(ByVal iCount As String, ByRef etMessages As RRX_MESGTable, ByRef eSubRc As Integer)
            etMessages = New RRX_MESGTable
            etMessages.AddRange(mLastMessages)
            eSubRc = 0
        End Sub

        ''' <summary>Runs an RZX0 function: a BackendError becomes eSubRc 1 and a message.</summary>
        Private Sub RunFunction(ByVal iFunction As Action, ByRef eSubRc As Integer)
            mLastMessages.Clear()
            Try
                iFunction()
                eSubRc = 0
            Catch ex As BackendError
                AddMessage(Nothing, "E", ex.Message)
                eSubRc = 1
            End Try
        End Sub
    End Class

    ''' <summary>A request text written by BExParameter.ToString, read back.</summary>
    Public Class Request
        Private ReadOnly mValues As New Dictionary(Of String, String)
        Private ReadOnly mCounts As New Dictionary(Of String, Integer)

        Public Sub New(ByVal iInput As String, ByVal iUnquote As Boolean)
            For Each lElement As XElement In XElement.Parse(iInput).Elements("P")
                Dim lName As String = CStr(lElement.Attribute("N"))
                Dim lIndex As Integer = CInt(CStr(lElement.Attribute("I")))
                Dim lValue As String = CStr(lElement.Attribute("V"))
                If iUnquote AndAlso lValue IsNot Nothing AndAlso lValue.Length >= 2 AndAlso lValue.StartsWith("""") AndAlso lValue.EndsWith("""") Then
                    lValue = lValue.Substring(1, lValue.Length - 2)
                End If
                mValues(lName & "#" & lIndex) = lValue
                If lIndex > Count(lName) Then mCounts(lName) = lIndex
            Next
        End Sub

        ''' <summary>A plain value; "" when absent or Nothing.</summary>
        Public Function Value(ByVal iName As String) As String
            Return Value(iName, 0)
        End Function

        ''' <summary>An indexed value (index from 1); "" when absent or Nothing.</summary>
        Public Function Value(ByVal iName As String, ByVal iIndex As Integer) As String
            Dim lValue As String = Nothing
            If mValues.TryGetValue(iName & "#" & iIndex, lValue) AndAlso lValue IsNot Nothing Then Return lValue
            Return ""
        End Function

        Public Function Has(ByVal iName As String) As Boolean
            Return mValues.ContainsKey(iName & "#0")
        End Function

        ''' <summary>The highest index sent with the name.</summary>
        Public Function Count(ByVal iName As String) As Integer
            Dim lCount As Integer
            mCounts.TryGetValue(iName, lCount)
            Return lCount
        End Function
    End Class

End Namespace
