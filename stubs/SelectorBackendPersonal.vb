' Stand-in for the remote reporting backend: answers favourites, history and user settings, kept in memory while connected.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
' Entries are kept per characteristic as ENTRY elements holding the fields of a personal value
' (VALUESET_TYPE F favourite, U member of a user value set, H history). Favourites are saved
' one by one (a saved entry equal to a kept one replaces it), a value set as a whole (its members
' replaced, with one F entry of flag 4 standing for the set); history is a most-recent-first list
' of at most 20 entries per hierarchy (!FLATLIST for flat values). Texts come from the VALUE
' rows (NODE rows for hierarchy nodes), the characteristic's presentation is the default setting.
Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend
        ''' <summary>Saved favourites, value set members and history, in saving order.</summary>
        Private ReadOnly mPersonal As New List(Of XElement)
        ''' <summary>Saved settings (an S_USER_SETTINGS element) by characteristic and hierarchy.</summary>
        Private ReadOnly mSettings As New Dictionary(Of String, XElement)
        Private mLastPersId As Integer
        Private Const cMaxHistory As Integer = 20
        ''' <summary>Entry field and the request row name it is sent under.</summary>
        Private Shared ReadOnly cRowNames As String(,) = {{"LOW_INT", "FILTER_VALUE_LOW_INT"}, {"LOW_INT_NC", "FILTER_VALUE_LOW_INT_NC"},
            {"LOW_EXT", "FILTER_VALUE_LOW_EXT"}, {"HIGH_INT", "FILTER_VALUE_HIGH_INT"}, {"HIGH_INT_NC", "FILTER_VALUE_HIGH_INT_NC"},
            {"HIGH_EXT", "FILTER_VALUE_HIGH_EXT"}, {"OPT", "FILTER_OPTION"}, {"SIGN", "FILTER_SIGN"}, {"PERS_ID", "FILTER_VALUE_PERS_ID"},
            {"NODE_IOBJNM", "FILTER_NODE_IOBJNM"}, {"HIENM", "HIENM"}, {"HIEVERSION", "HIER_VERSION"}, {"LOW_FLAG", "PERS_LOW_FLAG"},
            {"HIGH_FLAG", "PERS_HIGH_FLAG"}, {"VALUESET_ID", "PERS_SET_ID"}, {"VALUESET_TEXT", "PERS_SET_TEXT"}}
        ''' <summary>The fields that make two entries the same selection.</summary>
        Private Shared ReadOnly cIdentity As String() = {"LOW_INT", "LOW_INT_NC", "HIGH_INT", "OPT", "SIGN", "LOW_FLAG", "HIGH_FLAG", "HIENM", "NODE_IOBJNM", "VALUESET_ID"}
        ''' <summary>The fields of an RSD_SX_PERS_VALUE reply row, in order (texts follow).</summary>
        Private Shared ReadOnly cReplyFields As String() = {"VALUESET_TYPE", "LOW_INT", "LOW_INT_NC", "HIGH_INT", "HIGH_INT_NC", "LOW_FLAG", "HIGH_FLAG", "SIGN", "OPT",
            "HIENM", "HIEVERSION", "HIEDATETO", "NODE_IOBJNM", "PERS_ID", "VALUESET_ID", "VALUESET_TEXT", "TOOL_TYPE", "LOW_EXT", "LOW_EXT_NC", "HIGH_EXT", "HIGH_EXT_NC"}

        ''' <summary>GET_FAVOURITES: the favourites of the hierarchy (F), or the members of value set PERS_SET_ID (U).</summary>
        Private Function AnswerGetFavourites(ByVal iRequest As Request) As XElement
            Dim lType As String = If(iRequest.Value("VALUE_SET_TYPE") = "", "F", iRequest.Value("VALUE_SET_TYPE"))
            Dim lEntries As IEnumerable(Of XElement) = Kept(iRequest, lType)
            If lType = "U" Then
                lEntries = lEntries.Where(Function(e) Item(e, "VALUESET_ID") = iRequest.Value("PERS_SET_ID"))
            Else
                lEntries = lEntries.Where(Function(e) InScope(e, iRequest))
            End If
            Return PersValuesPage(iRequest, lEntries)
        End Function

        ''' <summary>SAVE_FAVOURITES: adds or replaces favourites (F), or replaces value set PERS_SET_ID (U).</summary>
        Private Function AnswerSaveFavourites(ByVal iRequest As Request) As XElement
            Dim lType As String = If(iRequest.Value("VALUE_SET_TYPE") = "", "F", iRequest.Value("VALUE_SET_TYPE"))
            Dim lEntries As List(Of XElement) = SentEntries(iRequest, lType)
            If lType = "U" Then
                Dim lSetId As String = iRequest.Value("PERS_SET_ID")
                If lSetId = "" Then Throw New BackendError("A value set needs an id")
                mPersonal.RemoveAll(Function(e) Item(e, "VALUESET_TYPE") = "U" AndAlso Item(e, "IOBJNM") = iRequest.Value("IOBJNM") AndAlso Item(e, "VALUESET_ID") = lSetId)
                For Each lEntry As XElement In lEntries
                    lEntry.SetElementValue("VALUESET_ID", lSetId)
                    mPersonal.Add(lEntry)
                Next
                lEntries = New List(Of XElement) From {NewEntry(iRequest.Value("IOBJNM"), "F", "4", lSetId, lSetId, iRequest.Value("PERS_SET_TEXT"))}
            End If
            For Each lEntry As XElement In lEntries
                Dim lKept As XElement = Kept(iRequest, "F").FirstOrDefault(Function(e) SameEntry(e, lEntry))
                If lKept Is Nothing Then
                    mPersonal.Add(lEntry)
                Else
                    lEntry.SetElementValue("PERS_ID", Item(lKept, "PERS_ID"))
                    mPersonal(mPersonal.IndexOf(lKept)) = lEntry
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' DELETE_FAVOURITES: removes the sent entries of the type (of value set PERS_SET_ID for U);
        ''' a removed value set takes its members along. Without rows, value set PERS_SET_ID goes.
        ''' </summary>
        Private Function AnswerDeleteFavourites(ByVal iRequest As Request) As XElement
            Dim lType As String = If(iRequest.Value("VALUE_SET_TYPE") = "", "F", iRequest.Value("VALUE_SET_TYPE"))
            Dim lSetId As String = iRequest.Value("PERS_SET_ID")
            Dim lGone As New List(Of XElement)
            If iRequest.Count("FILTER_OPTION") = 0 AndAlso lSetId <> "" Then
                lGone.AddRange(Kept(iRequest, "F").Where(Function(e) Item(e, "LOW_FLAG") = "4" AndAlso Item(e, "VALUESET_ID") = lSetId))
            End If
            For Each lSent As XElement In SentEntries(iRequest, lType)
                lGone.AddRange(Kept(iRequest, lType).Where(Function(e) SameEntry(e, lSent)))
            Next
            For Each lEntry As XElement In lGone
                mPersonal.Remove(lEntry)
                If Item(lEntry, "LOW_FLAG") = "4" Then
                    mPersonal.RemoveAll(Function(e) Item(e, "VALUESET_TYPE") = "U" AndAlso Item(e, "IOBJNM") = Item(lEntry, "IOBJNM") AndAlso Item(e, "VALUESET_ID") = Item(lEntry, "VALUESET_ID"))
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>GET_HISTORY: the history of the hierarchy (all hierarchies for HIENM ""), oldest first.</summary>
        Private Function AnswerGetHistory(ByVal iRequest As Request) As XElement
            Return PersValuesPage(iRequest, Kept(iRequest, "H").Where(Function(e) InScope(e, iRequest)).Reverse())
        End Function

        ''' <summary>
        ''' SAVE_HISTORY: the sent entries (most recent first) go in front of the kept ones of their
        ''' hierarchy, a kept equal one is dropped, and each hierarchy keeps its first 20.
        ''' </summary>
        Private Function AnswerSaveHistory(ByVal iRequest As Request) As XElement
            Dim lSent As List(Of XElement) = SentEntries(iRequest, "H")
            Dim lKept As List(Of XElement) = Kept(iRequest, "H").ToList()
            mPersonal.RemoveAll(Function(e) lKept.Contains(e))
            For Each lEntry As XElement In lSent.Concat(lKept.Where(Function(e) Not lSent.Any(Function(s) SameEntry(s, e))))
                If mPersonal.Where(Function(e) Item(e, "VALUESET_TYPE") = "H" AndAlso Item(e, "IOBJNM") = Item(lEntry, "IOBJNM") AndAlso Item(e, "HIENM") = Item(lEntry, "HIENM")).Count() < cMaxHistory Then
                    mPersonal.Add(lEntry)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>GET_USER_SETTINGS: the saved settings, else the characteristic's defaults.</summary>
        Private Function AnswerGetUserSettings(ByVal iRequest As Request) As XElement
            Dim lSettings As XElement = Nothing
            If Not mSettings.TryGetValue(iRequest.Value("IOBJNM") & "|" & iRequest.Value("HIENM"), lSettings) Then
                lSettings = Settings(iRequest, "", "0", "")
                lSettings.Element("T_ATRLIST").Add(AttributeSetting(iRequest.Value("IOBJNM"), Field(Characteristic(iRequest.Value("IOBJNM")), "CHAPRSNT")))
            End If
            Return <PAGE><%= lSettings %></PAGE>
        End Function

        ''' <summary>SAVE_USER_SETTINGS: keeps read mode, maximum rows, start mode and the attribute rows in their order.</summary>
        Private Function AnswerSaveUserSettings(ByVal iRequest As Request) As XElement
            Characteristic(iRequest.Value("IOBJNM"))
            Dim lMaxRows As Integer
            If Not Integer.TryParse(iRequest.Value("MAX_ROWS"), lMaxRows) Then Throw New BackendError("Maximum rows " & iRequest.Value("MAX_ROWS") & " is not a number")
            Dim lSettings As XElement = Settings(iRequest, iRequest.Value("F4MODE"), CStr(lMaxRows), iRequest.Value("START_MODE"))
            For k As Integer = 1 To iRequest.Count("ATTRIB_NAME")
                lSettings.Element("T_ATRLIST").Add(AttributeSetting(iRequest.Value("ATTRIB_NAME", k), iRequest.Value("PRSNT_TYPE", k)))
            Next
            mSettings(iRequest.Value("IOBJNM") & "|" & iRequest.Value("HIENM")) = lSettings
            Return Nothing
        End Function

        Private Shared Function Settings(ByVal iRequest As Request, ByVal iReadMode As String, ByVal iMaxRows As String, ByVal iStartMode As String) As XElement
            Return <S_USER_SETTINGS>
                       <IOBJNM><%= iRequest.Value("IOBJNM") %></IOBJNM>
                       <HIENM><%= iRequest.Value("HIENM") %></HIENM>
                       <F4MODE><%= iReadMode %></F4MODE>
                       <MAX_ROWS><%= iMaxRows %></MAX_ROWS>
                       <START_LEVEL></START_LEVEL>
                       <START_MODE><%= iStartMode %></START_MODE>
                       <T_ATRLIST/>
                   </S_USER_SETTINGS>
        End Function

        Private Shared Function AttributeSetting(ByVal iName As String, ByVal iPresentation As String) As XElement
            Return <RSVHS_S_ATRLIST><ATRINM><%= iName %></ATRINM><PRSNT><%= iPresentation %></PRSNT></RSVHS_S_ATRLIST>
        End Function

        ''' <summary>A field of an entry; "" when absent.</summary>
        Private Shared Function Item(ByVal iEntry As XElement, ByVal iName As String) As String
            Return If(CStr(iEntry.Element(iName)), "")
        End Function

        ''' <summary>The kept entries of the request's characteristic and the type, in kept order.</summary>
        Private Function Kept(ByVal iRequest As Request, ByVal iType As String) As IEnumerable(Of XElement)
            Characteristic(iRequest.Value("IOBJNM"))
            Return mPersonal.Where(Function(e) Item(e, "IOBJNM") = iRequest.Value("IOBJNM") AndAlso Item(e, "VALUESET_TYPE") = iType).ToList()
        End Function

        ''' <summary>
        ''' An entry is in scope when it belongs to the requested hierarchy (any for HIENM "",
        ''' HIER_VERSION compared when both are given) and, if PERS_LOW_FLAG conditions are sent,
        ''' meets one of them: same flag and sign, and an operator the parameter selection allows
        ''' (P, M single values EQ; I EQ or BT; others any).
        ''' </summary>
        Private Shared Function InScope(ByVal iEntry As XElement, ByVal iRequest As Request) As Boolean
            If iRequest.Value("HIENM") <> "" AndAlso Item(iEntry, "HIENM") <> iRequest.Value("HIENM") Then Return False
            If iRequest.Value("HIER_VERSION") <> "" AndAlso Item(iEntry, "HIEVERSION") <> "" AndAlso Item(iEntry, "HIEVERSION") <> iRequest.Value("HIER_VERSION") Then Return False
            Dim lConditions As Integer() = Enumerable.Range(1, iRequest.Count("PERS_LOW_FLAG")).Where(Function(i) iRequest.Value("PERS_LOW_FLAG", i) <> "").ToArray()
            Return lConditions.Length = 0 OrElse lConditions.Any(Function(i) iRequest.Value("PERS_LOW_FLAG", i) = Item(iEntry, "LOW_FLAG") AndAlso
                iRequest.Value("FILTER_SIGN", i) = Item(iEntry, "SIGN") AndAlso AllowsOperator(iRequest.Value("PERS_PARSEL", i), Item(iEntry, "OPT")))
        End Function

        Private Shared Function AllowsOperator(ByVal iParameterSelection As String, ByVal iOperator As String) As Boolean
            Select Case iParameterSelection
                Case "P", "M"
                    Return iOperator = "EQ"
                Case "I"
                    Return iOperator = "EQ" OrElse iOperator = "BT"
                Case Else
                    Return True
            End Select
        End Function

        Private Shared Function SameEntry(ByVal iKept As XElement, ByVal iSent As XElement) As Boolean
            If Item(iSent, "PERS_ID") <> "" AndAlso Item(iSent, "PERS_ID") = Item(iKept, "PERS_ID") Then Return True
            Return cIdentity.All(Function(f) Item(iKept, f) = Item(iSent, f))
        End Function

        Private Function NewEntry(ByVal iObject As String, ByVal iType As String, ByVal iLowFlag As String, ByVal iLowExt As String, ByVal iSetId As String, ByVal iSetText As String) As XElement
            mLastPersId += 1
            Return <ENTRY><IOBJNM><%= iObject %></IOBJNM><VALUESET_TYPE><%= iType %></VALUESET_TYPE><LOW_FLAG><%= iLowFlag %></LOW_FLAG><HIGH_FLAG>0</HIGH_FLAG>
                       <OPT>EQ</OPT><SIGN>I</SIGN><HIENM>!FLATLIST</HIENM><LOW_INT><%= iLowExt %></LOW_INT><LOW_INT_NC><%= iLowExt %></LOW_INT_NC><LOW_EXT><%= iLowExt %></LOW_EXT>
                       <VALUESET_ID><%= iSetId %></VALUESET_ID><VALUESET_TEXT><%= iSetText %></VALUESET_TEXT><PERS_ID><%= "P" & mLastPersId.ToString("0000") %></PERS_ID></ENTRY>
        End Function

        ''' <summary>
        ''' The entries sent as rows: a blank hierarchy is the flat list, missing internal values
        ''' are found from the external ones (an unknown value fails the call), a missing NC form
        ''' repeats the plain one, and an entry without an id gets a new one.
        ''' </summary>
        Private Function SentEntries(ByVal iRequest As Request, ByVal iType As String) As List(Of XElement)
            Dim lEntries As New List(Of XElement)
            For k As Integer = 1 To iRequest.Count("FILTER_OPTION")
                Dim lEntry As XElement = <ENTRY><IOBJNM><%= iRequest.Value("IOBJNM") %></IOBJNM><VALUESET_TYPE><%= iType %></VALUESET_TYPE></ENTRY>
                For i As Integer = 0 To cRowNames.GetLength(0) - 1
                    lEntry.Add(New XElement(cRowNames(i, 0), iRequest.Value(cRowNames(i, 1), k)))
                Next
                If Item(lEntry, "HIENM") = "" Then lEntry.SetElementValue("HIENM", "!FLATLIST")
                For Each lSide As String In New String() {"LOW", "HIGH"}
                    If Item(lEntry, lSide & "_INT") = "" AndAlso Item(lEntry, lSide & "_INT_NC") = "" AndAlso Item(lEntry, lSide & "_EXT") <> "" Then
                        Dim lRow As DataRow = ValueRow(lEntry, "EXT", Item(lEntry, lSide & "_EXT"))
                        If lRow Is Nothing Then Throw New BackendError("Value " & Item(lEntry, lSide & "_EXT") & " of " & Item(lEntry, "IOBJNM") & " does not exist")
                        lEntry.SetElementValue(lSide & "_INT", Field(lRow, "KEY") & Field(lRow, "CHAVL"))
                    End If
                    If Item(lEntry, lSide & "_INT_NC") = "" Then lEntry.SetElementValue(lSide & "_INT_NC", Item(lEntry, lSide & "_INT"))
                    If Item(lEntry, lSide & "_INT") = "" Then lEntry.SetElementValue(lSide & "_INT", Item(lEntry, lSide & "_INT_NC"))
                Next
                If Item(lEntry, "PERS_ID") = "" AndAlso iRequest.Value("CMD") <> "DELETE_FAVOURITES" Then
                    mLastPersId += 1
                    lEntry.SetElementValue("PERS_ID", "P" & mLastPersId.ToString("0000"))
                End If
                lEntries.Add(lEntry)
            Next
            Return lEntries
        End Function

        ''' <summary>
        ''' The data row of an entry's value found by internal (KEY) or external (EXT) value: a VALUE
        ''' row of the characteristic, for a hierarchy node else a NODE row of its hierarchy.
        ''' </summary>
        Private Function ValueRow(ByVal iEntry As XElement, ByVal iColumn As String, ByVal iValue As String) As DataRow
            If iValue = "" Then Return Nothing
            Dim lRows As DataRow() = Rows("VALUE", "IOBJNM", Item(iEntry, "IOBJNM"), iColumn, iValue)
            If lRows.Length = 0 AndAlso Item(iEntry, "LOW_FLAG") = "3" Then lRows = Rows("NODE", "HIENM", Item(iEntry, "HIENM"), If(iColumn = "EXT", "CHAVL_EXT", "CHAVL"), iValue)
            Return lRows.FirstOrDefault()
        End Function

        ''' <summary>A PAGE with S_PERS_VALUES: the entries with external values and texts from the data.</summary>
        Private Function PersValuesPage(ByVal iRequest As Request, ByVal iEntries As IEnumerable(Of XElement)) As XElement
            Dim lRows As New XElement("T_PERS_VALUES")
            For Each lEntry As XElement In iEntries
                Dim lReply As New XElement("RSD_SX_PERS_VALUE", From f In cReplyFields Select New XElement(f, Item(lEntry, f)))
                For Each lSide As String In New String() {"LOW", "HIGH"}
                    Dim lRow As DataRow = ValueRow(lEntry, "KEY", Item(lEntry, lSide & "_INT"))
                    If Item(lEntry, lSide & "_EXT") = "" Then lReply.SetElementValue(lSide & "_EXT", Field(lRow, "EXT") & Field(lRow, "CHAVL_EXT"))
                    lReply.SetElementValue(lSide & "_EXT_NC", Item(lReply, lSide & "_EXT"))
                    Dim lLong As String = If(Item(lEntry, "LOW_FLAG") = "4" AndAlso lSide = "LOW", Item(lEntry, "VALUESET_TEXT"), Field(lRow, "TXTLG"))
                    lReply.Add(<<%= lSide & "_TEXT" %>><TXTSH><%= Field(lRow, "TXTSH") %></TXTSH><TXTMD><%= Field(lRow, "TXTMD") %></TXTMD><TXTLG><%= lLong %></TXTLG></>)
                Next
                lRows.Add(lReply)
            Next
            Return <PAGE><S_PERS_VALUES><IOBJNM><%= iRequest.Value("IOBJNM") %></IOBJNM><VALUESETNM><%= iRequest.Value("PERS_SET_ID") %></VALUESETNM>
                       <HIENM><%= iRequest.Value("HIENM") %></HIENM><%= lRows %><T_NON_TXT_VALUES/></S_PERS_VALUES></PAGE>
        End Function

    End Class

End Namespace
