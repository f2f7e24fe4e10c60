''' <summary>Hierarchies, their nodes, node search and hierarchies or temporary-hierarchy values listed as values.</summary>
Public Class HierarchyTests

    ''' <summary>A context of the Query Designer with REGIONS (version "") as active hierarchy.</summary>
    Private Shared Function RegionsContext(Optional ByVal iHierarchy As String = "REGIONS") As SelContext
        ' Connect clears the reply cache, so answers cached by an earlier test cannot reach this
        ' context.
        Backend.Connect()
        ' The far-future validity date matches the DateTo the hierarchies carry in
        ' LoadHierarchiesListsTheCharacteristicsHierarchies.
        Return SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER", "", iHierarchy, "", New DateTime(9999, 12, 31))
    End Function

    <Fact>
    Public Sub LoadHierarchiesListsTheCharacteristicsHierarchies()
        Backend.Connect()
        Dim lContext As SelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER")
        Dim lHierarchies As ISelHierarchies = lContext.SelectionObject.Hierarchies
        ' LoadHierarchies fills the given collection and reports Success; the second entry carries
        ' version, long text, internal and external validity date, and SID.
        Assert.Equal(SELTProcessResult.Success, lContext.ValueSource.LoadHierarchies("0CUSTOMER", lHierarchies))
        Assert.Equal(2, lHierarchies.Count)
        Assert.Equal("SALESORG", lHierarchies(1).TechName)
        Assert.Equal("A", lHierarchies(1).Version)
        Assert.Equal("Customers by sales organization", lHierarchies(1).LongText)
        Assert.Equal("99991231", lHierarchies(1).DateTo)
        Assert.Equal("31.12.9999", lHierarchies(1).DateToExt)
        Assert.Equal("2", lHierarchies(1).HierSID)
        ' A characteristic without hierarchies leaves the same collection empty, so the call
        ' replaces its contents rather than adding to them.
        lContext.ValueSource.LoadHierarchies("0COUNTRY", lHierarchies)
        Assert.Equal(0, lHierarchies.Count)
    End Sub

    <Fact>
    Public Sub LoadHierarchiesByVarIdListsTheVariablesHierarchies()
        Backend.Connect()
        ' The variable id names ZCUST_HIER, and the context is built from these value-help
        ' parameters instead of from a caller type.
        Dim lParameters As New SelVHParameters.Sel_VHParameters With {.F4_MODE = "M", .INFOPROV = "",
            .VAR_ID = New SelVHParameters.Sel_VarId With {.VNAM = "ZCUST_HIER", .HANDLE = "7"}}
        Dim lObject As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.VariableFilter, "0CUSTOMER").SelectionObject
        Dim lContext As SelContext = SELContextFactory.GetDefaultContext(lObject, New SelVHParameters(lParameters), "", "", DateTime.Today)
        ' LoadHierarchiesByVarId belongs to SelGetMetaData, hence the cast; after it runs,
        ' LoadHierarchies yields only REGIONS instead of both hierarchies.
        Dim lSource As SelGetMetaData = CType(lContext.ValueSource, SelGetMetaData)
        lSource.LoadHierarchiesByVarId(lContext.SelectionObject)
        lSource.LoadHierarchies("0CUSTOMER", lObject.Hierarchies)
        Assert.Equal(1, lObject.Hierarchies.Count)
        Assert.Equal("REGIONS", lObject.Hierarchies(0).TechName)
    End Sub

    <Fact>
    Public Sub LoadHierNodesReadsTheTopLevelWithOrWithoutRestNode()
        Dim lContext As SelContext = RegionsContext()
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        ' Without a parent node only the top level is read: a single root that has children.
        lContext.ValueSource.LoadHierNodes(lObject, lObject.ActiveHierarchy, Nothing)
        Dim lNodes As ISelHierNodeValues = lContext.ValueSource.HierNodeValues
        Assert.Equal(1, lNodes.Count)
        Assert.Equal("WORLD", lNodes(0).TechName)
        Assert.Equal("World", lNodes(0).LongText)
        Assert.True(lNodes(0).HasChildren)
        ' The fifth argument adds the rest node after the root, with its own node object name and
        ' children of its own.
        lContext.ValueSource.LoadHierNodes(lObject, lObject.ActiveHierarchy, Nothing, False, True)
        lNodes = lContext.ValueSource.HierNodeValues
        Assert.Equal(2, lNodes.Count)
        Assert.Equal("0HIER_REST", lNodes(1).NodeIObjName)
        Assert.True(lNodes(1).HasChildren)
    End Sub

    <Fact>
    Public Sub LoadChildNodesBuildsTheTree()
        Dim lContext As SelContext = RegionsContext()
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        lContext.ValueSource.LoadHierNodes(lObject, lObject.ActiveHierarchy, Nothing, False, True)
        Dim lWorld As ISelHierNodeValue = lContext.ValueSource.HierNodeValues(0)
        ' Children arrive in hierarchy order, and a child reached this way can be expanded in
        ' turn.
        lContext.ValueSource.LoadChildNodes(lObject, lWorld, Nothing)
        Assert.Equal({"EUROPE", "AMERICA"}, lWorld.Children.Cast(Of ISelHierNodeValue).Select(Function(n) n.TechName))
        Dim lEurope As ISelHierNodeValue = lWorld.Children(0)
        lContext.ValueSource.LoadChildNodes(lObject, lEurope, Nothing)
        Assert.Equal("1001", lEurope.Children(0).TechName)
        ' TechName holds the external key and InternalValue the zero-padded one; the child's
        ' ParentKey equals the parent's NodeKey, which links the tree.
        Assert.Equal("0000001001", lEurope.Children(0).InternalValue)
        Assert.Equal(lEurope.NodeKey, lEurope.Children(0).ParentKey)
        Assert.False(lEurope.Children(0).HasChildren)
        ' Expanding the rest node lists the customers that no hierarchy node holds.
        Dim lRest As ISelHierNodeValue = lContext.ValueSource.HierNodeValues(1)
        lContext.ValueSource.LoadChildNodes(lObject, lRest, Nothing)
        ' 12 customers, 3 of them in the hierarchy
        Assert.Equal(9, lRest.Children.Count)
        Assert.Equal("1003", lRest.Children(0).TechName)
    End Sub

    <Fact>
    Public Sub LoadHierSearchResultsFindsNodesWithTheirPath()
        ' A lower-case pattern still finds the leaf, and the results include its path from the
        ' root, with only the match marked as a leaf.
        Dim lResults As ISelSelectionValues = Search(New SelHierSelectionCondition With {.Operator = SELTOperatorType.ContainsPattern, .LowValue = "becker"})
        Assert.Equal({"WORLD", "EUROPE", "1001"}, Keys(lResults))
        Assert.False(lResults(1).IsLeafNode)
        Assert.True(lResults(2).IsLeafNode)
        Assert.Equal("Becker Trading GmbH", lResults(2).LongText)
    End Sub

    <Fact>
    Public Sub TempHierValuesListTheTimeCharacteristics()
        Backend.Connect()
        ' Analyzer filter context on REGIONS with 0CALDAY as time characteristic; the validity
        ' date is passed as external text.
        Dim lContext As SelContext = SELContextFactory.GetDefaultContextByExtDate(SELTCaller.AnalyzerFilter, "0CUSTOMER", "", "REGIONS", "", "31.12.9999", "", True, "0CALDAY")
        Dim lSource As New SelTempHierMetaData
        ' One value comes back, the presentation hierarchy's own temporary-hierarchy value.
        lSource.LoadValues(lContext.SelectionObject, Nothing, Nothing)
        Assert.Equal(1, lSource.Values.Count)
        Assert.True(lSource.Values.Contains(lContext.SelectionObject.PresentationHierarchy.TempHierValue))
        ' The grid is never placed on a form, so it gets its own BindingContext; BindValues makes
        ' the value list its DataSource and adds three column styles.
        Using lGrid As New DataGrid With {.Width = 300, .BindingContext = New BindingContext}
            lSource.BindValues(lGrid, lContext.SelectionObject)
            Assert.Same(lSource.Values, lGrid.DataSource)
            Assert.Equal(3, lGrid.TableStyles(0).GridColumnStyles.Count)
            Assert.True(lGrid.TableStyles(0).GridColumnStyles(1).Width > 100)
        End Using
        ' For a characteristic with no such values the list ends up empty, so LoadValues replaces
        ' what the earlier call loaded.
        lSource.LoadValues(SELContextFactory.GetDefaultContext(SELTCaller.AnalyzerFilter, "0COUNTRY").SelectionObject, Nothing, Nothing)
        Assert.Equal(0, lSource.Values.Count)
    End Sub

    <Fact>
    Public Sub HierMetaDataListsHierarchiesAsValues()
        Backend.Connect()
        Dim lObject As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.ValueHelpTool, "0CUSTOMER").SelectionObject
        Dim lSource As New SelHierMetaData
        ' Hierarchies are listed as values in the order LoadHierarchies returns them, with REGIONS
        ' first.
        lSource.LoadValues(lObject, Nothing, Nothing)
        Assert.Equal(2, lSource.Values.Count)
        Assert.Equal("REGIONS", lSource.Values(0).TechName)
        Assert.Equal("Customers by region", CType(lSource.Values(0), SelHierValue).DisplayText)
        Using lGrid As New DataGrid With {.Width = 300, .BindingContext = New BindingContext}
            lSource.BindValues(lGrid, lObject)
            Assert.Same(lSource.Values, lGrid.DataSource)
            ' The binding manager's Count shows that the grid sees both rows.
            Assert.Equal(2, lGrid.BindingContext(lGrid.DataSource).Count)
        End Using
    End Sub

    ''' <summary>Searches the REGIONS hierarchy with the given conditions; returns what it found.</summary>
    Private Shared Function Search(ByVal ParamArray iConditions() As SelHierSelectionCondition) As ISelSelectionValues
        Dim lContext As SelContext = RegionsContext()
        Dim lConditions As New SelHierSelectionConditions
        For Each lCondition As SelHierSelectionCondition In iConditions
            ' The object name is set here, so callers only set operator, value, parent and level.
            lCondition.ObjName = "0CUSTOMER"
            lConditions.Add(lCondition)
        Next
        ' The results are read back from HierSearchResults; the load call itself does not return
        ' them.
        lContext.ValueSource.LoadHierSearchResults(lContext.SelectionObject, lConditions, Nothing, lContext.SelectionObject.ActiveHierarchy)
        Return lContext.ValueSource.HierSearchResults
    End Function

    Private Shared Function Keys(ByVal iValues As ISelSelectionValues) As String()
        ' Returns the TechNames in result order, so each assertion compares a whole path.
        Return Enumerable.Range(0, iValues.Count).Select(Function(i) iValues(i).TechName).ToArray()
    End Function

    <Fact>
    Public Sub HierSearchMatchesTextOrKey()
        ' One condition matches a node text and the other a key; their hits are merged, with the
        ' shared ancestors listed once and ahead of the leaves.
        Dim lResults As ISelSelectionValues = Search(New SelHierSelectionCondition With {.Operator = SELTOperatorType.Equal, .LowValue = "Miller Limited"},
                                                     New SelHierSelectionCondition With {.Operator = SELTOperatorType.Equal, .LowValue = "1002"})
        Assert.Equal({"WORLD", "EUROPE", "AMERICA", "1002", "1000"}, Keys(lResults))
        ' Leaves carry the characteristic as node object and the zero-padded internal key.
        Assert.Equal("0CUSTOMER", lResults(4).NodeIObjName)
        Assert.Equal("0000001000", lResults(4).InternalValue)
        ' Equal on a text needs the whole text, so one word from it finds nothing.
        Assert.Empty(Keys(Search(New SelHierSelectionCondition With {.Operator = SELTOperatorType.Equal, .LowValue = "Miller"})))
    End Sub

    <Fact>
    Public Sub HierSearchStopsAtTheLevelLimitBelowTheParent()
        ' With no LowValue and a limit of 2, only the first two levels come back.
        Assert.Equal({"WORLD", "EUROPE", "AMERICA"}, Keys(Search(New SelHierSelectionCondition With {.Operator = SELTOperatorType.ContainsPattern, .MaxSearchLevel = 2})))
        ' The limit counts from the parent: one level below parent 3 finds only 1000, listed after
        ' its ancestors WORLD and AMERICA.
        Assert.Equal({"WORLD", "AMERICA", "1000"}, Keys(Search(New SelHierSelectionCondition With {.Operator = SELTOperatorType.ContainsPattern, .LowValue = "*", .ParentNodeId = "3", .MaxSearchLevel = 1})))
    End Sub

    <Fact>
    Public Sub UnknownHierarchyShowsTheBackendMessage()
        ' REGIONS is replaced by a hierarchy name the data does not hold.
        Dim lContext As SelContext = RegionsContext("NOPE")
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        Dim lMessages As New IO.StringWriter
        ' The listener collects what is written to Trace while the load fails, and the test
        ' expects the backend's message naming the hierarchy among it.
        Dim lListener As New Diagnostics.TextWriterTraceListener(lMessages)
        Diagnostics.Trace.Listeners.Add(lListener)
        Try
            Assert.ThrowsAny(Of Exception)(Sub() lContext.ValueSource.LoadHierNodes(lObject, lObject.ActiveHierarchy, Nothing))
        Finally
            ' Removing the listener in Finally stops it from collecting later tests' output even
            ' if the assertion fails.
            Diagnostics.Trace.Listeners.Remove(lListener)
        End Try
        Assert.Contains("Hierarchy NOPE", lMessages.ToString())
    End Sub

End Class
