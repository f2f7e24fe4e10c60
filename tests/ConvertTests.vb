''' <summary>
''' Tests SELConvert, which converts between ABAP-style texts (flags, signed numbers, dates,
''' one-letter codes) and the selector's enums, values, keys and display strings. Most tests use
''' Customer for a 0CUSTOMER object from a default Query Designer context. They pass typed text
''' through Parse and compare each parsed field with an expected string. Only the last test calls
''' Backend.Connect, then loads the object, its hierarchies and its nodes before converting a node.
''' Tests in the assembly run one at a time, which matters because Connect clears a shared reply
''' cache.
''' </summary>
Public Class ConvertTests
    ''' <summary>
    ''' Parse converts text against this object, so every parsed value carries InfoObjectName
    ''' 0CUSTOMER, as TypedTextBecomesSelections checks.
    ''' </summary>
    Private Shared Function Customer() As ISelInfoObject
        Return SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER").SelectionObject
    End Function

    ''' <summary>
    ''' Uses the short overload; TypedTextBecomesSelections shows that ';' separates entries there.
    ''' </summary>
    Private Shared Function Parse(ByVal iText As String) As ISelFullSelectedValues
        Return SELConvert.ToSelectedValues(iText, Customer())
    End Function

    <Fact>
    Public Sub AbapPrimitivesRoundTrip()
        ' X reads as true and a blank as false, following the ABAP flag convention.
        Assert.True(SELConvert.ToBoolean("X"))
        Assert.False(SELConvert.ToBoolean(" "))
        Assert.Equal("X", SELConvert.ToAbap(True))
        ' The sign follows the digits, so "42-" reads as -42 and -42 writes back as "42-".
        Assert.Equal(-42, SELConvert.ToInteger("42-"))
        Assert.Equal("42-", SELConvert.ToAbap(-42))
        ' The width overload pads with leading zeros, so 7 at width 3 gives "007".
        Assert.Equal("007", SELConvert.ToAbap(7, 3))
        Assert.Equal(New Date(2026, 3, 1), SELConvert.ToDate("20260301"))
        Assert.Equal("20260301", SELConvert.ToAbap(New Date(2026, 3, 1)))
        ' The all-zero date does not throw; it reads as Date.MinValue.
        Assert.Equal(Date.MinValue, SELConvert.ToDate("00000000"))
        ' Times use HHmmss, so "093005" is 9 hours, 30 minutes and 5 seconds.
        Assert.Equal(New TimeSpan(9, 30, 5), SELConvert.ToTime("093005"))
        Assert.Equal("093005", SELConvert.ToAbap(New TimeSpan(9, 30, 5)))
        ' ToDateFormat and ToDateString take a .NET format pattern, so ddMMyyyy reads the day
        ' first.
        Assert.Equal(New Date(2026, 3, 1), SELConvert.ToDateFormat("01032026", "ddMMyyyy"))
        Assert.Equal("2026-03-01", SELConvert.ToDateString(New Date(2026, 3, 1), "yyyy-MM-dd"))
    End Sub

    <Fact>
    Public Sub BadDateFallsBackToToday()
        ' An impossible day, the 31st of February, does not throw: ToDateFormat returns today's
        ' date, and a null text does the same.
        Assert.Equal(Date.Today, SELConvert.ToDateFormat("31022026", "ddMMyyyy"))
        Assert.Equal(Date.Today, SELConvert.ToDateFormat(Nothing, "ddMMyyyy"))
    End Sub

    <Fact>
    Public Sub CodeTablesRoundTrip()
        ' Each of the nine operator codes must come back unchanged after going to the enum and
        ' back.
        For Each lCode As String In New String() {"EQ", "BT", "CP", "GE", "LE", "GT", "LT", "NE", "NB"}
            Assert.Equal(lCode, SELConvert.ToAbap(SELConvert.ToOperatorType(lCode)))
        Next
        Assert.Equal(SELTSignType.Excluding, SELConvert.ToSignType("E"))
        Assert.Equal("I", SELConvert.ToAbap(SELTSignType.Including))
        Assert.Equal(SELTPersValFlag.HierNode, SELConvert.ToPersValFlag("3"))
        Assert.Equal("2", SELConvert.ToAbap(SELTPersValFlag.Variable))
        Assert.Equal("R", SELConvert.ToAbap(SELConvert.ToStartMode("R")))
        Assert.Equal(SELTReadMode.Query, SELConvert.ToReadMode("Q"))
        Assert.Equal("D", SELConvert.ToAbap(SELTReadMode.Dimension))
        Assert.Equal(SELTPresFormat.LongText, SELConvert.ToPresentationFormat("TXTLG"))
        Assert.Equal("EXT", SELConvert.ToAbap(SELTPresFormat.External))
        ' MediumText goes to its presentation format and back to MediumText.
        Assert.Equal(SELTTextType.MediumText, SELConvert.ToTextType(SELConvert.ToPresentationFormat(SELTTextType.MediumText)))
        Assert.Equal("3", SELConvert.ToAbap(SELConvert.ToVariableType("3")))
        Assert.Equal(SELTParameterSelection.Interval, SELConvert.ToParameterSelection("I"))
        Assert.Equal("M", SELConvert.ToAbap(SELConvert.ToParameterSelection("M")))
        ' An unknown code does not throw; ToOperatorType gives the enum value -1.
        Assert.Equal(-1, CInt(SELConvert.ToOperatorType("XX")))
        ' Known codes set their flags and XX is skipped, so only Equal and ContainsPattern are set
        ' and Between and NotEqual stay clear.
        Dim lOps As SelAllowedOperators = SELConvert.ToAllowedOperators(New String() {"EQ", "CP", "XX"})
        Assert.True(lOps.Equal AndAlso lOps.ContainsPattern)
        Assert.False(lOps.Between Or lOps.NotEqual)
        Assert.Equal("BT", SelOperator.GetSelOptOperatorType(New SelOperator(SELTOperatorType.Between).OperatorType))
        Assert.Equal("Less Than", New SelOperator(SELTOperatorType.LessThan).DisplayText)
    End Sub

    <Fact>
    Public Sub ReadModePolicyFallsBack()
        ' VB takes the upper bound, so (1) gives two elements: master data and dimension.
        Dim lModes() As BExSelectorDeSer_ReadMode = New BExSelectorDeSer_ReadMode(1) {}
        lModes(0).READ_MODE = "M"
        lModes(1).READ_MODE = "D"
        Dim lObject As ISelInfoObject = Customer()
        lObject.AllowedReadModes = SELConvert.ToAllowedReadModes(lModes)
        Assert.Equal(New SELTReadMode() {SELTReadMode.MasterData, SELTReadMode.Dimension}, lObject.AllowedReadModes)
        Assert.False(SELConvert.IsReadModeAllowed(lObject.AllowedReadModes, SELTReadMode.Query))
        ' The second mode wins unless it is Default, in which case the first is kept.
        Assert.Equal(SELTReadMode.Query, SELConvert.ToCorrectReadMode(SELTReadMode.MasterData, SELTReadMode.Query))
        Assert.Equal(SELTReadMode.MasterData, SELConvert.ToCorrectReadMode(SELTReadMode.MasterData, SELTReadMode.Default))
        ' A mode outside the allowed list falls back: Query becomes Dimension and Planning becomes
        ' MasterData.
        SELConvert.SetReadMode(lObject, SELTReadMode.Query)
        Assert.Equal(SELTReadMode.Dimension, lObject.ReadMode)
        SELConvert.SetReadMode(lObject, SELTReadMode.Planning)
        Assert.Equal(SELTReadMode.MasterData, lObject.ReadMode)
        ' The result depends on the info provider: with none set, Query gives MasterData, and with
        ' CUBE1 set, the same call gives Dimension.
        SELConvert.SetUserReadMode(lObject, SELTReadMode.Query)
        Assert.Equal(SELTReadMode.MasterData, lObject.UserSetReadMode)
        lObject.InfoProviderName = "CUBE1"
        SELConvert.SetUserReadMode(lObject, SELTReadMode.Query)
        Assert.Equal(SELTReadMode.Dimension, lObject.UserSetReadMode)
        ' Attributes resets the user setting to Default.
        SELConvert.SetUserReadMode(lObject, SELTReadMode.Attributes)
        Assert.Equal(SELTReadMode.Default, lObject.UserSetReadMode)
    End Sub

    <Fact>
    Public Sub PresentationTextsValuesAndImages()
        Dim lPresentation As SELTPresentation
        Dim lTextType As SELTTextType
        ' C splits into TextKey with medium text, and joining the two gives C again.
        SELConvert.ToPresentationType("C", lPresentation, lTextType)
        Assert.Equal(SELTPresentation.TextKey, lPresentation)
        Assert.Equal(SELTTextType.MediumText, lTextType)
        Assert.Equal("C", SELConvert.ToAbap(lPresentation, lTextType))
        Assert.Equal("1", SELConvert.ToAbap(SELTPresentation.Text, SELTTextType.Default))
        ' The texts are set by hand so the presentation strings can be checked against known
        ' values.
        Dim lRange As ISelFullSelectedValue = Parse("A-C")(0)
        lRange.ValueLowText = "Alpha"
        lRange.ValueHighText = "Gamma"
        ' KeyText on a range shows both keys first, then both texts in brackets separated by ';'.
        Assert.Equal("A-C[Alpha;Gamma]", SELConvert.ToPresentationValue(lRange, SELTPresentation.KeyText))
        lRange.ValueOperator = "EQ"
        ' With EQ only the low side is shown; TextKey puts the text first and the key in brackets.
        Assert.Equal("Alpha[A]", SELConvert.ToPresentationValue(lRange, SELTPresentation.TextKey))
        ' ToPresentationInterval shows both ends even under EQ: each key with its own bracketed
        ' text, or the texts joined by ':' for Text.
        Assert.Equal("A[Alpha]C[Gamma]", SELConvert.ToPresentationInterval(lRange, SELTPresentation.KeyText))
        Assert.Equal("Alpha:Gamma", SELConvert.ToPresentationInterval(lRange, SELTPresentation.Text))
        Assert.False(String.IsNullOrEmpty(SELConvert.ToScreenPresentationText(SELTPresentation.Key)))
        Assert.False(String.IsNullOrEmpty(SELConvert.ToScreenPresentationFormat(SELTPresFormat.LongText)))
        ' SID has no screen text, unlike Key and LongText.
        Assert.Equal("", SELConvert.ToScreenPresentationFormat(SELTPresFormat.SID))
        ' The variable overload has its own index table, separate from ToImageIndex.
        Assert.Equal(30, SELConvert.ToImageIndex(SELTOperatorType.Between))
        Assert.Equal(20, SELConvert.ToImageIndex(SELTOperatorType.NotBetween))
        Assert.Equal(32, SELConvert.ToVarImageIndex(SELTOperatorType.LessThan))
        ' Offsets are allowed for NUMC but not for CURR.
        Assert.True(SELConvert.ToVarOffsetAllowed("NUMC"))
        Assert.False(SELConvert.ToVarOffsetAllowed("CURR"))
    End Sub

    <Fact>
    Public Sub CollectionKeysFollowTheirFields()
        Dim lValue As ISelFullSelectedValue = Parse("!>=5")(0)
        ' The key joins the value's fields with ':'. It shows low 5 twice and GE near the end, and
        ' the excluding sign from '!' leaves no mark in it.
        Assert.Equal("5:5::::::GE::", SELConvert.ToSelectedValueKey(lValue))
        Dim lHierarchies As ISelHierarchies = Customer().Hierarchies
        ' Name, version and date are joined by '|', and the empty version leaves an empty field
        ' between them.
        Assert.Equal("REGIONS||99991231", SELConvert.ToHierarchyKey(lHierarchies.CreateHierarchy("REGIONS", "", "99991231")))
        Dim lPersonal As ISelPersonalValue = SELConvert.ToPersonalValue(lValue, False)
        ' The personal value key starts with the object name and ends with !FLATLIST, the name
        ' that ToHierName gives a blank hierarchy.
        Assert.Equal("0CUSTOMER|3|1|5|1||0|!FLATLIST|", SELConvert.ToPersonalValueKey(lPersonal))
        Assert.Equal("!FLATLIST", SELConvert.ToHierName(" "))
    End Sub

    <Fact>
    Public Sub TypedTextBecomesSelections()
        ' The text has ten entries but gives eight values, because the two trailing empty entries
        ' are dropped; each prefix picks the sign and the operator.
        Dim lValues As ISelFullSelectedValues = Parse("1000;1001-1003;!1005;10*;>=7;<3;>8;<=9;;")
        Assert.Equal(8, lValues.Count)
        ' Each string is sign, operator, low and high internal value; single values leave high
        ' empty, so their string ends with a space.
        Dim lExpected() As String = {"I EQ 1000 ", "I BT 1001 1003", "E EQ 1005 ", "I CP 10* ", "I GE 7 ", "I LT 3 ", "I GT 8 ", "I LE 9 "}
        For i As Integer = 0 To lExpected.Length - 1
            Dim lValue As ISelFullSelectedValue = lValues(i)
            Assert.Equal(lExpected(i), lValue.ValueSign & " " & lValue.ValueOperator & " " & lValue.ValueLowInt & " " & lValue.ValueHighInt)
            Assert.Equal("0CUSTOMER", lValue.InfoObjectName)
        Next
        ' Braces quote a '-' so it stays inside the key, and keys are upper-cased, so {a-1}-{b-2}
        ' is one range from A-1 to B-2.
        Assert.Equal("A-1|B-2", Parse("{a-1}-{b-2}")(0).ValueLowExt & "|" & Parse("{a-1}-{b-2}")(0).ValueHighExt)
        Assert.Equal("A-1", Parse("{a-1}")(0).ValueLowExt)
        ' Braces may cover only part of a value; they are removed and the parts join, giving AX.
        Assert.Equal("AX", Parse("a{x}")(0).ValueLowExt)
        ' An en dash also separates the ends of a range.
        Assert.Equal("BT", Parse("A–B")(0).ValueOperator)
        Assert.Equal(0, Parse("  ").Count)
    End Sub

    <Fact>
    Public Sub MalformedEntriesAndRangeWithoutHigh()
        ' A range with no high end still becomes BT, with an empty high value.
        Dim lOpen As ISelFullSelectedValue = Parse("5-")(0)
        Assert.Equal("BT", lOpen.ValueOperator)
        Assert.Equal("", lOpen.ValueHighExt)
        ' A lone '!' is not an exclusion; it stays as a literal value with sign I.
        Dim lBang As ISelFullSelectedValue = Parse("!")(0)
        Assert.Equal("I", lBang.ValueSign)
        Assert.Equal("!", lBang.ValueLowExt)
        ' With True as the fourth argument, '<5' stays as text instead of becoming LT, while
        ' braces are still removed.
        Assert.Equal("<5", SELConvert.ToSelectedValues("<5", Customer(), ";", True)(0).ValueLowExt)
        Assert.Equal("AX", SELConvert.ToSelectedValues("a{x}", Customer(), ";", True)(0).ValueLowExt)
        Dim lLow As ISelFullSelectedValue = Parse("1001")(0)
        ' Between with no high value copies the low value 1001 to the high side, whereas the
        ' personal-value overload throws for the same input.
        Dim lRange As ISelFullSelectedValue = SELConvert.ToSelectedValue(lLow, Nothing, SELTOperatorType.Between)
        Assert.Equal("1001", lRange.ValueHighInt)
        Assert.Throws(Of Exception)(Function() SELConvert.ToPersonalValue(lLow, Nothing, False, SELTOperatorType.Between))
        ' With both ends given, TechName reads low-high and HighExternalValue holds the high key.
        Dim lPersonalRange As ISelPersonalValue = SELConvert.ToPersonalValue(lLow, Parse("1003")(0), False, SELTOperatorType.Between)
        Assert.Equal("1001-1003|1003", lPersonalRange.TechName & "|" & lPersonalRange.HighExternalValue)
    End Sub

    <Fact>
    Public Sub SelectedValueOverloads()
        Dim lObject As ISelInfoObject = Customer()
        Dim lHierarchy As ISelHierarchy = lObject.Hierarchies.CreateHierarchy("REGIONS", "", "99991231")
        ' ContainsPattern appends '*' to the plain key, so AB becomes AB*, and the value is tied
        ' to the flat list.
        Dim lPattern As ISelFullSelectedValue = SELConvert.ToSelectedValue(Parse("AB")(0), Nothing, SELTOperatorType.ContainsPattern)
        Assert.Equal("AB*|CP|!FLATLIST", lPattern.ValueLowExt & "|" & lPattern.ValueOperator & "|" & lPattern.HierName)
        ' The external key is dd.MM.yyyy and the internal key yyyyMMdd, and the given operator and
        ' sign are kept.
        Dim lDate As ISelFullSelectedValue = SELConvert.ToSelectedValue(New Date(2026, 1, 2), "0CALDAY", SELTOperatorType.LessEqual, SELTSignType.Excluding)
        Assert.Equal("02.01.2026|20260102|LE|E", lDate.ValueLowExt & "|" & lDate.ValueLowInt & "|" & lDate.ValueOperator & "|" & lDate.ValueSign)
        Assert.Equal(SELTSignType.Excluding, SELConvert.ToPersonalValue(New SelHierValue With {.TechName = "1001"}, "0CUSTOMER", False, SELTOperatorType.Equal, SELTSignType.Excluding).Sign)
    End Sub

    <Fact>
    Public Sub HierarchyNodesBecomeSelectionsAndPersonalValues()
        ' Connects first, then loads the object, then its hierarchies, then the first hierarchy's
        ' top nodes, because each load uses what the one before it filled.
        Backend.Connect()
        Dim lContext As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER")
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        lContext.ValueSource.LoadInfoObject("0CUSTOMER", lObject)
        lContext.ValueSource.LoadHierarchies("0CUSTOMER", lObject.Hierarchies)
        Dim lHierarchy As ISelHierarchy = lObject.Hierarchies(0)
        lContext.ValueSource.LoadHierNodes(lObject, lHierarchy, Nothing, True)
        Dim lNode As ISelHierNodeValue = lContext.ValueSource.HierNodeValues(0)
        ' The node's name becomes the low external value and the hierarchy's name becomes
        ' HierName.
        Dim lSelected As ISelFullSelectedValue = SELConvert.ToSelectedValue(lNode, lHierarchy, lObject, SELTOperatorType.Equal, SELTSignType.Excluding)
        Assert.Equal(lHierarchy.TechName & "|" & lNode.TechName & "|E", lSelected.HierName & "|" & lSelected.ValueLowExt & "|" & lSelected.ValueSign)
        Dim lPersonal As ISelPersonalValue = SELConvert.ToHierPersonalValue(lNode, lHierarchy, "0CUSTOMER")
        Assert.Equal(SELTPersValFlag.HierNode, lPersonal.LowFlag)
        ' Going back from the personal value keeps the internal low value and the hierarchy, and
        ' converting again still yields the HierNode flag.
        Dim lBack As ISelFullSelectedValue = SELConvert.ToSelectedValue(lPersonal, lObject, lHierarchy)
        Assert.Equal(lSelected.ValueLowInt & "|" & lSelected.HierName, lBack.ValueLowInt & "|" & lBack.HierName)
        Assert.Equal(SELTPersValFlag.HierNode, SELConvert.ToPersonalValue(lBack, False).LowFlag)
        ' A hierarchy value whose node object is the characteristic itself gets InfoObject as its
        ' high flag.
        Dim lPicked As ISelFullSelectedValue = SELConvert.ToSelectedValue(New SelHierValue With {.TechName = "1001", .NodeIObjName = "0CUSTOMER"}, lHierarchy, lObject)
        Assert.Equal(SELTLowHighFlag.InfoObject, lPicked.HighFlag)
        ' The overload that takes an existing selection copies its HierName.
        Assert.Equal(lSelected.HierName, SELConvert.ToSelectedValue(lNode, lSelected, lObject).HierName)
    End Sub
End Class
