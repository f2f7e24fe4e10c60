' Stand-in for the remote reporting backend: answers variables, values for variables and validation of input.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Imports com.sap.bi.et.Communication.RZX0

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        ''' <summary>
        ''' rszxVariablesGet: the variables of each asked characteristic (CHANM), one table a kind
        ''' (VARTYPE VALUE, HNODE, HIER, VERS, DATE), each kind only when its flag is X. The five
        ''' tables are created here. An unknown characteristic fails the call.
        ''' </summary>
        Public Sub VariablesGet(ByVal itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, ByRef etDateVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etValueVars As RSZX_VARIABLESTable, ByRef etVersVars As RSZX_VARIABLESTable, ByRef eSubRc As Integer)
            Dim lParams As New RSZX_EPAR_VAR_GETTable
            Dim lTables As New Dictionary(Of String, RSZX_VARIABLESTable) From {
                {"VALUE", New RSZX_VARIABLESTable}, {"HNODE", New RSZX_VARIABLESTable}, {"HIER", New RSZX_VARIABLESTable},
                {"VERS", New RSZX_VARIABLESTable}, {"DATE", New RSZX_VARIABLESTable}}
            etParams = lParams
            etValueVars = lTables("VALUE")
            etHNodeVars = lTables("HNODE")
            etHierVars = lTables("HIER")
            etVersVars = lTables("VERS")
            etDateVars = lTables("DATE")
            RunFunction(Sub()
                            For Each lParam As RSZX_IPAR_VAR_GET In itParams
                                Characteristic(lParam.CHANM)
                                Dim lAsked As New Dictionary(Of String, String) From {
                                    {"VALUE", lParam.VALUEVARS}, {"HNODE", lParam.HNODEVARS}, {"HIER", lParam.HIERVARS},
                                    {"VERS", lParam.VERSVARS}, {"DATE", lParam.DATEVARS}}
                                For Each lRow As DataRow In Rows("VARIABLE", "IOBJNM", lParam.CHANM)
                                    Dim lKind As String = Field(lRow, "VARTYPE")
                                    If lAsked.ContainsKey(lKind) AndAlso lAsked(lKind) = "X" Then
                                        lTables(lKind).Add(New RSZX_VARIABLES With {.VARUNIID = Field(lRow, "VARUNIID"), .VNAM = Field(lRow, "VNAM"),
                                            .TEXT = Field(lRow, "TEXT"), .VPARSEL = Field(lRow, "VPARSEL"), .CONTEXT_FREE = Field(lRow, "CONTEXT_FREE"),
                                            .VPROCTP = Field(lRow, "VPROCTP"), .FLAGR = Field(lRow, "FLAGR")})
                                    End If
                                Next
                            Next
                            lParams.Add(New RSZX_EPAR_VAR_GET With {.COUNT = CStr(lTables.Values.Sum(Function(t) t.Count))})
                        End Sub, eSubRc)
        End Sub

        ''' <summary>
        ''' The values the variables VARNM(k) stand for: characteristic values for value
        ''' variables, hierarchy nodes for node variables; a hierarchy variable stands for no value.
        ''' </summary>
        Private Function AnswerGetValueForVariables(ByVal iRequest As Request) As XElement
            Dim lObject As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            Dim lValues As New List(Of XElement)
            For k As Integer = 1 To iRequest.Count("VARNM")
                Dim lVariables As DataRow() = Rows("VARIABLE", "VNAM", iRequest.Value("VARNM", k))
                If lVariables.Length = 0 Then Throw New BackendError("Variable " & iRequest.Value("VARNM", k) & " does not exist")
                Dim lKind As String = Field(lVariables(0), "VARTYPE")
                If lKind = "HIER" Then Continue For
                For Each lKey As String In List(lVariables(0), "VALUES")
                    If lKind = "HNODE" Then
                        For Each lNode As DataRow In HierarchyNodes(lObject, "", "CHAVL", lKey)
                            lValues.Add(ValidationPersValue("3", "I", "EQ", NodeKeys(lNode), Nothing, Field(lNode, "HIENM"), Field(lNode, "NIOBJNM")))
                        Next
                    Else
                        For Each lValue As DataRow In Rows("VALUE", "IOBJNM", lObject, "KEY", lKey)
                            lValues.Add(ValidationPersValue("1", "I", "EQ", ValueKeys(lValue), Nothing))
                        Next
                    End If
                Next
            Next
            Return ValidationPage(lObject, lValues, Nothing)
        End Function

        ''' <summary>
        ''' Splits VALUE_STRING at ";" into entries: a leading "!" excludes; "*" makes a pattern,
        ''' "a - b" a range, a leading "&lt;=", "&gt;=", "&lt;" or "&gt;" a comparison, anything
        ''' else a single value. Entries whose values (or, for a pattern, a matching value) exist
        ''' come back with keys and texts in T_PERS_VALUES, the others as typed in T_NON_TXT_VALUES.
        ''' </summary>
        Private Function AnswerValidateValueString(ByVal iRequest As Request) As XElement
            Dim lCharacteristic As DataRow = Characteristic(iRequest.Value("IOBJNM"))
            Dim lObject As String = Field(lCharacteristic, "IOBJNM")
            Dim lValues As New List(Of XElement)
            Dim lErrors As New List(Of XElement)
            For Each lEntry As String In iRequest.Value("VALUE_STRING").Split(";"c)
                lEntry = lEntry.Trim()
                If Field(lCharacteristic, "LOWERCASE") <> "X" Then lEntry = lEntry.ToUpperInvariant()
                Dim lSign As String = "I"
                If lEntry.StartsWith("!") Then
                    lSign = "E"
                    lEntry = lEntry.Substring(1).Trim()
                End If
                If lEntry = "" Then Continue For
                Dim lOption As String = "EQ"
                Dim lHigh As String = ""
                Dim lHyphen As Integer = lEntry.IndexOf("-"c, 1)
                If lEntry.Contains("*") Then
                    lOption = "CP"
                ElseIf lHyphen > 0 Then
                    lOption = "BT"
                    lHigh = lEntry.Substring(lHyphen + 1).Trim()
                    lEntry = lEntry.Substring(0, lHyphen).Trim()
                Else
                    For Each lPrefix As String() In {New String() {"<=", "LE"}, New String() {">=", "GE"}, New String() {"<", "LT"}, New String() {">", "GT"}}
                        If lEntry.StartsWith(lPrefix(0)) Then
                            lOption = lPrefix(1)
                            lEntry = lEntry.Substring(lPrefix(0).Length).Trim()
                            Exit For
                        End If
                    Next
                End If
                Dim lLow As DataRow = ExternalValue(lObject, lEntry)
                Dim lHighRow As DataRow = If(lOption = "BT", ExternalValue(lObject, lHigh), Nothing)
                Dim lKnown As Boolean = lLow IsNot Nothing AndAlso (lOption <> "BT" OrElse lHighRow IsNot Nothing)
                If lOption = "CP" Then lKnown = Rows("VALUE", "IOBJNM", lObject).Any(Function(r) Matches(Field(r, "EXT"), "CP", lEntry, Nothing))
                If lKnown AndAlso lOption <> "CP" Then
                    lValues.Add(ValidationPersValue("1", lSign, lOption, ValueKeys(lLow), If(lHighRow Is Nothing, Nothing, ValueKeys(lHighRow))))
                ElseIf lKnown Then
                    lValues.Add(ValidationPersValue("1", lSign, lOption, TypedKeys(lEntry), Nothing))
                Else
                    lErrors.Add(ValidationPersValue("1", lSign, lOption, TypedKeys(lEntry), If(lOption = "BT", TypedKeys(lHigh), Nothing)))
                End If
            Next
            Return ValidationPage(lObject, lValues, lErrors)
        End Function

        ''' <summary>
        ''' The sent values and nodes that exist, with keys and texts: a row with
        ''' FILTER_NODE_IOBJNM is a node of the row's (or the request's) hierarchy, found by
        ''' internal or external key; any other row is a value. Rows that do not exist are left out.
        ''' </summary>
        Private Function AnswerValidateHierNodes(ByVal iRequest As Request) As XElement
            Dim lObject As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            Dim lValues As New List(Of XElement)
            For k As Integer = 1 To iRequest.Count("FILTER_OPTION")
                Dim lNodeObject As String = iRequest.Value("FILTER_NODE_IOBJNM", k)
                Dim lHierarchy As String = If(iRequest.Value("HIENM", k) <> "", iRequest.Value("HIENM", k), iRequest.Value("HIENM"))
                If lNodeObject <> "" Then
                    Dim lNode As DataRow = HierarchyNodes(lObject, lHierarchy, "NIOBJNM", lNodeObject).FirstOrDefault(Function(n) Field(n, "CHAVL") = iRequest.Value("FILTER_VALUE_LOW_INT", k) OrElse Field(n, "CHAVL_EXT") = iRequest.Value("FILTER_VALUE_LOW_EXT", k))
                    If lNode IsNot Nothing Then lValues.Add(ValidationPersValue("3", iRequest.Value("FILTER_SIGN", k), iRequest.Value("FILTER_OPTION", k), NodeKeys(lNode), Nothing, Field(lNode, "HIENM"), lNodeObject))
                Else
                    Dim lValue As DataRow = SentValue(lObject, iRequest.Value("FILTER_VALUE_LOW_INT", k), iRequest.Value("FILTER_VALUE_LOW_EXT", k))
                    If lValue IsNot Nothing Then lValues.Add(ValidationPersValue("1", iRequest.Value("FILTER_SIGN", k), iRequest.Value("FILTER_OPTION", k), ValueKeys(lValue), Nothing))
                End If
            Next
            Return ValidationPage(lObject, lValues, Nothing)
        End Function

        ''' <summary>The sent flat values that exist (by internal or external key), with keys and texts.</summary>
        Private Function AnswerValidateFlatValues(ByVal iRequest As Request) As XElement
            Dim lObject As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            Dim lValues As New List(Of XElement)
            For k As Integer = 1 To iRequest.Count("FILTER_OPTION")
                Dim lValue As DataRow = SentValue(lObject, iRequest.Value("FILTER_VALUE_LOW_INT_NC", k), iRequest.Value("FILTER_VALUE_LOW_EXT_NC", k))
                If lValue IsNot Nothing Then lValues.Add(ValidationPersValue("1", iRequest.Value("FILTER_SIGN", k), iRequest.Value("FILTER_OPTION", k), ValueKeys(lValue), Nothing))
            Next
            Return ValidationPage(lObject, lValues, Nothing)
        End Function

        ''' <summary>The value with this external key (or, failing that, internal key); Nothing if none.</summary>
        Private Function ExternalValue(ByVal iObject As String, ByVal iText As String) As DataRow
            If iText = "" Then Return Nothing
            Return SentValue(iObject, iText, iText)
        End Function

        ''' <summary>The value with this internal key, else the one with this external key; Nothing if none.</summary>
        Private Function SentValue(ByVal iObject As String, ByVal iKey As String, ByVal iExternal As String) As DataRow
            Return Rows("VALUE", "IOBJNM", iObject, "KEY", iKey).Concat(Rows("VALUE", "IOBJNM", iObject, "EXT", iExternal)).FirstOrDefault()
        End Function

        ''' <summary>The nodes of the characteristic's hierarchies (of one, if named) whose column equals the value.</summary>
        Private Function HierarchyNodes(ByVal iObject As String, ByVal iHierarchy As String, ByVal iColumn As String, ByVal iValue As String) As IEnumerable(Of DataRow)
            Return From lHierarchy As DataRow In Rows("HIERARCHY", "IOBJNM", iObject)
                   Where iHierarchy = "" OrElse Field(lHierarchy, "HIENM") = iHierarchy
                   From lNode As DataRow In Rows("NODE", "HIENM", Field(lHierarchy, "HIENM"), iColumn, iValue)
                   Select lNode
        End Function

        ''' <summary>Internal key, external key, short, medium and long text of a value row.</summary>
        Private Shared Function ValueKeys(ByVal iRow As DataRow) As String()
            Return New String() {Field(iRow, "KEY"), Field(iRow, "EXT"), Field(iRow, "TXTSH"), Field(iRow, "TXTMD"), Field(iRow, "TXTLG")}
        End Function

        ''' <summary>The same for a node row (long text only).</summary>
        Private Shared Function NodeKeys(ByVal iRow As DataRow) As String()
            Return New String() {Field(iRow, "CHAVL"), Field(iRow, "CHAVL_EXT"), "", "", Field(iRow, "TXTLG")}
        End Function

        ''' <summary>The same for a typed text that is no known value: the text as key, no texts.</summary>
        Private Shared Function TypedKeys(ByVal iText As String) As String()
            Return New String() {iText, iText, "", "", ""}
        End Function

        ''' <summary>One RSD_SX_PERS_VALUE row; iHigh Nothing for a row without high value.</summary>
        Private Shared Function ValidationPersValue(ByVal iFlag As String, ByVal iSign As String, ByVal iOption As String, ByVal iLow As String(), ByVal iHigh As String(), Optional ByVal iHierarchy As String = "", Optional ByVal iNodeObject As String = "") As XElement
            Dim lHigh As String() = If(iHigh, New String() {"", "", "", "", ""})
            Return <RSD_SX_PERS_VALUE>
                       <LOW_INT><%= iLow(0) %></LOW_INT>
                       <LOW_INT_NC><%= iLow(0) %></LOW_INT_NC>
                       <HIGH_INT><%= lHigh(0) %></HIGH_INT>
                       <HIGH_INT_NC><%= lHigh(0) %></HIGH_INT_NC>
                       <LOW_FLAG><%= iFlag %></LOW_FLAG>
                       <HIGH_FLAG><%= If(iHigh Is Nothing, "0", iFlag) %></HIGH_FLAG>
                       <SIGN><%= iSign %></SIGN>
                       <OPT><%= iOption %></OPT>
                       <HIENM><%= iHierarchy %></HIENM>
                       <NODE_IOBJNM><%= iNodeObject %></NODE_IOBJNM>
                       <LOW_EXT><%= iLow(1) %></LOW_EXT>
                       <LOW_EXT_NC><%= iLow(1) %></LOW_EXT_NC>
                       <HIGH_EXT><%= lHigh(1) %></HIGH_EXT>
                       <HIGH_EXT_NC><%= lHigh(1) %></HIGH_EXT_NC>
                       <LOW_TEXT><TXTSH><%= iLow(2) %></TXTSH><TXTMD><%= iLow(3) %></TXTMD><TXTLG><%= iLow(4) %></TXTLG></LOW_TEXT>
                       <HIGH_TEXT><TXTSH><%= lHigh(2) %></TXTSH><TXTMD><%= lHigh(3) %></TXTMD><TXTLG><%= lHigh(4) %></TXTLG></HIGH_TEXT>
                   </RSD_SX_PERS_VALUE>
        End Function

        ''' <summary>The reply page: accepted rows in T_PERS_VALUES, rejected ones in T_NON_TXT_VALUES.</summary>
        Private Shared Function ValidationPage(ByVal iObject As String, ByVal iValues As IEnumerable(Of XElement), ByVal iErrors As IEnumerable(Of XElement)) As XElement
            Return <PAGE><S_PERS_VALUES>
                             <IOBJNM><%= iObject %></IOBJNM>
                             <T_PERS_VALUES><%= iValues %></T_PERS_VALUES>
                             <T_NON_TXT_VALUES><%= iErrors %></T_NON_TXT_VALUES>
                         </S_PERS_VALUES></PAGE>
        End Function

    End Class

End Namespace
