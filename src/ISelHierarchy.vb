''' <summary>
''' One hierarchy of an info object: identifiers, technical name, version, the DateTo, DateToExt and
''' TextDate strings, a temporary-hierarchy value, and standard and key-date flags.
''' </summary>
Public Interface ISelHierarchy
    Inherits ISelTexts

    Property HierId As String
    Property HierSID As String
    Property HierSVER As String
    Property TechName As String
    Property Version As String
    Property DateTo As String
    Property DateToExt As String
    Property TextDate As String
    Property TempHierValue As String
    Property IsStandard As Boolean
    Property UseKeyDate As Boolean
End Interface
