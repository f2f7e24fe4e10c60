''' <summary>
''' Extends a selected value with hierarchy name, version and key date, each in internal, external
''' or text form. It also adds ShiftLow and ShiftHigh strings, non-concatenated internal and
''' external bounds, and a SELTLowHighFlag for the low and high values, hierarchy name, version, key
''' date and temporary hierarchy. It is cloneable and exposes a read-only Tag.
''' </summary>
Public Interface ISelFullSelectedValue
    Inherits ISelSelectedValue, ICloneable

    Property ShiftLow As String
    Property ShiftHigh As String
    Property HierName As String
    Property HierNameExt As String
    Property HierVersion As String
    Property HierVersionExt As String
    Property HierVersionText As String
    Property HierDateTo As String
    Property HierDateToExt As String
    Property HierDateToText As String
    Property LowFlag As SELTLowHighFlag
    Property HighFlag As SELTLowHighFlag
    Property HierNameFlag As SELTLowHighFlag
    Property HierText As String
    Property HierVersionFlag As SELTLowHighFlag
    Property HierDateToFlag As SELTLowHighFlag
    Property NodeIObjName As String
    Property TempHierFlag As SELTLowHighFlag
    Property TempHierValue As String
    Property ValueLowIntNC As String
    Property ValueHighIntNC As String
    Property ValueLowExtNC As String
    Property ValueHighExtNC As String
    Property IsNonConcatenatedMode As Boolean
    ReadOnly Property Tag As Object
End Interface
