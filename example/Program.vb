Imports com.sap.bi.et.Communication
Imports com.sap.bi.et.selector.api

' Plays a caller of the library: connects the backend stand-in to its data file, gets a context
' and runs the jobs, printing what comes back.
Module Program
    Sub Main(ByVal iArgs() As String)
        CommunicationFactory.Connect(If(iArgs.Length > 0, iArgs(0), "data.xml"))
        ' The context supplies the selection object and the value source. The same lSource serves
        ' the value list, search, favourites, history, variables and validation below.
        Dim lContext As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.ValueHelpTool, "0CUSTOMER", "CUBE1")
        Dim lObject As ISelInfoObject = lContext.SelectionObject
        Dim lSource As ISelGetMetaData = lContext.ValueSource

        ' This fills lObject, so TechName, LongText and Attributes can only be read after this
        ' call.
        lSource.LoadInfoObject("0CUSTOMER", lObject)
        Console.WriteLine("Characteristic: " & lObject.TechName & " (" & lObject.LongText & "), " & lObject.Attributes.Count & " attributes")

        lSource.LoadValues(lObject, Nothing, lObject.Attributes)
        Console.WriteLine("First page: " & lSource.Values.Count & " values")
        ' AndAlso short-circuits, so MergeValues runs only after FetchValues returned True. The
        ' loop ends at the first False from either call, and its body is empty.
        While lSource.FetchValues("0CUSTOMER") AndAlso lSource.MergeValues()
        End While
        Console.WriteLine("All pages: " & lSource.Values.Count & " values")
        ' With no values the loop runs from 0 to -1 and prints nothing.
        For i As Integer = 0 To lSource.Values.Count - 1
            Console.WriteLine("  " & lSource.Values(i).TechName & "  " & lSource.Values(i).LongText)
        Next

        Dim lConditions As ISelSelectionConditions = New SelSelectionConditions
        lConditions.Add(New SelSelectionCondition With {.ObjName = "0CUSTOMER", .Sign = SELTSignType.Including, .Operator = SELTOperatorType.ContainsPattern, .LowValue = "10*", .PresentationFormat = SELTPresFormat.External})
        lSource.LoadSearchResults(lObject, lConditions, lObject.Attributes)
        Console.WriteLine("Search 10*: " & lSource.SearchResults.Count & " values")

        ' A second context, built with the hierarchy name REGIONS, gives a separate selection
        ' object and value source for the hierarchy calls.
        Dim lHierContext As ISelContext = SELContextFactory.GetDefaultContext(SELTCaller.QueryDefinition, "0CUSTOMER", "CUBE1", "REGIONS", "", New DateTime(9999, 12, 31))
        Dim lHierObject As ISelInfoObject = lHierContext.SelectionObject
        lHierContext.ValueSource.LoadHierNodes(lHierObject, lHierObject.ActiveHierarchy, Nothing)
        ' Index 0 is only valid if LoadHierNodes returned at least one node.
        Dim lRoot As ISelHierNodeValue = lHierContext.ValueSource.HierNodeValues(0)
        ' Children are read from lRoot only after this call has loaded them.
        lHierContext.ValueSource.LoadChildNodes(lHierObject, lRoot, Nothing)
        Console.WriteLine("Hierarchy REGIONS: " & lRoot.DisplayText & " has " & lRoot.Children.Count & " child nodes")

        ' This builds one including single value, EQ 1001, which is stored below as both a
        ' favourite and a history entry.
        Dim lSelected As ISelFullSelectedValue = New SelSelectedValues().CreateSelectedValue()
        lSelected.InfoObjectName = "0CUSTOMER"
        lSelected.ValueLowExt = "1001"
        lSelected.ValueOperator = "EQ"
        lSelected.ValueSign = "I"
        lSelected.LowFlag = SELTLowHighFlag.Value
        lSource.LoadFavourites(lObject, Nothing)
        lSource.Favourites.Add(SELConvert.ToPersonalValue(lSelected, False))
        lSource.SaveFavourites(lObject)
        lSource.LoadHistory(lObject, Nothing)
        ' Inserting at 0 puts the new entry first, which is the one History(0) prints.
        lSource.History.Insert(0, SELConvert.ToPersonalValue(lSelected, False))
        lSource.SaveHistory(lObject)
        Dim lFresh As ISelGetMetaData = New SelGetMetaData(New SelRfcInterface)
        lFresh.LoadFavourites(lObject, Nothing)
        lFresh.LoadHistory(lObject, Nothing)
        Console.WriteLine("Favourites: " & lFresh.Favourites(0).DisplayText & "; history: " & lFresh.History(0).DisplayText)

        lSource.LoadVariables(lObject)
        ' Variables(0) needs at least one variable.
        Console.WriteLine("Variables: " & lSource.Variables.Count & ", first " & lSource.Variables(0).TechName)
        Dim lValid As ISelFullSelectedValues = Nothing
        Dim lUnknown As ISelFullSelectedValues = Nothing
        ' lValid and lUnknown start as Nothing and are filled ByRef. The For Each loops need both
        ' set, or they throw a NullReferenceException.
        lSource.ValidateInputString("1000 - 1003;!1002;9999", lObject, Nothing, lValid, lUnknown, Nothing)
        For Each lValue As ISelFullSelectedValue In lValid
            Console.WriteLine("  valid " & lValue.ValueSign & lValue.ValueOperator & " " & lValue.ValueLowExt & " " & lValue.ValueLowText)
        Next
        For Each lValue As ISelFullSelectedValue In lUnknown
            Console.WriteLine("  unknown " & lValue.ValueLowExt)
        Next
    End Sub
End Module
