''' <summary>
''' One value offered for selection, with texts, internal and non-concatenated forms, key and text
''' lookup by attribute name, and Children with IsLeafNode for nesting.
''' </summary>
Public Interface ISelSelectionValue
    Inherits ISelTexts

    Property TechName As String
    ReadOnly Property InternalValue As String
    ReadOnly Property InternalValueNC As String
    ReadOnly Property ExternalValueNC As String
    Property NodeIObjName As String
    Function AttributeKey(ByVal iAttributeName As String) As String
    Function AttributeText(ByVal iAttributeName As String) As String
    Property Children As ISelSelectionValues
    Property IsLeafNode As Boolean
End Interface
