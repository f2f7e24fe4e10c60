Imports com.sap.bi.et.Communication

''' <summary>Contexts, characteristic metadata, values and value search, through a context's value source.</summary>
Public Class ValuesTests

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts connected to Backend.
    ''' </summary>
    Public Sub New()
        Backend.Connect()
    End Sub

    ''' <summary>A Query Designer context for a characteristic, with its metadata loaded.</summary>
    Private Shared Function Loaded(ByVal iName As String) As ISelContext
        ' Opens a Query Designer context with CUBE1 as info provider and loads the
        ' characteristic's metadata, so attributes and allowed operators exist before any values
        ' are read.
        Dim lContext As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, iName, "CUBE1")
        lContext.ValueSource.LoadInfoObject(iName, lContext.SelectionObject)
        Return lContext
    End Function

    ''' <summary>
    ''' Without a high value or a format, the condition is a single value in the External
    ''' presentation format.
    ''' </summary>
    Private Shared Function Condition(ByVal iObject As String, ByVal iSign As SELTSignType, ByVal iOperator As SELTOperatorType, ByVal iLow As String, Optional ByVal iHigh As String = Nothing, Optional ByVal iFormat As SELTPresFormat = SELTPresFormat.External) As ISelSelectionCondition
        Return New SelSelectionCondition With {.ObjName = iObject, .Sign = iSign, .Operator = iOperator, .LowValue = iLow, .HighValue = iHigh, .PresentationFormat = iFormat}
    End Function

    ''' <summary>The external keys of the values that a search with the given conditions finds.</summary>
    Private Shared Function Found(ByVal iContext As ISelContext, ByVal ParamArray iConditions() As ISelSelectionCondition) As String
        ' Puts the conditions into one collection, runs the search with the object's attributes,
        ' and joins the found TechNames with a space; no hit gives an empty string.
        Dim lConditions As ISelSelectionConditions = New SelSelectionConditions
        For Each lCondition As ISelSelectionCondition In iConditions
            lConditions.Add(lCondition)
        Next
        iContext.ValueSource.LoadSearchResults(iContext.SelectionObject, lConditions, iContext.SelectionObject.Attributes)
        Dim lResults As ISelSelectionValues = iContext.ValueSource.SearchResults
        Return String.Join(" ", Enumerable.Range(0, lResults.Count).Select(Function(i) lResults(i).TechName))
    End Function

    <Fact>
    Public Sub EveryContextReachesTheBackend()
        Dim lDate As New DateTime(2026, 3, 7)
        Dim lContexts As New List(Of ISelContext)
        ' Creates one context for each SELTCaller value, then four more through the other
        ' overloads.
        For Each lCaller As SELTCaller In [Enum].GetValues(GetType(SELTCaller))
            lContexts.Add(SELContextFactory.GetDefaultContext(lCaller, "0CUSTOMER"))
        Next
        lContexts.Add(SELContextFactory.GetDefaultContext(SELTCaller.AnalyzerFilter, "0CUSTOMER", "CUBE1"))
        lContexts.Add(SELContextFactory.GetDefaultContext(SELTCaller.VariableFilter, "0CUSTOMER", "CUBE1", "REGIONS", "", lDate, "20260101"))
        lContexts.Add(SELContextFactory.GetDefaultContextByExtDate(SELTCaller.ValueHelpTool, "0CUSTOMER", "CUBE1", "REGIONS", "", "07.03.2026"))
        ' The parameters carry CUBE1 as info provider, which the last context reports as its
        ' InfoProviderName at the end of the test.
        Dim lParameters As New SelVHParameters(New SelVHParameters.Sel_VHParameters With {.INFOPROV = "CUBE1", .F4_MODE = "M"})
        lContexts.Add(SELContextFactory.GetDefaultContext(lContexts(0).SelectionObject, lParameters, "REGIONS", "", lDate))
        ' The flag is Shared on the factory. It is switched on for the loop, checked to be still
        ' on afterwards, and switched off again so that later tests start without it.
        SELContextFactory.ContextQDIsFilterArea = True
        For Each lContext As ISelContext In lContexts
            ' Clearing the cache before each context makes every LoadInfoObject go to the backend
            ' instead of reusing the previous reply.
            SELDataCache.ClearCache()
            Assert.Equal(SELTProcessResult.Success, lContext.ValueSource.LoadInfoObject("0CUSTOMER", lContext.SelectionObject))
            Assert.Equal("Customer", lContext.SelectionObject.LongText)
            lContext.ValueSource.LoadValues(lContext.SelectionObject, Nothing, lContext.SelectionObject.Attributes)
            ' The first page holds 10 values; further rows need FetchValues and MergeValues.
            Assert.Equal(10, lContext.ValueSource.Values.Count)
        Next
        Assert.True(SELContextFactory.ContextQDIsFilterArea)
        SELContextFactory.ContextQDIsFilterArea = False
        ' Count - 3 is the VariableFilter context, whose DateTo is lDate in yyyyMMdd form; Count -
        ' 1 is the context built from the parameters.
        Assert.Equal("20260307", lContexts(lContexts.Count - 3).SelectionObject.ActiveHierarchy.DateTo)
        Assert.Equal("CUBE1", lContexts(lContexts.Count - 1).SelectionObject.InfoProviderName)
    End Sub

    <Fact>
    Public Sub LoadInfoObjectFillsMetaDataAndCachesTheReply()
        Dim lContext As ISelContext = Loaded("0CUSTOMER")
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        ' Attributes keep the order of the metadata reply, with 0COUNTRY before 0CITY.
        Assert.Equal({"0COUNTRY", "0CITY"}, lObject.Attributes.Cast(Of ISelAttribute).Select(Function(lAttribute) lAttribute.TechName))
        Assert.Equal("Country", lObject.Attributes.Cast(Of ISelAttribute).First().LongText)
        Assert.Equal({SELTReadMode.MasterData, SELTReadMode.Dimension, SELTReadMode.Query}, lObject.AllowedReadModes)
        Assert.True(lObject.AllowedTextTypes.LongText AndAlso lObject.AllowTextSearch AndAlso lObject.AllowHierarchies AndAlso lObject.IsTempHierJoinAllowed)
        Assert.True(lObject.GetAllowedOperators(SELTPresFormat.External).NotBetween)
        ' For long texts Between is not offered, although NotBetween is offered for external keys.
        Assert.False(lObject.GetAllowedOperators(SELTPresFormat.LongText).Between)
        Assert.Equal(SELTReadMode.Dimension, lObject.QueryRunTimeReadMode)
        ' The second call is answered from SELDataCache: no backend is connected any more.
        CommunicationFactory.LogOff()
        Dim lAgain As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.AnalyzerFilter, "0CUSTOMER")
        ' The first context's value source fills a different object, and its two attributes show
        ' that the reply was found in SELDataCache.
        lContext.ValueSource.LoadInfoObject("0CUSTOMER", lAgain.SelectionObject)
        Assert.Equal(2, lAgain.SelectionObject.Attributes.Count)
    End Sub

    <Fact>
    Public Sub CompoundIsAnAttributeWithItsValues()
        Dim lContext As ISelContext = Loaded("0REGION")
        ' 0REGION has exactly one attribute, its compound part with role COMP; Single fails if
        ' there are more.
        Dim lCompound As ISelAttribute = lContext.SelectionObject.Attributes.Cast(Of ISelAttribute).Single()
        Assert.True(lContext.SelectionObject.IsCompoundCharacteristic)
        Assert.Equal("COMP", lCompound.Role)
        ' The attribute is made visible before LoadValues, and the compounded country key is then
        ' read from the loaded values.
        lCompound.Visible = True
        lContext.ValueSource.LoadValues(lContext.SelectionObject, Nothing, lContext.SelectionObject.Attributes)
        Assert.Equal("US", lContext.ValueSource.Values(1).AttributeKey("0COUNTRY"))
    End Sub

    <Fact>
    Public Sub LoadValuesPagesUntilAllRowsAreMergedAndBound()
        Dim lContext As ISelContext = Loaded("0CUSTOMER")
        Dim lSource As ISelGetMetaData = lContext.ValueSource
        ' All attributes are made visible so their keys and texts come with the rows checked
        ' below.
        For Each lAttribute As ISelAttribute In lContext.SelectionObject.Attributes
            lAttribute.Visible = True
        Next
        lSource.LoadValues(lContext.SelectionObject, Nothing, lContext.SelectionObject.Attributes)
        Assert.Equal(10, lSource.Values.Count)
        ' Each pass fetches the next page and merges it. The loop ends as soon as either call
        ' returns False, after the first 10 rows have grown to 12.
        While lSource.FetchValues("0CUSTOMER") AndAlso lSource.MergeValues()
        End While
        Assert.Equal(12, lSource.Values.Count)
        Dim lLast As ISelSelectionValue = lSource.Values(11)
        Assert.Equal({"1011", "0000001011", "Meyer Maschinen AG"}, {lLast.TechName, lLast.InternalValue, lLast.LongText})
        Assert.Equal({"US", "United States of America", "Boston"}, {lSource.Values(0).AttributeKey("0COUNTRY"), lSource.Values(0).AttributeText("0COUNTRY"), lSource.Values(0).AttributeKey("0CITY")})
        ' BindValues puts a DataView of all 12 rows behind the grid and adds a table style whose
        ' second column maps to the external key.
        Using lGrid As New DataGrid With {.Width = 600}
            lSource.BindValues(lGrid, lContext.SelectionObject)
            Assert.Equal(12, DirectCast(lGrid.DataSource, DataView).Count)
            Assert.Equal("IOBJ_0CUSTOMER_EXT", lGrid.TableStyles(0).GridColumnStyles(1).MappingName)
        End Using
    End Sub

    <Fact>
    Public Sub LoadSearchResultsFiltersByConditions()
        Dim lContext As ISelContext = Loaded("0CUSTOMER")
        ' Between includes both bounds, so 1002 to 1004 gives three values.
        Assert.Equal("1002 1003 1004", Found(lContext, Condition("0CUSTOMER", SELTSignType.Including, SELTOperatorType.Between, "1002", "1004")))
    End Sub

    <Fact>
    Public Sub FilterOptionsAndSigns()
        Dim lContext As ISelContext = Loaded("0CUSTOMER")
        Dim lIn As SELTSignType = SELTSignType.Including
        Assert.Equal("1010", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.Equal, "1010")))
        Assert.Equal("", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.Equal, "999")))
        ' The bounds 1001 and 1010 are excluded as well, leaving only the two ends of 1000 to
        ' 1011.
        Assert.Equal("1000 1011", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.NotBetween, "1001", "1010")))
        Assert.Equal("1000 1001", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.LessEqual, "1001")))
        Assert.Equal("1000", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.LessThan, "1001")))
        Assert.Equal("1010 1011", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.GreaterEqual, "1010")))
        Assert.Equal("1011", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.GreaterThan, "1010")))
        ' CP: * any text, + one character, case ignored; a value without * is searched as *value*.
        Assert.Equal("1005 1009", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.ContainsPattern, "+a*S*", iFormat:=SELTPresFormat.LongText)))
        ' Without *, the pattern becomes *SS* and is matched against short texts.
        Assert.Equal("1003", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.ContainsPattern, "SS", iFormat:=SELTPresFormat.ShortText)))
        ' Signs: any including condition, then no excluding one (NE, EQ); on an attribute too.
        Assert.Equal("1001 1002", Found(lContext, Condition("0CUSTOMER", lIn, SELTOperatorType.LessEqual, "1002"),
                                        Condition("0CUSTOMER", SELTSignType.Excluding, SELTOperatorType.Equal, "1000"),
                                        Condition("0CUSTOMER", SELTSignType.Including, SELTOperatorType.Equal, "1011"),
                                        Condition("0CUSTOMER", SELTSignType.Excluding, SELTOperatorType.Equal, "1011")))
        ' Conditions on the attribute 0COUNTRY take part in the same search as those on 0CUSTOMER.
        ' Of the customers up to 1003, only 1000 and 1003 pass all three.
        Assert.Equal("1000 1003", Found(lContext, Condition("0COUNTRY", lIn, SELTOperatorType.NotEqual, "DE"),
                                        Condition("0COUNTRY", SELTSignType.Excluding, SELTOperatorType.Equal, "FR"),
                                        Condition("0CUSTOMER", lIn, SELTOperatorType.LessEqual, "1003")))
    End Sub

    <Fact>
    Public Sub PagingStopsPastTheLastRowAndHonoursMaxRows()
        Dim lContext As ISelContext = Loaded("0CUSTOMER")
        Dim lSource As ISelGetMetaData = lContext.ValueSource
        ' MaxRows 11 caps the merged list, so one merge adds a single row to the first 10.
        lContext.SelectionObject.MaxRows = 11
        lSource.LoadValues(lContext.SelectionObject, Nothing, lContext.SelectionObject.Attributes)
        Assert.True(lSource.FetchValues("0CUSTOMER") AndAlso lSource.MergeValues())
        Assert.Equal(11, lSource.Values.Count)
        ' A further page can still be fetched, but MergeValues returns False and adds nothing past
        ' the limit.
        Assert.True(lSource.FetchValues("0CUSTOMER"))
        Assert.False(lSource.MergeValues())
        Assert.Equal(11, lSource.Values.Count)
    End Sub

    <Fact>
    Public Sub UnknownCharacteristicIsABackendError()
        ' 0NOTHING is not known to the backend, so LoadValues leaves Values as Nothing.
        Dim lContext As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0NOTHING")
        lContext.ValueSource.LoadValues(lContext.SelectionObject, Nothing, lContext.SelectionObject.Attributes)
        Assert.Null(lContext.ValueSource.Values)
        ' AndAlso skips MergeValues when FetchValues returns False; either way, no page is added.
        Assert.False(lContext.ValueSource.FetchValues("0NOTHING") AndAlso lContext.ValueSource.MergeValues())
        Dim lMessages As RZX0.RRX_MESGTable = Nothing
        ' The backend's message table is read afterwards, and its first text names the unknown
        ' characteristic.
        CommunicationFactory.RZX0.rszxMessagesGet("1", lMessages, 0)
        Assert.Contains("0NOTHING", lMessages(0).TEXT)
    End Sub

End Class
