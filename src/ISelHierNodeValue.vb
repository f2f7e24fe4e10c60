''' <summary>
''' Node of a hierarchy with texts, node key, parent key and a Children collection, so nodes form a
''' tree by nesting.
''' </summary>
Public Interface ISelHierNodeValue
    Inherits ISelTexts

    Property TechName As String
    Property InternalValue As String
    ReadOnly Property NodeKey As String
    ReadOnly Property NodeIObjName As String
    ReadOnly Property ParentKey As String
    ReadOnly Property HasChildren As Boolean
    Property Children As ISelHierNodeValues
End Interface
