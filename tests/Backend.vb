Imports com.sap.bi.et.Communication

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Connects the backend stand-in to the tests' data file, with an empty reply cache.</summary>
Friend Module Backend
    Public Sub Connect()
        SELDataCache.ClearCache()
        CommunicationFactory.Connect(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Backend).Assembly.CodeBase).LocalPath), "data.xml"))
    End Sub
End Module
