''' <summary>
''' Exercises the selector's model collections and conversions directly, mostly without a backend:
''' an image control created by reflection, lists of selected values, personal values, keyed
''' condition and hierarchy-value collections, and an info object's hierarchy and attribute
''' catalogue. Context asks SELContextFactory for a Query Designer context on 0CUSTOMER, and Value
''' parses text against that context's selection object, so test data is built through SELConvert.
''' Lookups are checked both by position and by the key strings that SELConvert or the items
''' produce. Duplicate keys are expected to be refused rather than stored twice. Only the last test
''' connects to Backend and checks that SELDataCache holds, then drops, the metadata reply.
''' </summary>
Public Class ModelTests
    <Fact>
    Public Sub LocalImagesOpenWithTheirImages()
        ' The control's type is found by its full name in the assembly that holds SELConvert, and
        ' Activator.CreateInstance with nonPublic True accepts a non-public parameterless
        ' constructor.
        Dim lType As Type = GetType(SELConvert).Assembly.GetType("com.sap.bi.et.selector.api.QDuLocalImages")
        Using lControl As UserControl = CType(Activator.CreateInstance(lType, True), UserControl)
            ' The image list is a private instance field, so it is read through reflection with
            ' the NonPublic and Instance binding flags.
            Dim lImages As ImageList = CType(lType.GetField("_LocalImageList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(lControl), ImageList)
            ' The list must end with the variable image for Between: if ToVarImageIndex(Between)
            ' returned n, the list holds n + 1 images, at indexes 0 to n.
            Assert.Equal(SELConvert.ToVarImageIndex(SELTOperatorType.Between) + 1, lImages.Images.Count)
            Assert.Equal(16, lImages.Images(SELConvert.ToImageIndex(SELTOperatorType.Between)).Width)
        End Using
    End Sub

    Private Shared Function Context() As ISelContext
        Return SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER")
    End Function

    ''' <summary>
    ''' Parses the text against the selection object and returns only the first selected value, so
    ''' "1001-1003" yields a single range entry.
    ''' </summary>
    Private Shared Function Value(ByVal iText As String) As ISelFullSelectedValue
        Return SELConvert.ToSelectedValues(iText, Context().SelectionObject)(0)
    End Function

    <Fact>
    Public Sub SelectionListAddsFindsAndCompares()
        Dim lList As ISelFullSelectedValues = Context().Selections
        Dim lA As ISelFullSelectedValue = Value("1000")
        Dim lB As ISelFullSelectedValue = Value("1001-1003")
        Assert.Equal(0, lList.Add(lA))
        lList.Insert(0, lB)
        ' This overload adds by key text and low text and reports whether it added; further down,
        ' the same key 1005 with another text is refused.
        Assert.True(lList.Add("1005", "Becker"))
        Assert.Equal(3, lList.Count)
        Assert.Same(lB, lList(0))
        Assert.Same(lA, lList(SELConvert.ToSelectedValueKey(lA)))
        Assert.Equal(1, lList.IndexOf(lA))
        Assert.Equal("Becker", lList(2).ValueLowText)
        Assert.True(lList.Contains(SELConvert.ToSelectedValueKey(lList(2))))
        Assert.False(lList.Add("1005", "again"))
        Dim lTyped As New SelSelectedValues()
        lTyped.Add(CType(lB, SelSelectedValue))
        lTyped.Add(CType(lA, SelSelectedValue))
        lTyped.Add(CType(lList(2), SelSelectedValue))
        Assert.True(lList.Equals(lTyped))
        ' Equality ignores order: lList holds 1001-1003, 1000, 1005, while the parsed text lists
        ' 1005, 1000, 1001-1003. Changing only 1000 to !1000 makes the two unequal.
        Assert.True(lList.Equals(SELConvert.ToSelectedValues("1005;1000;1001-1003", Context().SelectionObject)))
        Assert.False(lList.Equals(SELConvert.ToSelectedValues("1005;!1000;1001-1003", Context().SelectionObject)))
        lTyped.Remove(CType(lA, SelSelectedValue))
        Assert.False(lTyped.Contains(CType(lA, SelSelectedValue)))
        Assert.False(lList.Equals(lTyped))
        lList.Remove(lB)
        Assert.Equal(-1, lList.IndexOf(lB))
        lList.Clear()
        Assert.Equal(0, lList.Count)
        Assert.NotNull(lList.CreateSelectedValue())
    End Sub

    <Fact>
    Public Sub CollectionKeepsItsEntriesOnADuplicateKeyAndWhenItsCloneIsCleared()
        Dim lList As New SelSelectedValues()
        Dim lA As SelSelectedValue = CType(Value("1000"), SelSelectedValue)
        lList.Add(lA)
        lList.Add(CType(Value("1001"), SelSelectedValue))
        ' Writing the 1001 value into position 0 clashes with the 1001 key already at position 1,
        ' so it must throw ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() lList(0) = CType(Value("1001"), SelSelectedValue))
        Assert.Same(lA, lList(SELConvert.ToSelectedValueKey(lA)))
        ' Clearing the clone must not touch the original: both entries and the key lookup for lA
        ' survive.
        Dim lClone As SelSelectedValues = CType(lList.Clone(), SelSelectedValues)
        lClone.Clear()
        Assert.Equal(2, lList.Count)
        Assert.Same(lA, lList(SELConvert.ToSelectedValueKey(lA)))
    End Sub

    <Fact>
    Public Sub PersonalValuesFromConversions()
        Dim lValues As ISelPersonalValues = New SelPersonalValues()
        Dim lSingle As ISelPersonalValue = SELConvert.ToPersonalValue(Value("1000"), False)
        Dim lRange As ISelPersonalValue = SELConvert.ToPersonalValue(Value("10-20"), False)
        Dim lNode As ISelPersonalValue = SELConvert.ToPersonalValue(New SelHierValue With {.TechName = "1001", .LongText = "Becker"}, "0CUSTOMER", True)
        lValues.Add(lSingle)
        lValues.Insert(0, lRange)
        lValues.Add(lNode)
        ' A second conversion of 1000 gives the same key as lSingle, so it is not stored and Count
        ' stays at 3.
        lValues.Add(SELConvert.ToPersonalValue(Value("1000"), False))
        Assert.Equal(3, lValues.Count)
        Assert.Equal(SELTPersValFlag.Value, lSingle.LowFlag)
        ' For the range 10-20, the low external value is 10, TechName keeps the whole text, and
        ' the operator maps to the ABAP code BT.
        Assert.Equal("10|10-20|BT", lRange.LowExternalValue & "|" & lRange.TechName & "|" & SELConvert.ToAbap(lRange.Operator))
        Assert.Equal(SELTPersValFlag.ConcatenatedValue, lNode.LowFlag)
        Assert.Equal("Becker", lNode.DisplayText)
        Assert.Same(lRange, lValues(0))
        Assert.Same(lSingle, lValues(lSingle.Key))
        Dim lBack As ISelFullSelectedValue = SELConvert.ToSelectedValue(lSingle, Context().SelectionObject)
        Assert.Equal("1000|EQ|I", lBack.ValueLowInt & "|" & lBack.ValueOperator & "|" & lBack.ValueSign)
        lValues.Remove(lSingle.Key)
        Assert.False(lValues.Contains(lSingle.Key))
        lValues.Clear()
        Assert.Equal(0, lValues.Count)
    End Sub

    <Fact>
    Public Sub ConditionsAreKeyedByTheirFields()
        Dim lConditions As ISelSelectionConditions = New SelSelectionConditions()
        ' The key joins ObjName, LowValue and other fields with |, so the identical second
        ' condition gets the same key and is not added.
        Dim lCondition As New SelSelectionCondition With {.ObjName = "0CUSTOMER", .LowValue = "10", .Operator = SELTOperatorType.ContainsPattern}
        lConditions.Add(lCondition)
        lConditions.Add(New SelSelectionCondition With {.ObjName = "0CUSTOMER", .LowValue = "10", .Operator = SELTOperatorType.ContainsPattern})
        Assert.Equal(1, lConditions.Count)
        Assert.Same(lCondition, lConditions("0CUSTOMER|2|0|10|"))
        lConditions.Remove(lCondition)
        Assert.False(lConditions.Contains("0CUSTOMER|2|0|10|"))
        Dim lHierConditions As ISelHierSelectionConditions = New SelHierSelectionConditions()
        Dim lHier As New SelHierSelectionCondition With {.ObjName = "0CUSTOMER", .LowValue = "EU", .SearchInText = True, .MaxSearchLevel = 2}
        lHierConditions.Add(lHier)
        Assert.True(lHierConditions.Contains(lHier.Key))
        Assert.Equal(2, lHierConditions(0).MaxSearchLevel)
        lHierConditions.Remove(lHier)
        Assert.Equal(0, lHierConditions.Count)
    End Sub

    <Fact>
    Public Sub HierarchyValuesCarryTheirTexts()
        Dim lValues As ISelSelectionValues = New SelHierValues()
        lValues.Add(New SelHierValue With {.TechName = "REGIONS", .LongText = "Regions", .ShortText = "Reg", .NodeIObjName = "0HIER_NODE", .IsLeafNode = True})
        ' A second value with the same TechName is refused and does not overwrite the first one's
        ' texts.
        lValues.Add(New SelHierValue With {.TechName = "REGIONS"})
        Assert.Equal(1, lValues.Count)
        Dim lValue As ISelSelectionValue = lValues("REGIONS")
        Assert.Equal("Regions|Reg|0HIER_NODE|REGIONS", lValue.LongText & "|" & lValue.ShortText & "|" & lValue.NodeIObjName & "|" & lValue.InternalValue)
        Assert.True(lValue.IsLeafNode)
        lValue.Children = lValues.CreateSelectionValues()
        Assert.Equal(0, lValues(0).Children.Count)
        lValues.Remove(lValue)
        Assert.False(lValues.Contains("REGIONS"))
    End Sub

    <Fact>
    Public Sub InfoObjectCatalogue()
        Dim lObject As ISelInfoObject = Context().SelectionObject
        Dim lHierarchy As ISelHierarchy = lObject.CreateHierarchy()
        lHierarchy.TechName = "REGIONS"
        lHierarchy.DateTo = "99991231"
        ' With no middle value, REGIONS is keyed REGIONS||99991231, so the second REGIONS is
        ' refused, while SALESORG with A lands at index 1.
        Assert.True(lObject.AddHierarchy(lHierarchy))
        Assert.False(lObject.AddHierarchy(lObject.Hierarchies.CreateHierarchy("REGIONS", Nothing, "99991231")))
        Assert.Equal(1, lObject.Hierarchies.Add(lObject.Hierarchies.CreateHierarchy("SALESORG", "A", "99991231")))
        Assert.Same(lHierarchy, lObject.Hierarchies("REGIONS||99991231"))
        Dim lAttribute As ISelAttribute = lObject.CreateAttribute()
        lAttribute.LongText = "Country"
        Assert.True(lObject.AddAttribute(lAttribute))
        Assert.Equal("Country", lObject.Attributes(0).DisplayText)
        lObject.Attributes.Remove(lAttribute)
        Assert.Equal(0, lObject.Attributes.Count)
        Assert.False(lObject.GetAllowedOperators(SELTPresFormat.External).Equal)
        Assert.False(lObject.IsDate Or lObject.IsVersion)
        lObject.BaseCharName = "0CALDAY"
        Assert.True(lObject.IsDate)
        lObject.Hierarchies.Clear()
        Assert.Equal(0, lObject.Hierarchies.Count)
    End Sub

    <Fact>
    Public Sub LoadedValuesFoundByKeyAndReplyCached()
        Backend.Connect()
        Dim lContext As ISelContext = Context()
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        Dim lSource As ISelGetMetaData = lContext.ValueSource
        lSource.LoadInfoObject("0CUSTOMER", lObject)
        Assert.NotNull(SELDataCache.GetValue("0CUSTOMER"))
        lSource.LoadValues(lObject, Nothing, lObject.Attributes, True)
        Dim lValues As ISelSelectionValues = lSource.Values
        Assert.True(lValues.Count > 0)
        Assert.True(lValues.Contains("1001"))
        Assert.Equal("Becker Trading GmbH", lValues("1001").LongText)
        ' Values are found by the external key 1001, while InternalValue keeps the ten-digit form
        ' padded with zeros.
        Assert.Equal("0000001001", lValues("1001").InternalValue)
        lSource.LoadHierarchies("0CUSTOMER", lObject.Hierarchies)
        Dim lHierarchy As ISelHierarchy = lObject.Hierarchies(0)
        lSource.LoadHierNodes(lObject, lHierarchy, Nothing, True)
        Assert.True(lSource.HierNodeValues.Count > 0)
        ' ClearCache drops the metadata reply stored by LoadInfoObject, so GetValue then returns
        ' Nothing.
        SELDataCache.ClearCache()
        Assert.Null(SELDataCache.GetValue("0CUSTOMER"))
    End Sub
End Class
