''' <summary>
''' Hierarchy search condition that adds a parent node, a maximum search level, key or text
''' matching, and a GetTree flag.
''' </summary>
Public Interface ISelHierSelectionCondition
    Inherits ISelSelectionCondition

    Property ParentNodeId As String
    Property MaxSearchLevel As Integer
    Property SearchInText As Boolean
    Property SearchInKey As Boolean
    Property GetTree As Boolean
End Interface
