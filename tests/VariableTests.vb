''' <summary>Variables, values for variables and validation of input, through a caller's context.</summary>
Public Class VariableTests
    ''' <summary>
    ''' Every test that needs a plain 0CUSTOMER context goes through here, so the backend is
    ''' connected before the context is built.
    ''' </summary>
    Private Shared Function Context() As SelContext
        Backend.Connect()
        Return SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER")
    End Function

    ''' <summary>
    ''' Each value becomes sign, operator, internal low key, "|", internal high key, "|", low text;
    ''' an include-equals of 1001 gives "IEQ0000001001||Becker Trading GmbH", where the empty middle
    ''' field means no high value.
    ''' </summary>
    Private Shared Function Keys(ByVal iValues As ISelFullSelectedValues) As String()
        Return iValues.Cast(Of ISelFullSelectedValue).Select(Function(v) v.ValueSign & v.ValueOperator & v.ValueLowInt & "|" & v.ValueHighInt & "|" & v.ValueLowText).ToArray()
    End Function

    <Fact>
    Public Sub LoadVariablesReadsEachKindAndDropsCurrentMemberInFilterArea()
        Dim lContext As SelContext = Context()
        lContext.ValueSource.LoadVariables(lContext.SelectionObject)
        Dim lVariables As ISelVariables = lContext.ValueSource.Variables
        ' Technical names are checked in the order the load returned them, so a change in load
        ' order fails this assertion even if the same variables come back.
        Assert.Equal({"ZCUST_EU", "ZCUST_CUR", "ZCUST_HIER", "ZCUST_NODE"}, lVariables.Cast(Of ISelVariable).Select(Function(v) v.TechName))
        Assert.Equal(SELTVariableType.HierarchyNode, lVariables("VAR0002").VariableType)
        Assert.Equal(SELTParameterSelection.MultipleSingle, lVariables("VAR0001").ParameterSelection)
        Assert.True(lVariables("VAR0001").IsContextFree)
        Assert.Equal("European customers", lVariables("VAR0001").DisplayText)
        ' A variable from CreateNewVariable starts without a technical name.
        Assert.Null(lContext.ValueSource.CreateNewVariable().TechName)
        ' CreateVariables gives an empty collection of the same kind, and its Add returns False
        ' for a variable already in it, so the second Add of VAR0003 leaves exactly one entry.
        Dim lChosen As ISelVariables = lVariables.CreateVariables()
        Assert.True(lChosen.Add(lVariables("VAR0003")))
        Assert.False(lChosen.Add(lVariables("VAR0003")))
        Assert.Equal("ZCUST_HIER", lChosen(0).TechName)
        ' Loading again, then for 0COUNTRY, then for 0CUSTOMER once more must still leave four
        ' variables, so later loads do not add to the list from earlier ones.
        lContext.ValueSource.LoadVariables(lContext.SelectionObject)
        lContext.ValueSource.LoadVariables(SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0COUNTRY").SelectionObject)
        lContext.ValueSource.LoadVariables(lContext.SelectionObject)
        Assert.Equal(4, lContext.ValueSource.Variables.Count)

        ' The data cache is cleared before the flag changes, so the load below does not start from
        ' the reads made above.
        SELDataCache.ClearCache()
        ' ContextQDIsFilterArea is shared state on the factory; the Finally resets it even if the
        ' load throws, so later tests do not run in filter-area mode.
        SELContextFactory.ContextQDIsFilterArea = True
        Try
            lContext.ValueSource.LoadVariables(lContext.SelectionObject)
        Finally
            SELContextFactory.ContextQDIsFilterArea = False
        End Try
        ' In filter-area mode VAR0004 is left out, which takes the count from four to three.
        Assert.False(lContext.ValueSource.Variables.Contains("VAR0004"))
        Assert.Equal(3, lContext.ValueSource.Variables.Count)
    End Sub

    <Fact>
    Public Sub GetValuesForVariablesGivesValuesAndNodes()
        Dim lContext As SelContext = Context()
        lContext.ValueSource.LoadVariables(lContext.SelectionObject)
        Dim lValues As ISelFullSelectedValues = Nothing
        ' lValues goes in as Nothing and is filled by the call: two customer values and the node
        ' EUROPE.
        lContext.ValueSource.GetValuesForVariables(lContext.SelectionObject, lContext.ValueSource.Variables, lValues)
        Assert.Equal({"IEQ0000001001||Becker Trading GmbH", "IEQ0000001002||Dupont et Fils SA", "IEQEUROPE||Europe"}, Keys(lValues))

        Dim lOne As ISelVariables = lContext.ValueSource.Variables.CreateVariables()
        lOne.Add(lContext.ValueSource.Variables("VAR0002"))
        ' With only VAR0002 passed, validation narrows lValues to the single value that variable
        ' accounts for.
        lContext.ValueSource.ValidateVariableValues(lOne, lContext.SelectionObject, lValues)
        Assert.Equal({"IEQEUROPE||Europe"}, Keys(lValues))
    End Sub

    <Fact>
    Public Sub ValidateInputStringSplitsRangeExclusionAndUnknown()
        Dim lContext As SelContext = Context()
        Dim lValues As ISelFullSelectedValues = Nothing
        Dim lErrors As ISelFullSelectedValues = Nothing
        ' The range "1000 - 1003" becomes include-between with both keys padded to ten digits,
        ' "!1002" becomes an exclusion with sign E, and the unknown 9999 goes to lErrors unpadded
        ' and without text.
        lContext.ValueSource.ValidateInputString("1000 - 1003;!1002;9999", lContext.SelectionObject, Nothing, lValues, lErrors, Nothing)
        Assert.Equal({"IBT0000001000|0000001003|Miller Limited", "EEQ0000001002||Dupont et Fils SA"}, Keys(lValues))
        ' The range keeps the low key as typed and also gets a text for its high end.
        Assert.Equal("1000", lValues(0).ValueLowExt)
        Assert.Equal("Rossi Costruzioni SpA", lValues(0).ValueHighText)
        Assert.Equal({"IEQ9999||"}, Keys(lErrors))
    End Sub

    <Fact>
    Public Sub ValidateHierSelectionsKeepsExistingNodesAndValues()
        Backend.Connect()
        ' The context is built on hierarchy REGIONS, which the node checks below are made against.
        Dim lContext As SelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER", "", "REGIONS", "", New DateTime(9999, 12, 31))
        Dim lValues As ISelFullSelectedValues = SELConvert.ToSelectedValues("EUROPE;ASIA;1001", lContext.SelectionObject)
        ' Only the first two values are marked as hierarchy nodes through the InfoObject high flag
        ' and 0HIER_NODE; 1001 stays a plain value.
        For Each lNode As ISelFullSelectedValue In {lValues(0), lValues(1)}
            lNode.HighFlag = SELTLowHighFlag.InfoObject
            lNode.ValueHighExt = "0HIER_NODE"
        Next
        ' ASIA is dropped and EUROPE and 1001 are kept in order, and the kept node is given the
        ' hierarchy name while its flag is left as it was.
        lContext.ValueSource.ValidateHierSelections(lContext.SelectionObject, lContext.SelectionObject.ActiveHierarchy, lValues)
        Assert.Equal({"IEQEUROPE||Europe", "IEQ0000001001||Becker Trading GmbH"}, Keys(lValues))
        Assert.Equal("REGIONS", lValues(0).HierName)
        Assert.Equal(SELTLowHighFlag.InfoObject, lValues(0).HighFlag)
    End Sub

    <Fact>
    Public Sub ValidateSelectionsKeepsExistingValues()
        Dim lContext As SelContext = Context()
        Dim lValues As ISelFullSelectedValues = SELConvert.ToSelectedValues("0000001003;9999", lContext.SelectionObject)
        ' ValidateSelections is reached through SelGetMetaData, which needs the cast; only
        ' 0000001003 exists, so 9999 is removed.
        DirectCast(lContext.ValueSource, SelGetMetaData).ValidateSelections(lContext.SelectionObject, lValues)
        Assert.Equal({"IEQ0000001003||Rossi Costruzioni SpA"}, Keys(lValues))
    End Sub

    <Fact>
    Public Sub LoadVariablesOfUnknownCharacteristicShowsBackendErrorAndThrows()
        Backend.Connect()
        Dim lContext As SelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "ZUNKNOWN")
        Dim lError As Exception = Nothing
        ' The load runs inside MessageShown so the backend error box can be read and closed; the
        ' box comes first, then SelSelectorException, and Variables stays Nothing.
        Dim lShown As String() = WrapperTests.MessageShown(Sub() lContext.ValueSource.LoadVariables(lContext.SelectionObject), lError)
        Assert.Equal("Reading Variables", lShown(0))
        Assert.Contains("ZUNKNOWN", lShown(1))
        Assert.IsType(Of SelSelectorException)(lError)
        Assert.Null(lContext.ValueSource.Variables)
    End Sub
End Class
