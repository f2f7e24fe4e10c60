Imports com.sap.bi.et.Communication

''' <summary>Texts, help links, messages and the request text, through the library's own classes.</summary>
Public Class ServicesTests

    <Fact>
    Public Sub TextsWithAndWithoutParameters()
        Assert.Equal("Show", SELTexts.Show)
        Assert.Equal("Search condition for Customer [CUST] is not valid; Operator CP in presentation format Text is not allowed.", SELTexts.SearchConditionNotValid("Customer", "CUST", "CP", "Text"))
        Assert.Equal("Search condition not valid", SELTexts.SearchConditionNotValid())
    End Sub

    <Fact>
    Public Sub HelpLinkConnectedAndNot()
        Backend.Connect()
        Assert.EndsWith("eOpenInterfaceSearch.htm", SELHelp.GetHelpForSearchView())
        CommunicationFactory.LogOff()
        Assert.Equal("", SELHelp.GetHelpForSearchView())
    End Sub

    <Fact>
    Public Sub ErrorIsShown()
        Dim lWriter As New IO.StringWriter
        Dim lListener As New TextWriterTraceListener(lWriter)
        Trace.Listeners.Add(lListener)
        Try
            SELErrorHandler.ShowError("The following values are not present in masterdata :9999")
            Trace.Flush()
        Finally
            Trace.Listeners.Remove(lListener)
        End Try
        Assert.Contains("Please correct the following errors :", lWriter.ToString)
        Assert.Contains("E: The following values are not present in masterdata :9999 - The following values are not present in masterdata :9999 (9999)", lWriter.ToString)
    End Sub

    ''' <summary>
    ''' A request the library writes (a plain name given twice, an indexed name, a Nothing value)
    ''' reads back the same in the backend stand-in; listed parameters go quoted when the server
    ''' escapes parameters (70016) and plain when it does not (70015).
    ''' </summary>
    <Fact>
    Public Sub ParameterTextRoundTripsWithAndWithoutEscaping()
        For Each lVersion As String In {"70016", "70015"}
            WrapperTests.ConnectVersion(lVersion)
            Dim lParameter As New SelParameter
            lParameter.Add("IOBJNM", "0CITY")
            lParameter.Add("IOBJNM", "0CUSTOMER")
            lParameter.Add("FILTER_VALUE_LOW_EXT", 2, "10""00")
            lParameter.Add("VARNM", Nothing)
            Dim lRead As New Request(lParameter.ToString, SELCapabilities.isParameterEscaping())
            Assert.Equal({"0CUSTOMER", "10""00", "", "2"}, {lRead.Value("IOBJNM"), lRead.Value("FILTER_VALUE_LOW_EXT", 2), lRead.Value("VARNM"), CStr(lRead.Count("FILTER_VALUE_LOW_EXT"))})
            Assert.True(lRead.Has("VARNM"))
            Assert.Equal(lVersion = "70016", lParameter.ToString.Contains("V=""&quot;10&quot;00&quot;"""))
        Next
    End Sub

End Class
