' Stand-in for the remote reporting backend: answers hierarchies, their nodes, node search and temporary-hierarchy values.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
' A hierarchy is a HIERARCHY row of the characteristic; its nodes are the NODE rows of its name
' (level 1 = nodes without RELATKEY). GET_INITIAL_NODES opens a hierarchy for the characteristic;
' GET_CHILD_NODES (which names no hierarchy) reads the one opened last. The rest node holds the
' characteristic's values that no node of the hierarchy carries. GET_VALUES_FOR_TEMP_HIER lists
' the time characteristics a temporal hierarchy join can use (only when HIETJOINFL is set).

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Private Const cRestNodeKey As String = "REST"

        ''' <summary>Per characteristic: the hierarchy row opened last and whether it has a rest node.</summary>
        Private ReadOnly mOpenHierarchies As New Dictionary(Of String, KeyValuePair(Of DataRow, Boolean))

        ''' <summary>
        ''' The characteristic's hierarchies (only those a hierarchy variable VARNM lists, when
        ''' sent); item i of T_META_DATA carries hierarchy i's date to (IOBJNM internal, IOBJ_TEXT
        ''' external).
        ''' </summary>
        Private Function AnswerGetHierarchies(ByVal iRequest As Request) As XElement
            Dim lChar As DataRow = Characteristic(iRequest.Value("IOBJNM"))
            Dim lHierarchies As DataRow() = Rows("HIERARCHY", "IOBJNM", Field(lChar, "IOBJNM"))
            If iRequest.Value("VARNM") <> "" Then
                Dim lVariables As DataRow() = Rows("VARIABLE", "VNAM", iRequest.Value("VARNM"))
                If lVariables.Length = 0 Then Throw New BackendError("Variable " & iRequest.Value("VARNM") & " does not exist")
                If Field(lVariables(0), "VARTYPE") = "HIER" Then
                    Dim lNames As String() = List(lVariables(0), "VALUES")
                    lHierarchies = lHierarchies.Where(Function(h) lNames.Contains(Field(h, "HIENM"))).ToArray()
                End If
            End If
            Return <PAGE>
                       <S_HIER_META_DATA><T_HIERARCHIES>
                               <%= From h In lHierarchies Select
                                   <RSMD_RS_S_HIER_DETAIL>
                                       <HIESID><%= Field(h, "HIESID") %></HIESID>
                                       <SVER><%= Field(h, "SVER") %></SVER>
                                       <HIEID><%= Field(h, "HIEID") %></HIEID>
                                       <HIENM><%= Field(h, "HIENM") %></HIENM>
                                       <VERSION><%= Field(h, "VERSION") %></VERSION>
                                       <DATETO><%= Field(h, "DATETO") %></DATETO>
                                       <HIENDTFL><%= Field(lChar, "HIENDTFL") %></HIENDTFL>
                                       <TXTLG><%= Field(h, "TXTLG") %></TXTLG>
                                       <STARTLEVEL><%= Val(Field(h, "STARTLEVEL")) %></STARTLEVEL>
                                   </RSMD_RS_S_HIER_DETAIL> %>
                           </T_HIERARCHIES></S_HIER_META_DATA>
                       <S_META_DATA><T_META_DATA>
                               <%= From h In lHierarchies Select
                                   <RSMD_RS_SX_METADATA>
                                       <IOBJNM><%= Field(h, "DATETO") %></IOBJNM>
                                       <IOBJ_TEXT><%= ExternalDate(Field(h, "DATETO")) %></IOBJ_TEXT>
                                   </RSMD_RS_SX_METADATA> %>
                           </T_META_DATA></S_META_DATA>
                   </PAGE>
        End Function

        ''' <summary>Nodes down to START_LEVEL, then the rest node when REST_NODE is set.</summary>
        Private Function AnswerGetInitialNodes(ByVal iRequest As Request) As XElement
            Dim lChar As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            Dim lHierarchy As DataRow = FindHierarchy(lChar, iRequest.Value("HIENM"), iRequest.Value("HIER_VERSION"))
            Dim lWithRest As Boolean = iRequest.Value("REST_NODE").Trim() <> ""
            mOpenHierarchies(lChar) = New KeyValuePair(Of DataRow, Boolean)(lHierarchy, lWithRest)
            Dim lNodes As DataRow() = Rows("NODE", "HIENM", Field(lHierarchy, "HIENM"))
            Dim lStartLevel As Integer = Math.Max(1, CInt(Val(iRequest.Value("START_LEVEL"))))
            Dim lReply As New List(Of XElement)
            For Each lNode As DataRow In lNodes.Where(Function(n) NodeLevel(lNodes, n) <= lStartLevel)
                lReply.Add(NodeElement(lNode, lNodes, lChar, iRequest.Value("TextType")))
            Next
            Dim lRest As DataRow() = RestValues(lChar, lNodes)
            If lWithRest AndAlso lRest.Length > 0 Then
                lReply.Add(NodeElement(cRestNodeKey, "", "REST_H", "REST_H", "Not assigned", "0HIER_REST", True))
            End If
            Return NodesPage(lReply)
        End Function

        ''' <summary>The children of PARENT_NODEKEY in the hierarchy opened last for IOBJNM.</summary>
        Private Function AnswerGetChildNodes(ByVal iRequest As Request) As XElement
            Dim lChar As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            If Not mOpenHierarchies.ContainsKey(lChar) Then Throw New BackendError("No hierarchy of " & lChar & " is open")
            Dim lOpen As KeyValuePair(Of DataRow, Boolean) = mOpenHierarchies(lChar)
            Dim lNodes As DataRow() = Rows("NODE", "HIENM", Field(lOpen.Key, "HIENM"))
            Dim lParent As String = iRequest.Value("PARENT_NODEKEY")
            Dim lReply As New List(Of XElement)
            If lOpen.Value AndAlso lParent = cRestNodeKey Then
                For Each lValue As DataRow In RestValues(lChar, lNodes)
                    lReply.Add(NodeElement(cRestNodeKey & "_" & Field(lValue, "KEY"), cRestNodeKey, Field(lValue, "KEY"), Field(lValue, "EXT"),
                                           ValueText(lValue, iRequest.Value("TextType")), lChar, False))
                Next
            ElseIf lNodes.Any(Function(n) Field(n, "NODEKEY") = lParent) Then
                For Each lNode As DataRow In lNodes.Where(Function(n) Field(n, "RELATKEY") = lParent)
                    lReply.Add(NodeElement(lNode, lNodes, lChar, iRequest.Value("TextType")))
                Next
            Else
                Throw New BackendError("Node " & lParent & " does not exist in hierarchy " & Field(lOpen.Key, "HIENM"))
            End If
            Return NodesPage(lReply)
        End Function

        ''' <summary>
        ''' Nodes that meet any condition: below PARENT_NODEKEY (when given), at most
        ''' SEARCH_MAX_LEVEL levels down (0 = any), SEARCH_VALUE matched (EQ or CP) on the external
        ''' key and/or the text; with SEARCH_RETURN_TREE their ancestors too, in hierarchy order.
        ''' </summary>
        Private Function AnswerGetHierSearchNodes(ByVal iRequest As Request) As XElement
            Dim lChar As String = Field(Characteristic(iRequest.Value("IOBJNM")), "IOBJNM")
            Dim lHierarchy As DataRow = FindHierarchy(lChar, iRequest.Value("HIENM"), iRequest.Value("HIER_VERSION"))
            Dim lNodes As DataRow() = Rows("NODE", "HIENM", Field(lHierarchy, "HIENM"))
            Dim lFound As New HashSet(Of DataRow)
            For k As Integer = 1 To iRequest.Count("FILTER_IOBJNM")
                Dim lPattern As Regex = SearchPattern(iRequest.Value("FILTER_OPTION", k), iRequest.Value("SEARCH_VALUE", k))
                Dim lParent As String = iRequest.Value("PARENT_NODEKEY", k)
                Dim lMaxLevel As Integer = CInt(Val(iRequest.Value("SEARCH_MAX_LEVEL", k)))
                Dim lInKey As Boolean = iRequest.Value("SEARCH_IN_KEY", k) = "X"
                Dim lInText As Boolean = iRequest.Value("SEARCH_IN_TEXT", k) = "X"
                Dim lTopLevel As Integer = If(lParent = "", 0, NodeLevel(lNodes, lNodes.FirstOrDefault(Function(n) Field(n, "NODEKEY") = lParent)))
                For Each lNode As DataRow In lNodes
                    If lParent <> "" AndAlso Not Ancestors(lNodes, lNode).Any(Function(a) Field(a, "NODEKEY") = lParent) Then Continue For
                    If lMaxLevel > 0 AndAlso NodeLevel(lNodes, lNode) - lTopLevel > lMaxLevel Then Continue For
                    If (lInKey AndAlso lPattern.IsMatch(Field(lNode, "CHAVL_EXT"))) OrElse (lInText AndAlso lPattern.IsMatch(Field(lNode, "TXTLG"))) Then
                        lFound.Add(lNode)
                        If iRequest.Value("SEARCH_RETURN_TREE", k) = "X" Then lFound.UnionWith(Ancestors(lNodes, lNode))
                    End If
                Next
            Next
            Return <PAGE><S_HIER_SEARCH_RESULTS><T_HIER_SEARCH_RESULTS>
                               <%= From n In lNodes Where lFound.Contains(n) Select
                                   <RSMD_RS_S_HIERNODE>
                                       <NODEKEY><%= Field(n, "NODEKEY") %></NODEKEY>
                                       <NODENAME><%= Field(n, "CHAVL") %></NODENAME>
                                       <RELATKEY><%= Field(n, "RELATKEY") %></RELATKEY>
                                       <PARENTNAME><%= Field(ParentNode(lNodes, n), "CHAVL") %></PARENTNAME>
                                       <CHAVL><%= Field(n, "CHAVL") %></CHAVL>
                                       <CHAVL_EXT><%= Field(n, "CHAVL_EXT") %></CHAVL_EXT>
                                       <TXTLG><%= Field(n, "TXTLG") %></TXTLG>
                                       <NIOBJNM><%= Field(n, "NIOBJNM") %></NIOBJNM>
                                       <NTYPEID><%= If(Field(n, "NIOBJNM") = lChar, "C", "T") %></NTYPEID>
                                       <IS_NODE><%= If(HasChildren(lNodes, n), "X", " ") %></IS_NODE>
                                   </RSMD_RS_S_HIERNODE> %>
                           </T_HIER_SEARCH_RESULTS></S_HIER_SEARCH_RESULTS></PAGE>
        End Function

        ''' <summary>Time characteristics (IOBJTP TIM) for a characteristic that allows a temporal hierarchy join.</summary>
        Private Function AnswerGetValuesForTempHier(ByVal iRequest As Request) As XElement
            Dim lChar As DataRow = Characteristic(iRequest.Value("IOBJNM"))
            Dim lTimes As DataRow() = If(Field(lChar, "HIETJOINFL") = "X", Rows("CHARACTERISTIC", "IOBJTP", "TIM"), New DataRow() {})
            Return <PAGE><S_PERS_VALUES><T_PERS_VALUES>
                               <%= From t In lTimes Select
                                   <RSD_SX_PERS_VALUE>
                                       <LOW_INT_NC><%= Field(t, "IOBJNM") %></LOW_INT_NC>
                                       <LOW_FLAG>1</LOW_FLAG>
                                       <SIGN>I</SIGN>
                                       <OPT>EQ</OPT>
                                   </RSD_SX_PERS_VALUE> %>
                           </T_PERS_VALUES></S_PERS_VALUES></PAGE>
        End Function

        ''' <summary>The characteristic's hierarchy of that name (and version, when sent).</summary>
        Private Function FindHierarchy(ByVal iChar As String, ByVal iName As String, ByVal iVersion As String) As DataRow
            Dim lRows As DataRow() = Rows("HIERARCHY", "IOBJNM", iChar, "HIENM", iName).Where(Function(h) iVersion = "" OrElse Field(h, "VERSION") = iVersion).ToArray()
            If lRows.Length = 0 Then Throw New BackendError("Hierarchy " & iName & " " & iVersion & " of " & iChar & " does not exist")
            Return lRows(0)
        End Function

        Private Shared Function ParentNode(ByVal iNodes As DataRow(), ByVal iNode As DataRow) As DataRow
            Return iNodes.FirstOrDefault(Function(n) Field(iNode, "RELATKEY") <> "" AndAlso Field(n, "NODEKEY") = Field(iNode, "RELATKEY"))
        End Function

        ''' <summary>Parent, grandparent, ... up to the root.</summary>
        Private Shared Function Ancestors(ByVal iNodes As DataRow(), ByVal iNode As DataRow) As List(Of DataRow)
            Dim lResult As New List(Of DataRow)
            Dim lParent As DataRow = ParentNode(iNodes, iNode)
            While lParent IsNot Nothing AndAlso Not lResult.Contains(lParent)
                lResult.Add(lParent)
                lParent = ParentNode(iNodes, lParent)
            End While
            Return lResult
        End Function

        Private Shared Function NodeLevel(ByVal iNodes As DataRow(), ByVal iNode As DataRow) As Integer
            If iNode Is Nothing Then Return 0
            Return Ancestors(iNodes, iNode).Count + 1
        End Function

        Private Shared Function HasChildren(ByVal iNodes As DataRow(), ByVal iNode As DataRow) As Boolean
            Return iNodes.Any(Function(n) Field(n, "RELATKEY") = Field(iNode, "NODEKEY"))
        End Function

        ''' <summary>The characteristic's values that no node of the hierarchy carries.</summary>
        Private Function RestValues(ByVal iChar As String, ByVal iNodes As DataRow()) As DataRow()
            Return Rows("VALUE", "IOBJNM", iChar).Where(Function(v) Not iNodes.Any(Function(n) Field(n, "NIOBJNM") = iChar AndAlso Field(n, "CHAVL") = Field(v, "KEY"))).ToArray()
        End Function

        ''' <summary>A value's text of the requested type (S, M, L; long by default).</summary>
        Private Shared Function ValueText(ByVal iValue As DataRow, ByVal iTextType As String) As String
            Select Case iTextType
                Case "S" : Return Field(iValue, "TXTSH")
                Case "M" : Return Field(iValue, "TXTMD")
                Case Else : Return Field(iValue, "TXTLG")
            End Select
        End Function

        ''' <summary>A node row as reply node; a value node takes its value's text of the requested type.</summary>
        Private Function NodeElement(ByVal iNode As DataRow, ByVal iNodes As DataRow(), ByVal iChar As String, ByVal iTextType As String) As XElement
            Dim lText As String = Field(iNode, "TXTLG")
            Dim lValues As DataRow() = Rows("VALUE", "IOBJNM", iChar, "KEY", Field(iNode, "CHAVL"))
            If iTextType <> "" AndAlso Field(iNode, "NIOBJNM") = iChar AndAlso lValues.Length > 0 Then lText = ValueText(lValues(0), iTextType)
            Return NodeElement(Field(iNode, "NODEKEY"), Field(iNode, "RELATKEY"), Field(iNode, "CHAVL"), Field(iNode, "CHAVL_EXT"), lText, Field(iNode, "NIOBJNM"), HasChildren(iNodes, iNode))
        End Function

        Private Shared Function NodeElement(ByVal iKey As String, ByVal iParent As String, ByVal iChavl As String, ByVal iExt As String, ByVal iText As String, ByVal iNodeObject As String, ByVal iIsNode As Boolean) As XElement
            Return <RSMD_RS_S_HIERNODE>
                       <NODEKEY><%= iKey %></NODEKEY>
                       <RELATKEY><%= iParent %></RELATKEY>
                       <CHAVL><%= iChavl %></CHAVL>
                       <CHAVL_EXT><%= iExt %></CHAVL_EXT>
                       <TXTLG><%= iText %></TXTLG>
                       <NIOBJNM><%= iNodeObject %></NIOBJNM>
                       <IS_NODE><%= If(iIsNode, "X", "") %></IS_NODE>
                   </RSMD_RS_S_HIERNODE>
        End Function

        Private Shared Function NodesPage(ByVal iNodes As List(Of XElement)) As XElement
            Return <PAGE><S_HIER_NODES><T_HIER_NODES><%= iNodes %></T_HIER_NODES></S_HIER_NODES></PAGE>
        End Function

        ''' <summary>EQ compares; CP takes * for any text and + for one character; case is ignored.</summary>
        Private Shared Function SearchPattern(ByVal iOption As String, ByVal iValue As String) As Regex
            Select Case iOption
                Case "EQ" : Return New Regex("^" & Regex.Escape(iValue) & "$", RegexOptions.IgnoreCase)
                Case "CP" : Return New Regex("^" & Regex.Escape(iValue).Replace("\*", ".*").Replace("\+", ".") & "$", RegexOptions.IgnoreCase)
                Case Else : Throw New BackendError("Option " & iOption & " is not allowed in a hierarchy search")
            End Select
        End Function

        ''' <summary>yyyyMMdd as dd.MM.yyyy.</summary>
        Private Shared Function ExternalDate(ByVal iDate As String) As String
            If iDate.Length <> 8 Then Return iDate
            Return iDate.Substring(6, 2) & "." & iDate.Substring(4, 2) & "." & iDate.Substring(0, 4)
        End Function

    End Class

End Namespace
