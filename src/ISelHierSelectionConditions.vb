''' <summary>
''' Hierarchy condition collection that inherits the plain condition collection and overloads or
''' shadows its members with hierarchy-typed ones. Callers holding the base interface type still
''' reach the base members.
''' </summary>
Public Interface ISelHierSelectionConditions
    Inherits ISelSelectionConditions

    Overloads Sub Add(ByVal iSelectionValue As ISelHierSelectionCondition)
    Overloads Sub Remove(ByVal iSelectionValue As ISelHierSelectionCondition)
    Shadows ReadOnly Property Count As Integer
    Shadows Function Contains(ByVal iKey As String) As Boolean
    Shadows Default Property Item(ByVal iKey As String) As ISelHierSelectionCondition
    Shadows Default Property Item(ByVal iIndex As Integer) As ISelHierSelectionCondition
End Interface
