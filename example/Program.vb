Imports com.sap.bi.et.selector.api

' Plays a caller of the library: connects the backend stand-in to its data file, gets a context
' and runs the jobs, printing what comes back.
Module Program
    Sub Main(ByVal iArgs() As String)
        Console.WriteLine("ToAbap(True) = """ & SELConvert.ToAbap(True) & """")
    End Sub
End Module
