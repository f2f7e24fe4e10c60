' Stand-in for the remote reporting backend: answers meta data, value structure, values and fetch.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from). A compound's value
' of a characteristic value is kept like an attribute's, in ATTRVALUE.

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        ''' <summary>Per characteristic, the rows of the last GET_VALUES; FETCH pages through them.</summary>
        Private ReadOnly mLastValues As New Dictionary(Of String, List(Of XElement))

        Private Shared ReadOnly mReadModeTexts As New Dictionary(Of String, String) From {
            {"M", "Master data"}, {"D", "Dimension"}, {"Q", "Query"}, {"A", "Attributes"}, {"P", "Planning"}}

        ''' <summary>The text flags of a request and the text column each one asks for.</summary>
        Private Shared ReadOnly mTextFlags As String(,) = {{"LONG_TEXT", "TXTLG"}, {"MEDIUM_TEXT", "TXTMD"}, {"SHORT_TEXT", "TXTSH"}}

        ''' <summary>
        ''' GET_META_DATA: one T_META_DATA row for the characteristic (IOBJ), each attribute (ATTR)
        ''' and each compound (COMP), its read modes and its other metadata.
        ''' </summary>
        Private Function AnswerGetMetaData(ByVal iRequest As Request) As XElement
            Dim lChar As DataRow = Characteristic(iRequest.Value("IOBJNM"))
            Dim lRows As New List(Of XElement) From {MetaDataRow(lChar, "IOBJ")}
            lRows.AddRange(List(lChar, "ATTRIBUTES").Select(Function(iName) MetaDataRow(Characteristic(iName), "ATTR")))
            lRows.AddRange(List(lChar, "COMPOUNDS").Select(Function(iName) MetaDataRow(Characteristic(iName), "COMP")))
            Dim lOther As New XElement("T_OTHER_METADATA", New XElement("INFOPROV", iRequest.Value("INFO_PROVIDER")))
            For Each lName As String In {"IOBJNM", "IOBJTP", "CHABASNM", "CMPSTA", "ATTRIBFL", "HIETABFL", "HIEVERFL", "HIETJOINFL", "HIENMTFL",
                                         "HIENDTFL", "LOWERCASE", "DATATP", "CHACONST", "F4DEFAULT", "F4QUERYEXEC", "CHAPRSNT"}
                lOther.Add(New XElement(lName, Field(lChar, lName)))
            Next
            lOther.Element("CMPSTA").Value = Flag(List(lChar, "COMPOUNDS").Length > 0)
            lOther.Element("ATTRIBFL").Value = Flag(List(lChar, "ATTRIBUTES").Length > 0)
            Return <PAGE><S_META_DATA>
                       <T_META_DATA><%= lRows %></T_META_DATA>
                       <T_READ_MODES><%= From lMode In List(lChar, "READ_MODES")
                                         Select <RSMD_RS_S_READ_MODE><READ_MODE><%= lMode %></READ_MODE><TEXT><%= If(mReadModeTexts.ContainsKey(lMode), mReadModeTexts(lMode), lMode) %></TEXT></RSMD_RS_S_READ_MODE> %></T_READ_MODES>
                       <%= lOther %>
                   </S_META_DATA></PAGE>
        End Function

        ''' <summary>
        ''' A characteristic's metadata row: key formats support its operators, a text format
        ''' exists when one of its values has that text and supports EQ, NE and CP of them.
        ''' </summary>
        Private Function MetaDataRow(ByVal iChar As DataRow, ByVal iRole As String) As XElement
            Dim lName As String = Field(iChar, "IOBJNM")
            Dim lOperators As String() = List(iChar, "SELOPTS")
            Dim lTextOperators As String() = lOperators.Where(Function(lOp) lOp = "EQ" OrElse lOp = "NE" OrElse lOp = "CP").ToArray()
            Dim lValues As DataRow() = Rows("VALUE", "IOBJNM", lName)
            Dim lHasText As Func(Of String, Boolean) = Function(iText) lValues.Any(Function(lRow) Field(lRow, iText) <> "")
            Return <RSMD_RS_SX_METADATA>
                       <IOBJNM><%= lName %></IOBJNM>
                       <IOBJ_TEXT><%= Field(iChar, "TEXT") %></IOBJ_TEXT>
                       <ROLE><%= iRole %></ROLE>
                       <IS_TIME_DEP></IS_TIME_DEP>
                       <IS_COMPOUND><%= Flag(Field(iChar, "IS_COMPOUND") <> "" OrElse List(iChar, "COMPOUNDS").Length > 0) %></IS_COMPOUND>
                       <%= SupportedFormat("SX_INT_FORMAT", True, lOperators) %>
                       <%= SupportedFormat("SX_EXT_FORMAT", True, lOperators) %>
                       <%= SupportedFormat("SX_INT_NC_FORMAT", True, lOperators) %>
                       <%= SupportedFormat("SX_EXT_NC_FORMAT", True, lOperators) %>
                       <TXT_LANGU_DEP><%= Flag({"TXTSH", "TXTMD", "TXTLG"}.Any(lHasText)) %></TXT_LANGU_DEP>
                       <TXT_TIME_DEP></TXT_TIME_DEP>
                       <%= SupportedFormat("SX_TXTSH_EXISTS", lHasText("TXTSH"), lTextOperators) %>
                       <%= SupportedFormat("SX_TXTMD_EXISTS", lHasText("TXTMD"), lTextOperators) %>
                       <%= SupportedFormat("SX_TXTLG_EXISTS", lHasText("TXTLG"), lTextOperators) %>
                       <CONV_EXISTS></CONV_EXISTS>
                       <VALUEHELP_ALLOWED>X</VALUEHELP_ALLOWED>
                       <SUPPORTS_TREX></SUPPORTS_TREX>
                       <AUTHORIZED>X</AUTHORIZED>
                   </RSMD_RS_SX_METADATA>
        End Function

        Private Shared Function SupportedFormat(ByVal iElement As String, ByVal iExists As Boolean, ByVal iOperators As String()) As XElement
            Dim lOperators As String() = If(iExists, iOperators, New String() {})
            Return New XElement(iElement,
                <T_SUPPORTED_SELOPTS><%= From lOp In lOperators Select <RALDB_OPTI><%= lOp %></RALDB_OPTI> %></T_SUPPORTED_SELOPTS>,
                New XElement("SUPPORTS_SORTING", Flag(iExists)),
                New XElement("SUPPORTS_RETURN", Flag(iExists)),
                New XElement("SUPPORTS_SELECTION", Flag(lOperators.Length > 0)))
        End Function

        Private Shared Function Flag(ByVal iValue As Boolean) As String
            Return If(iValue, "X", "")
        End Function

        ''' <summary>GET_VALUE_STRUCTURE: the position, role, object and format of each value column.</summary>
        Private Function AnswerGetValueStructure(ByVal iRequest As Request) As XElement
            Return <PAGE><T_DYNDATA_STRUCTURE><%= ValueColumns(iRequest).Select(
                Function(lColumn, i) <RSMD_RS_SH_IOBJNM_POS>
                                         <IOBJNM><%= lColumn(1) %></IOBJNM>
                                         <ROLE><%= lColumn(0) %></ROLE>
                                         <PRSNT><%= lColumn(2) %></PRSNT>
                                         <POSITION><%= i + 1 %></POSITION>
                                     </RSMD_RS_SH_IOBJNM_POS>) %></T_DYNDATA_STRUCTURE></PAGE>
        End Function

        ''' <summary>
        ''' GET_VALUES: the characteristic's values that pass the filters, at most MAX_ROWS (when
        ''' above 0); they are kept for FETCH and the page from LINE with COUNT rows is answered.
        ''' </summary>
        Private Function AnswerGetValues(ByVal iRequest As Request) As XElement
            Dim lName As String = iRequest.Value("IOBJNM")
            Dim lColumns As List(Of String()) = ValueColumns(iRequest)
            Dim lMaxRows As Integer = CInt(Val(iRequest.Value("MAX_ROWS")))
            Dim lRows As IEnumerable(Of DataRow) = Rows("VALUE", "IOBJNM", lName).Where(Function(lRow) PassesFilters(iRequest, lName, lRow))
            If lMaxRows > 0 Then lRows = lRows.Take(lMaxRows)
            mLastValues(lName) = (From lRow In lRows
                                  Select New XElement("item", From lColumn In lColumns
                                                              Select New XElement(String.Join("_", lColumn), Cell(lName, lRow, lColumn(0), lColumn(1), lColumn(2))))).ToList()
            Return ValuePage(iRequest, lName)
        End Function

        ''' <summary>FETCH: the page from LINE with COUNT rows of the characteristic's last GET_VALUES.</summary>
        Private Function AnswerFetch(ByVal iRequest As Request) As XElement
            If Not mLastValues.ContainsKey(iRequest.Value("IOBJNM")) Then Throw New BackendError("No values of " & iRequest.Value("IOBJNM") & " were read")
            Return ValuePage(iRequest, iRequest.Value("IOBJNM"))
        End Function

        ''' <summary>A PAGE of value rows (items) from LINE, COUNT rows (0: all).</summary>
        Private Function ValuePage(ByVal iRequest As Request, ByVal iName As String) As XElement
            Dim lCount As Integer = CInt(Val(iRequest.Value("COUNT")))
            Dim lRows As IEnumerable(Of XElement) = mLastValues(iName).Skip(CInt(Val(iRequest.Value("LINE"))))
            Return <PAGE><%= If(lCount > 0, lRows.Take(lCount), lRows) %></PAGE>
        End Function

        ''' <summary>
        ''' The value columns {role, object, format}: the key (INT, EXT) and the requested texts of
        ''' the characteristic, then per ATTRIB_NAME(k) its key (EXT) and requested texts.
        ''' </summary>
        Private Function ValueColumns(ByVal iRequest As Request) As List(Of String())
            Dim lName As String = iRequest.Value("IOBJNM")
            Characteristic(lName)
            Dim lColumns As New List(Of String()) From {New String() {"IOBJ", lName, "INT"}, New String() {"IOBJ", lName, "EXT"}}
            For t As Integer = 0 To mTextFlags.GetLength(0) - 1
                If iRequest.Value(mTextFlags(t, 0)) = "X" Then lColumns.Add({"IOBJ", lName, mTextFlags(t, 1)})
            Next
            For k As Integer = 1 To iRequest.Count("ATTRIB_NAME")
                Dim lAttribute As String = iRequest.Value("ATTRIB_NAME", k)
                Characteristic(lAttribute)
                Dim lRole As String = If(iRequest.Value("ATTRIB_ROLE", k) = "", "ATTR", iRequest.Value("ATTRIB_ROLE", k))
                lColumns.Add({lRole, lAttribute, "EXT"})
                For t As Integer = 0 To mTextFlags.GetLength(0) - 1
                    If iRequest.Value(mTextFlags(t, 0), k) = "X" Then lColumns.Add({lRole, lAttribute, mTextFlags(t, 1)})
                Next
            Next
            Return lColumns
        End Function

        ''' <summary>
        ''' A value's cell: INT is the internal key, EXT the external key, TXT* a text; for another
        ''' object (attribute or compound) of the value's attribute value.
        ''' </summary>
        Private Function Cell(ByVal iName As String, ByVal iValue As DataRow, ByVal iRole As String, ByVal iObject As String, ByVal iFormat As String) As String
            If iRole <> "IOBJ" AndAlso iObject <> iName Then
                Dim lKey As String = Field(Rows("ATTRVALUE", "IOBJNM", iName, "KEY", Field(iValue, "KEY"), "ATTRINM", iObject).FirstOrDefault(), "VALUE")
                iValue = Rows("VALUE", "IOBJNM", iObject, "KEY", lKey).FirstOrDefault()
                If iValue Is Nothing Then Return If(iFormat.StartsWith("TXT"), "", lKey)
            End If
            Select Case iFormat
                Case "INT", "INT_NC"
                    Return Field(iValue, "KEY")
                Case "TXTSH", "TXTMD", "TXTLG"
                    Return Field(iValue, iFormat)
                Case Else
                    Return Field(iValue, "EXT")
            End Select
        End Function

        ''' <summary>
        ''' Filters FILTER_*(k), grouped by FILTER_IOBJNM: a value passes a group when it matches one
        ''' of its including (I) conditions, if there are any, and none of its excluding (E) ones.
        ''' </summary>
        Private Function PassesFilters(ByVal iRequest As Request, ByVal iName As String, ByVal iValue As DataRow) As Boolean
            For Each lGroup In Enumerable.Range(1, iRequest.Count("FILTER_IOBJNM")).GroupBy(Function(k) iRequest.Value("FILTER_IOBJNM", k))
                Dim lObject As String = If(lGroup.Key = "", iName, lGroup.Key)
                Dim lMatches As Func(Of Integer, Boolean) =
                    Function(k) Matches(Cell(iName, iValue, If(lObject = iName, "IOBJ", "ATTR"), lObject, iRequest.Value("FILTER_VALUE_PRES_FORMAT", k)),
                                        iRequest.Value("FILTER_OPTION", k), iRequest.Value("FILTER_VALUE_LOW_EXT", k), iRequest.Value("FILTER_VALUE_HIGH_EXT", k))
                Dim lIncluding As Integer() = lGroup.Where(Function(k) iRequest.Value("FILTER_SIGN", k) <> "E").ToArray()
                If lIncluding.Length > 0 AndAlso Not lIncluding.Any(lMatches) Then Return False
                If lGroup.Any(Function(k) iRequest.Value("FILTER_SIGN", k) = "E" AndAlso lMatches(k)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>One selection option; CP takes * for any text and + for one character, ignoring case.</summary>
        Private Shared Function Matches(ByVal iValue As String, ByVal iOption As String, ByVal iLow As String, ByVal iHigh As String) As Boolean
            Select Case iOption
                Case "EQ"
                    Return Compare(iValue, iLow) = 0
                Case "NE"
                    Return Compare(iValue, iLow) <> 0
                Case "BT"
                    Return Compare(iValue, iLow) >= 0 AndAlso Compare(iValue, iHigh) <= 0
                Case "NB"
                    Return Not Matches(iValue, "BT", iLow, iHigh)
                Case "CP"
                    Dim lPattern As String = Regex.Escape(iLow).Replace("\*", ".*").Replace("\+", ".")
                    Return Regex.IsMatch(iValue, "^" & lPattern & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Case "GE"
                    Return Compare(iValue, iLow) >= 0
                Case "LE"
                    Return Compare(iValue, iLow) <= 0
                Case "GT"
                    Return Compare(iValue, iLow) > 0
                Case "LT"
                    Return Compare(iValue, iLow) < 0
                Case Else
                    Throw New BackendError("Option " & iOption & " is not known")
            End Select
        End Function

        ''' <summary>Numbers compare by value, other texts by character codes.</summary>
        Private Shared Function Compare(ByVal iValue As String, ByVal iOther As String) As Integer
            Dim lValue, lOther As Decimal
            If Decimal.TryParse(iValue, NumberStyles.Number, CultureInfo.InvariantCulture, lValue) AndAlso
               Decimal.TryParse(iOther, NumberStyles.Number, CultureInfo.InvariantCulture, lOther) Then Return lValue.CompareTo(lOther)
            Return String.CompareOrdinal(iValue, iOther)
        End Function

    End Class

End Namespace
