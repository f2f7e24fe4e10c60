' Stand-ins for namespaces of outside assemblies that the library imports but uses nothing of.
Namespace com.sap.bi.et.selector.xbase
    Public Class Placeholder
    End Class
End Namespace
Namespace com.sap.rfc.bex.et.selector.api
    Public Class Placeholder
    End Class
End Namespace
Namespace BExCommon.GlobalHelper
    Public Class Placeholder
    End Class
End Namespace
