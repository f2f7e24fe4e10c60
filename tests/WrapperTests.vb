Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.Communication.RZX0

''' <summary>The backend wrappers of SelRfcInterface, server capabilities and the local cache interface.</summary>
Public Class WrapperTests

    ''' <summary>Connects the backend stand-in to the tests' data with another server version.</summary>
    Friend Shared Sub ConnectVersion(ByVal iVersion As String)
        ' The test data file is read from the folder of the assembly that holds Backend.
        Dim lData As New DataSet("BACKEND")
        lData.ReadXml(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Backend).Assembly.CodeBase).LocalPath), "data.xml"))
        ' Only the first SERVER row's VERSION changes; the rest of the data stays as loaded.
        lData.Tables("SERVER").Rows(0)("VERSION") = iVersion
        ' Each version is written to its own temporary file, so an empty version writes data_.xml.
        Dim lFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "data_" & iVersion & ".xml")
        lData.WriteXml(lFile)
        ' The cache is cleared before connecting, so results read under the previous version are
        ' not served under the new one.
        SELDataCache.ClearCache()
        CommunicationFactory.Connect(lFile)
    End Sub

    ''' <summary>
    ''' Runs a call on another thread; gives the title and text of the message box it shows (closed
    ''' here), or Nothing, and what the call threw.
    ''' </summary>
    Friend Shared Function MessageShown(ByVal iCall As Action, Optional ByRef eError As Exception = Nothing) As String()
        Dim lError As Exception = Nothing
        ' The call runs on a background thread so this thread can poll for the box while the call
        ' blocks on it; the thread does not keep the process alive if it hangs.
        Dim lThread As New Threading.Thread(Sub()
                                                Try
                                                    iCall()
                                                Catch ex As Exception
                                                    ' Whatever the call throws is caught in the closure
                                                    ' and handed back through eError after the join, not
                                                    ' rethrown.
                                                    lError = ex
                                                End Try
                                            End Sub) With {.IsBackground = True}
        lThread.Start()
        Dim lShown As String() = Nothing
        ' Polling ends at the first box found or when the call ends without one, in which case
        ' lShown stays Nothing; a second box from the same call is not captured.
        While lThread.IsAlive AndAlso lShown Is Nothing
            Threading.Thread.Sleep(50)
            If Application.OpenForms.Count > 0 Then
                ' The first open form is taken to be the box.
                Dim lBox As Form = Application.OpenForms(0)
                ' The body text is read by reflection from the box form's non-public instance
                ' field msgbox_text, so a box form without that field makes this line throw.
                lShown = {lBox.Text, CStr(lBox.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(lBox))}
                ' Close is marshalled onto the box's own thread through Invoke, which lets the
                ' blocked call go on.
                lBox.Invoke(Sub() lBox.Close())
            End If
        End While
        ' The call must finish within ten seconds of the box closing, and eError is set only after
        ' the join, so it is never read while the thread may still write it.
        Assert.True(lThread.Join(10000))
        eError = lError
        Return lShown
    End Function

    ''' <summary>Records each request text and hands it on to SelRfcInterface.</summary>
    Private Class Recorder
        Implements ISelRFCInterface
        ''' <summary>
        ''' Requests are recorded in the order they are sent, so Inputs(0) is the first one.
        ''' </summary>
        Public ReadOnly Inputs As New List(Of String)
        ''' <summary>
        ''' Every call is passed on to a real SelRfcInterface, so the code under test still gets its
        ''' data.
        ''' </summary>
        Private ReadOnly mInterface As New SelRfcInterface

        Public Sub SAPNetInterfaceGet(iInput As String, ByRef eOutPut As String, ByRef eRaw() As Byte, Optional iInfoObjName As String = "Dummy", Optional iMethodname As String = "SAPNetInterfaceGet") Implements ISelRFCInterface.SAPNetInterfaceGet
            Inputs.Add(iInput)
            mInterface.SAPNetInterfaceGet(iInput, eOutPut, eRaw, iInfoObjName, iMethodname)
        End Sub

        Public Sub SAPVariablesGet(ByRef itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, ByRef etValueVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, ByRef etVersVars As RSZX_VARIABLESTable, ByRef etDateVars As RSZX_VARIABLESTable, ByRef eSubRc As Integer, iInitTables As Boolean) Implements ISelRFCInterface.SAPVariablesGet
            ' Variable reads are passed on without being recorded.
            mInterface.SAPVariablesGet(itParams, etParams, etValueVars, etHNodeVars, etHierVars, etVersVars, etDateVars, eSubRc, iInitTables)
        End Sub
    End Class

    <Fact>
    Public Sub SingleInfoObjectGiveTextsAndCompounds()
        Backend.Connect()
        Dim lText As String = "", ltCobPro As RSZ_X_COBPROTable = Nothing, ltCmp As RSZ_X_IOBJ_CMPTable = Nothing, lSubRc As Integer
        SelRfcInterface.SAPSingleInfoObjectGet("0CUSTOMER", "A", lText, ltCobPro, ltCmp, lSubRc)
        ' A zero return code marks success; the long text comes back both in the COBPRO row and in
        ' lText, and 0CUSTOMER has no compounds, so the compound table is empty.
        Assert.Equal(0, lSubRc)
        Assert.Equal("Customer", ltCobPro(0).TXTLG)
        Assert.Equal("Customer", lText)
        Assert.Empty(ltCmp)
    End Sub

    <Fact>
    Public Sub ValuesGetFiltersLimitsAndGivesAttributes()
        Backend.Connect()
        ' MAXROWS caps the rows returned at two.
        Dim ltParams As New RSZX_IPAR_VAL_GETTable From {New RSZX_IPAR_VAL_GET With {.IOBJNM = "0CUSTOMER", .MAXROWS = "2"}}
        Dim ltAttr As New RSZX_ATTRINMTable From {New RSZX_ATTRINM With {.ATTRINM = "0COUNTRY"}}
        ' The include range 1001 to 1005 is narrowed by excluding the pattern *1002.
        Dim ltSelOpt As New RSZX_SELOPTTable From {New RSZX_SELOPT With {.SIGN = "I", .OPTION = "BT", .LOW = "0000001001", .HIGH = "0000001005"},
                                                   New RSZX_SELOPT With {.SIGN = "E", .OPTION = "CP", .LOW = "*1002"}}
        Dim ltEParams As RSZX_EPAR_VAL_GETTable = Nothing, ltValues As RSZX_CHAVLKEYTEXTTable = Nothing, ltAtrValues As RSZX_VALUESTable = Nothing, lSubRc As Integer
        SelRfcInterface.SAPValuesGet(ltParams, ltAttr, ltSelOpt, ltEParams, ltValues, ltAtrValues, lSubRc, False)
        Assert.Equal(0, lSubRc)
        ' COUNT reports four matches while only the first two rows, 1001 and 1003, are returned,
        ' so the count is not capped by MAXROWS.
        Assert.Equal("4", ltEParams(0).COUNT)
        Assert.Equal({"1001", "1003"}, ltValues.Select(Function(v) v.CHAVL_EXT).ToArray())
        Assert.Equal("Becker Trading GmbH", ltValues(0).TXTLG)
        ' Attribute values come back keyed by the internal key, here 0COUNTRY for 1001.
        Assert.Equal({"0000001001:DE"}, ltAtrValues.Select(Function(a) a.CHAVL & ":" & a.VALUE).ToArray())
    End Sub

    <Fact>
    Public Sub HierLevelGetGivesNodesDownToTheLevel()
        Backend.Connect()
        Dim ltParams As New RSZX_IPAR_HLVL_GETTable From {New RSZX_IPAR_HLVL_GET With {.IOBJNM = "0CUSTOMER", .HIENM = "REGIONS", .LEVEL = "2"}}
        Dim ltEParams As RSZX_EPAR_HLVL_GETTable = Nothing, ltNodes As RSZX_HVALUESTable = Nothing, lSubRc As Integer
        ' With the last argument True no node table is returned, so ltNodes stays Nothing; with
        ' False the nodes are filled.
        SelRfcInterface.SAPHierLevelGet(ltParams, ltEParams, ltNodes, lSubRc, True)
        Assert.Null(ltNodes)
        SelRfcInterface.SAPHierLevelGet(ltParams, ltEParams, ltNodes, lSubRc, False)
        Assert.Equal({"WORLD", "EUROPE", "AMERICA"}, ltNodes.Select(Function(n) n.CHAVL).ToArray())
        ' Down to level 2 this gives WORLD at level 1 and EUROPE and AMERICA at level 2, with
        ' levels as strings.
        Assert.Equal({"1", "2", "2"}, ltNodes.Select(Function(n) n.TLEVEL).ToArray())
    End Sub

    <Fact>
    Public Sub Info4SelectorGivesAttributesAndHierarchies()
        Backend.Connect()
        Dim ltParams As New RSZX_IPAR_I4SEL_GETTable From {New RSZX_IPAR_I4SEL_GET With {.IOBJNM = "0CUSTOMER"}}
        Dim ltEParams As RSZX_EPAR_I4SEL_GETTable = Nothing, ltAttr As RSZX_ATTRIBUTETable = Nothing, ltHier As RSZX_HIERARCHYTable = Nothing, lSubRc As Integer
        ' One call returns both the attribute and the hierarchy lists of 0CUSTOMER, in the order
        ' asserted below.
        SelRfcInterface.SAPInfo4SelectorGet(ltParams, ltEParams, ltAttr, ltHier, lSubRc, False)
        Assert.Equal({"Country", "City"}, ltAttr.Select(Function(a) a.TXTLG).ToArray())
        Assert.Equal({"REGIONS", "SALESORG"}, ltHier.Select(Function(h) h.HIENM).ToArray())
    End Sub

    <Fact>
    Public Sub MemberTextGivesKeyAndText()
        Backend.Connect()
        Dim lExt As String = "1001", lText As String = "", lInt As String = "", lSubRc As Integer
        ' The external key 1001 comes back as the ten-digit internal key together with its text.
        SelRfcInterface.SAPMemberTextGet(True, "0CUSTOMER", "E", lExt, lText, lInt, Nothing, lSubRc)
        Assert.Equal({"0000001001", "Becker Trading GmbH"}, {lInt, lText})
        lExt = "DE"
        ' The 740 variant takes an RSR_X_DEPTable where the older call took Nothing, and fills the
        ' same outputs.
        SelRfcInterface.SAPMemberTextGet740(True, "0COUNTRY", "E", lExt, lText, lInt, New RSR_X_DEPTable, lSubRc)
        Assert.Equal({"DE", "Federal Republic of Germany"}, {lInt, lText})
    End Sub

    <Fact>
    Public Sub MultiMemberTextFillsEachMember()
        Backend.Connect()
        ' The customer is checked for existence ("X") while the city is not, and both get their
        ' internal keys filled.
        Dim ltMembers As New RSZX_MEMBERTable From {New RSZX_MEMBER With {.IOBJNM = "0CUSTOMER", .MEMBER_EXT = "1000", .CHECK_EXISTANCE = "X"},
                                                    New RSZX_MEMBER With {.IOBJNM = "0CITY", .MEMBER_EXT = "Paris", .CHECK_EXISTANCE = ""}}
        Dim lSubRc As Integer
        SelRfcInterface.SAPMultiMemberTextGet(New RSZX_IPAR_MMTEXT_GETTable, New RSZX_EPAR_MMTEXT_GETTable, New RSRDEPTable, ltMembers, lSubRc, False)
        Assert.Equal({"0000001000", "Paris"}, ltMembers.Select(Function(m) m.MEMBER_INT).ToArray())
        ' The member table is changed and read in place, so after MEMBER_EXT becomes 1011 the 740
        ' call writes the new text into the same row.
        ltMembers(0).MEMBER_EXT = "1011"
        SelRfcInterface.SAPMultiMemberTextGet740(New RSZX_IPAR_MMTEXT_GETTable, New RSZX_EPAR_MMTEXT_GETTable, New RSR_X_DEPTable, ltMembers, lSubRc, False)
        Assert.Equal("Meyer Maschinen AG", ltMembers(0).MEMBER_TXTLG)
    End Sub

    <Fact>
    Public Sub MemberThatDoesNotExist()
        Backend.Connect()
        Dim lExt As String = "9999", lText As String = "old", lInt As String = "old", lSubRc As Integer
        ' With the existence check on, the unknown 9999 gives return code 1 and leaves the
        ' internal key and text as "old".
        SelRfcInterface.SAPMemberTextGet(True, "0CUSTOMER", "E", lExt, lText, lInt, Nothing, lSubRc)
        Assert.Equal({1, "old", "old"}, New Object() {lSubRc, lInt, lText})
        ' The code is reset first so the assertion below shows the second call setting 0 itself.
        lSubRc = 0
        ' Without the check the call succeeds, copies the external key to the internal one and
        ' empties the text.
        SelRfcInterface.SAPMemberTextGet(False, "0CUSTOMER", "E", lExt, lText, lInt, Nothing, lSubRc)
        Assert.Equal({0, "9999", ""}, New Object() {lSubRc, lInt, lText})
    End Sub

    <Fact>
    Public Sub FailingWrapperShowsTheBackendMessage()
        Backend.Connect()
        Dim lSubRc As Integer
        Dim lError As Exception = Nothing
        ' A failed read shows a box with the backend's message instead of throwing, and still sets
        ' return code 1.
        Dim lShown As String() = MessageShown(Sub() SelRfcInterface.SAPSingleInfoObjectGet("0NOTHING", "A", "", Nothing, Nothing, lSubRc), lError)
        Assert.Null(lError)
        Assert.Equal({"Reading data for info object", "Characteristic 0NOTHING does not exist"}, lShown)
        Assert.Equal(1, lSubRc)
        ' After reconnecting with an empty server version, the same failure shows the generic text
        ' instead of the backend's message.
        ConnectVersion("")
        lShown = MessageShown(Sub() SelRfcInterface.SAPSingleInfoObjectGet("0NOTHING", "A", "", Nothing, Nothing, lSubRc), lError)
        Assert.Null(lError)
        Assert.Equal("Operation failed! No detailed error information from backend available", lShown(1))
    End Sub

    <Fact>
    Public Sub CapabilitiesFollowTheServerVersion()
        ' Each case is a version and the expected isEHP1, isParameterEscaping and isSELDR flags:
        ' 70118 sets all three, 70117 drops SELDR, 70016 keeps only parameter escaping, and 70015
        ' sets none.
        For Each lCase As String() In {New String() {"70118", "True True True"}, New String() {"70117", "True True False"},
                                       New String() {"70016", "False True False"}, New String() {"70015", "False False False"}}
            ConnectVersion(lCase(0))
            Assert.Equal(lCase(1), SELCapabilities.isEHP1() & " " & SELCapabilities.isParameterEscaping() & " " & SELCapabilities.isSELDR())
        Next
    End Sub

    <Fact>
    Public Sub LoadValuesSendsVariableOrSelDrRows()
        ' The value help parameters carry the variable ZCUST_EU with handle 7, a key date, and one
        ' SelDr row restricting 0COUNTRY to DE.
        Dim lVH As New SelVHParameters.Sel_VHParameters
        lVH.VAR_ID.VNAM = "ZCUST_EU"
        lVH.VAR_ID.HANDLE = "7"
        lVH.KEY_DATE = "2026-01-31"
        lVH.SelDr = {New SelVHParameters.Sel_SelDr With {.CHANM = "0COUNTRY", .EqSids = {}, .TableDr = {},
                         .NODEDR = New SelVHParameters.Sel_NodeDescription With {.NodeDrs = {}},
                         .RANGE = New SelVHParameters.Sel_Range With {.Range = {New SelVHParameters.Sel_RangeSID With {.SIGN = "I", .OPT = "EQ", .LOW = "DE"}}}}}
        For Each lVersion As String In {"70118", "70117"}
            ConnectVersion(lVersion)
            ' The context is built after ConnectVersion, so each version gets a fresh selection
            ' object.
            Dim lObject As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER").SelectionObject
            lObject.VHParameters = New SelVHParameters(lVH)
            ' The object's session handle 3 is set apart from the VH handle 7 to show which one
            ' each version sends.
            lObject.SessionHandle = "3"
            Dim lRecorder As New Recorder
            ' LoadValues goes through the Recorder so the request it builds can be read back.
            Call New SelGetMetaData(lRecorder).LoadValues(lObject, Nothing, lObject.Attributes)
            ' The first recorded request is read back field by field.
            Dim lSent As New Request(lRecorder.Inputs(0), True)
            If lVersion = "70118" Then
                ' For 70118 the request carries the variable name, the VH handle, the key date
                ' without hyphens, and no SelDr row.
                Assert.Equal({"ZCUST_EU", "7", "20260131", ""}, {lSent.Value("VARNM"), lSent.Value("HANDLE"), lSent.Value("KEY_DATE_GIVEN"), lSent.Value("SELDR_CHANM", 1)})
            Else
                ' For 70117 it carries no variable name, the session handle, and SelDr rows: the
                ' characteristic in row 1, with DE under both the field suffixed by the
                ' characteristic and the plain field in row 2.
                Assert.Equal({"", "3", "0COUNTRY", "DE", "DE"}, {lSent.Value("VARNM"), lSent.Value("HANDLE"), lSent.Value("SELDR_CHANM", 1), lSent.Value("SELDR_RANGE_LOW_0COUNTRY", 1), lSent.Value("SELDR_RANGE_LOW", 2)})
            End If
        Next
    End Sub

    ''' <summary>
    ''' In a fresh current directory, writes the cache file of 0CUSTOMER at the relative path the code
    ''' names (C:\SelectorCache\Cache_0CUSTOMER.xml: one file name under Mono, a folder C: with
    ''' MONO_IOMAP=all), serving meta data, the value structure, the values and the variables.
    ''' </summary>
    <Fact>
    Public Sub LocalCacheServesMetaDataValuesAndVariables()
        ' Logging off and clearing the cache means the values below can come only from the local
        ' cache file.
        CommunicationFactory.LogOff()
        SELDataCache.ClearCache()
        ' The meta data page gives 0CUSTOMER its long text, read mode and supported options.
        Dim lMeta = <PAGE><S_META_DATA><T_META_DATA><RSMD_RS_SX_METADATA><IOBJNM>0CUSTOMER</IOBJNM><IOBJ_TEXT>Customer</IOBJ_TEXT><ROLE>IOBJ</ROLE>
                        <SX_TXTLG_EXISTS><T_SUPPORTED_SELOPTS><RALDB_OPTI>EQ</RALDB_OPTI></T_SUPPORTED_SELOPTS><SUPPORTS_RETURN>X</SUPPORTS_RETURN></SX_TXTLG_EXISTS>
                    </RSMD_RS_SX_METADATA></T_META_DATA><T_READ_MODES><RSMD_RS_S_READ_MODE><READ_MODE>M</READ_MODE></RSMD_RS_S_READ_MODE></T_READ_MODES>
                    <T_OTHER_METADATA><CHABASNM>0CUSTOMER</CHABASNM><F4QUERYEXEC>M</F4QUERYEXEC></T_OTHER_METADATA></S_META_DATA></PAGE>
        ' The structure puts the internal key at position 1 and the long text at position 2,
        ' matching the K and T of each value item.
        Dim lStructure = <PAGE><T_DYNDATA_STRUCTURE>
                             <RSMD_RS_SH_IOBJNM_POS><IOBJNM>0CUSTOMER</IOBJNM><ROLE>IOBJ</ROLE><PRSNT>INT</PRSNT><POSITION>1</POSITION></RSMD_RS_SH_IOBJNM_POS>
                             <RSMD_RS_SH_IOBJNM_POS><IOBJNM>0CUSTOMER</IOBJNM><ROLE>IOBJ</ROLE><PRSNT>TXTLG</PRSNT><POSITION>2</POSITION></RSMD_RS_SH_IOBJNM_POS>
                         </T_DYNDATA_STRUCTURE></PAGE>
        Dim lValues = <PAGE><item><K>0000001000</K><T>Miller Limited</T></item><item><K>0000001001</K><T>Becker Trading GmbH</T></item></PAGE>
        Dim lVariables = <VARIABLES><VALUEVARS><VARUNIID>VAR0001</VARUNIID><VNAM>ZCUST_EU</VNAM><TEXT>European customers</TEXT><VPROCTP>0</VPROCTP><FLAGR>1</FLAGR></VALUEVARS></VARIABLES>
        ' Each element is named after the call it answers (LoadInfoObject, LoadValues1 and
        ' LoadValues2, SAPVariablesGet), with the page stored as text in OutPut.
        Dim lCache = <Cache_0CUSTOMER><LoadInfoObject><OutPut><%= lMeta.ToString %></OutPut></LoadInfoObject>
                         <LoadValues1><OutPut><%= lStructure.ToString %></OutPut></LoadValues1><LoadValues2><OutPut><%= lValues.ToString %></OutPut></LoadValues2>
                         <SAPVariablesGet><OutPut><%= lVariables.ToString %></OutPut></SAPVariablesGet></Cache_0CUSTOMER>
        Dim lDirectory As String = Environment.CurrentDirectory
        Dim lTemp As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        ' A fresh temporary current directory keeps the relative cache path away from other runs.
        Environment.CurrentDirectory = lTemp
        Try
            IO.Directory.CreateDirectory(IO.Path.Combine("C:", "SelectorCache"))
            IO.File.WriteAllText("C:\SelectorCache\Cache_0CUSTOMER.xml", lCache.ToString)
            Dim lSource As New SelGetMetaData(New SELLocalRFCInterface)
            Dim lObject As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER").SelectionObject
            lSource.LoadInfoObject("0CUSTOMER", lObject)
            Assert.Equal("Customer", lObject.LongText)
            lSource.LoadValues(lObject, Nothing, lObject.Attributes)
            Assert.Equal({2, "Becker Trading GmbH"}, New Object() {lSource.Values.Count, lSource.Values(1).LongText})
            lSource.LoadVariables(lObject)
            Assert.Equal("ZCUST_EU", lSource.Variables(0).TechName)
            Dim lOutPut As String = "unchanged"
            ' With no LoadHierarchies entry in the file, the output is left as it was.
            Call New SELLocalRFCInterface().SAPNetInterfaceGet("", lOutPut, Nothing, "0CUSTOMER", "LoadHierarchies")
            Assert.Equal("unchanged", lOutPut)
            ' A third structure position for attribute 0COUNTRY, while each item still has only K
            ' and T, makes the next LoadValues throw IndexOutOfRangeException.
            lCache.<LoadValues1>.<OutPut>.Value = lStructure.ToString.Replace("</T_DYNDATA_STRUCTURE>", "<RSMD_RS_SH_IOBJNM_POS><IOBJNM>0COUNTRY</IOBJNM><ROLE>ATTR</ROLE><PRSNT>INT</PRSNT><POSITION>3</POSITION></RSMD_RS_SH_IOBJNM_POS></T_DYNDATA_STRUCTURE>")
            IO.File.WriteAllText("C:\SelectorCache\Cache_0CUSTOMER.xml", lCache.ToString)
            Assert.ThrowsAny(Of IndexOutOfRangeException)(Sub() lSource.LoadValues(lObject, Nothing, lObject.Attributes))
            Dim lMissing As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0COUNTRY").SelectionObject
            ' 0COUNTRY has no cache file, so loading it throws an IOException.
            Assert.ThrowsAny(Of IO.IOException)(Function() lSource.LoadInfoObject("0COUNTRY", lMissing))
        Finally
            ' The current directory is restored before the temporary folder is deleted, so the
            ' folder is no longer current when it goes.
            Environment.CurrentDirectory = lDirectory
            IO.Directory.Delete(lTemp, True)
        End Try
    End Sub

End Class
