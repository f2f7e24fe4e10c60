''' <summary>Favourites, history and settings saved through SelGetMetaData and read back on a new one.</summary>
Public Class PersonalTests
    ''' <summary>
    ''' Both come from one context, so every load and save in a test goes through the same value
    ''' source and info object.
    ''' </summary>
    Private ReadOnly mSource As ISelGetMetaData
    Private ReadOnly mInfo As ISelInfoObject

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test connects and gets its own context
    ''' before it runs.
    ''' </summary>
    Public Sub New()
        Backend.Connect()
        Dim lContext As SelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER")
        mSource = lContext.ValueSource
        mInfo = lContext.SelectionObject
    End Sub

    ''' <summary>An entry made from a selected value (a node when a hierarchy is given), as the selector makes it.</summary>
    Private Shared Function Entry(ByVal iExt As String, Optional ByVal iHighExt As String = Nothing, Optional ByVal iHierarchy As String = Nothing) As ISelPersonalValue
        ' Builds the selected value by hand: EQ for a single value, BT when a high value is given,
        ' and a hierarchy name with its flag only when one is passed. SELConvert then turns it
        ' into a personal value.
        Dim lValue As ISelFullSelectedValue = New SelSelectedValues().CreateSelectedValue()
        lValue.InfoObjectName = "0CUSTOMER"
        lValue.ValueLowExt = iExt
        lValue.ValueHighExt = iHighExt
        lValue.ValueOperator = If(iHighExt Is Nothing, "EQ", "BT")
        lValue.ValueSign = "I"
        lValue.LowFlag = SELTLowHighFlag.Value
        lValue.HierName = iHierarchy
        If iHierarchy IsNot Nothing Then lValue.HierNameFlag = SELTLowHighFlag.Value
        Return SELConvert.ToPersonalValue(lValue, False)
    End Function

    ''' <summary>
    ''' Returns the TechNames in list order; a range shows as "low - high", for example "1002 -
    ''' 1004".
    ''' </summary>
    Private Shared Function Names(ByVal iValues As ISelPersonalValues) As String()
        Return iValues.Cast(Of ISelPersonalValue).Select(Function(v) v.TechName).ToArray()
    End Function

    ''' <summary>
    ''' SaveFavourites is called only after the list has been loaded and extended, so it receives
    ''' the stored entries plus the new ones.
    ''' </summary>
    Private Sub SaveFavourites(ByVal ParamArray iEntries() As ISelPersonalValue)
        mSource.LoadFavourites(mInfo, Nothing)
        For Each lEntry As ISelPersonalValue In iEntries
            mSource.Favourites.Add(lEntry)
        Next
        mSource.SaveFavourites(mInfo)
    End Sub

    <Fact>
    Public Sub SavedFavouritesAndValueSetComeBack()
        SaveFavourites(Entry("1001"))
        Dim lSet As ISelPersonalValues = New SelPersonalValues
        lSet.Add(Entry("1002"))
        lSet.Add(Entry("1003"))
        ' The set is stored under the name EU. It comes back as one favourite showing the
        ' description, with LowFlag PersValueSet, and its members come back through
        ' LoadFavouriteChildren.
        mSource.SaveUserFavourites(mInfo, lSet, "EU", "European customers")

        ' A new SelGetMetaData over a new SelRfcInterface reads what was saved instead of what
        ' mSource holds in memory.
        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        lFresh.LoadFavourites(mInfo, Nothing)
        ' The single favourite 1001 shows the customer's master-data text and keeps the internal
        ' value padded to ten digits.
        Assert.Equal({"Becker Trading GmbH", "European customers"}, lFresh.Favourites.Cast(Of ISelPersonalValue).Select(Function(v) v.DisplayText))
        Assert.Equal("0000001001", lFresh.Favourites(0).LowValue)
        Assert.Equal(SELTPersValFlag.PersValueSet, lFresh.Favourites(1).LowFlag)
        Assert.Equal({"1002", "1003"}, Names(lFresh.LoadFavouriteChildren(mInfo, Nothing, "EU")))
    End Sub

    <Fact>
    Public Sub DeleteRemovesOnlyTheGivenFavouritesAndASetsMembers()
        SaveFavourites(Entry("1001"), Entry("1002"), Entry("1003"))
        Dim lSet As ISelPersonalValues = New SelPersonalValues
        lSet.Add(Entry("1004"))
        mSource.SaveUserFavourites(mInfo, lSet, "US", "American customers")

        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        lFresh.LoadFavourites(mInfo, Nothing)
        Dim lDelete As ISelPersonalValues = New SelPersonalValues
        ' Index 1 is 1002 and index 3 is the US set, which was saved after the three single
        ' favourites.
        lDelete.Add(lFresh.Favourites(1))
        lDelete.Add(lFresh.Favourites(3))
        lFresh.DeleteFavourites(mInfo, lDelete)
        lFresh.LoadFavourites(mInfo, Nothing)
        Assert.Equal({"1001", "1003"}, Names(lFresh.Favourites))
        ' Deleting the set also removes its members, so LoadFavouriteChildren for US finds none.
        Assert.Equal(0, lFresh.LoadFavouriteChildren(mInfo, Nothing, "US").Count)
    End Sub

    <Fact>
    Public Sub LoadKeepsOnlyEntriesMeetingAFilterCondition()
        Dim lRange As ISelPersonalValue = Entry("1002", "1004")
        ' Entry fills only the external high value, so the internal and NC high values are set
        ' here and checked again after loading.
        lRange.HighValue = "0000001004"
        lRange.HighValueNC = "1004"
        SaveFavourites(Entry("1001"), lRange)
        Dim lSingle As New SelPersFilterCondition With {.ValueFlag = SELTPersValFlag.Value, .ParameterSelection = SELTParameterSelection.SingleValue}
        Dim lInterval As New SelPersFilterCondition With {.ValueFlag = SELTPersValFlag.Value, .ParameterSelection = SELTParameterSelection.Interval}
        Dim lExcluding As New SelPersFilterCondition With {.ValueFlag = SELTPersValFlag.Value, .Sign = SELTSignType.Excluding}

        mSource.LoadFavourites(mInfo, {lSingle})
        Assert.Equal({"1001"}, Names(mSource.Favourites))
        ' An empty condition passed together with the interval one brings back both 1001 and the
        ' range, and the range's high values survive the round trip.
        mSource.LoadFavourites(mInfo, {New SelPersFilterCondition, lInterval})
        Assert.Equal({"1001", "1002 - 1004"}, Names(mSource.Favourites))
        Assert.Equal("0000001004|1004", mSource.Favourites(1).HighValue & "|" & mSource.Favourites(1).HighValueNC)
        mSource.LoadFavourites(mInfo, {lExcluding})
        Assert.Equal(0, mSource.Favourites.Count)
    End Sub

    <Fact>
    Public Sub SavedHistoryComeBackPastTheCacheAndPerHierarchy()
        ' The metadata reply is cached first; the history must not be read from it.
        mSource.LoadInfoObject("0CUSTOMER", mInfo)
        ' History is loaded before inserting. Each Insert at index 0 puts the newest entry first,
        ' so the reload reads 1002, then 1001.
        mSource.LoadHistory(mInfo, Nothing)
        mSource.History.Insert(0, Entry("1001"))
        mSource.History.Insert(0, Entry("1002"))
        mSource.SaveHistory(mInfo)
        mSource.LoadHistory(mInfo, Nothing)
        Assert.Equal({"1002", "1001"}, Names(mSource.History))

        Dim lHierarchy As ISelHierarchy = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER", "", "REGIONS", "", New DateTime(9999, 12, 31)).SelectionObject.ActiveHierarchy
        mSource.LoadHierHistory(mInfo, lHierarchy, Nothing)
        mSource.HierHistory.Insert(0, Entry("EUROPE", iHierarchy:="REGIONS"))
        mSource.SaveHierHistory(mInfo, lHierarchy)
        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        lFresh.LoadHierHistory(mInfo, lHierarchy, Nothing)
        ' The text Europe comes from the fresh load, because the saved entry carried only the key
        ' EUROPE.
        Assert.Equal("Europe", lFresh.HierHistory(0).DisplayText)
        Assert.Equal(1, lFresh.HierHistory.Count)
    End Sub

    <Fact>
    Public Sub HistoryKeepsTheTwentyMostRecent()
        mSource.LoadHistory(mInfo, Nothing)
        ' Inserts 25 ranges, each at the front. Mod binds tighter than +, so the low end is 1000 +
        ' (i Mod 6) and the high end is 1006 + i \ 6; i = 24 gives 1000 - 1010, the newest.
        For i As Integer = 0 To 24
            mSource.History.Insert(0, Entry(CStr(1000 + i Mod 6), CStr(1006 + i \ 6)))
        Next
        mSource.SaveHistory(mInfo)
        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        lFresh.LoadHistory(mInfo, Nothing)
        Dim lNames As String() = Names(lFresh.History)
        ' Only the 20 most recent survive, i = 24 down to i = 5, so the oldest one kept is 1005 -
        ' 1006.
        Assert.Equal({20, "1000 - 1010", "1005 - 1006"}, {lNames.Length, lNames(0), lNames(19)})

        lFresh.History.Insert(0, Entry("1011"))
        lFresh.SaveHistory(mInfo)
        lFresh.LoadHistory(mInfo, Nothing)
        ' One more entry at the front pushes the oldest kept one out, leaving 1011 followed by the
        ' first 19 earlier names.
        Assert.Equal({"1011"}.Concat(lNames.Take(19)), Names(lFresh.History))
    End Sub

    <Fact>
    Public Sub SavedSettingsAreRestoredOnAFreshObject()
        mSource.LoadInfoObject("0CUSTOMER", mInfo)
        ' Attributes(1) is the attribute read back below under the key 0CITY.
        mInfo.Attributes(1).Visible = True
        mInfo.Attributes(1).UserSetPresentationType = SELTPresentation.Key
        mInfo.UserSetReadMode = SELTReadMode.Dimension
        mInfo.MaxRows = 250
        mInfo.UserSetPresentationType = SELTPresentation.TextKey
        mInfo.TextType = SELTTextType.MediumText
        mSource.SaveSettings(mInfo)

        Dim lInfo As ISelInfoObject = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER").SelectionObject
        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        ' The fresh object needs its metadata, including attributes, before LoadSettings can apply
        ' the saved values to them.
        lFresh.LoadInfoObject("0CUSTOMER", lInfo)
        lFresh.LoadSettings(lInfo)
        Assert.Equal(SELTPresentation.Key, lInfo.Attributes("0CITY").UserSetPresentationType)
        Assert.Equal(SELTReadMode.Dimension, lInfo.UserSetReadMode)
        Assert.Equal(250, lInfo.MaxRows)
        Assert.Equal(SELTPresentation.TextKey, lInfo.UserSetPresentationType)
        Assert.Equal(SELTTextType.MediumText, lInfo.TextType)
    End Sub
End Class
