''' <summary>
''' Personal value for hierarchies that adds a NotUniqueValue string.
''' </summary>
Public Interface ISelHierPersonalValue
    Inherits ISelPersonalValue

    Property NotUniqueValue As String
End Interface
