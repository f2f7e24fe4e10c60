''' <summary>
''' Non-generic IList of full selected values. It adds typed Add and Item members that overload or
''' shadow the base members, string-key lookup, a factory for new entries, and a comparison against
''' another such list.
''' </summary>
Public Interface ISelFullSelectedValues
    Inherits IList

    Overloads Function Add(ByVal iSelectedValue As ISelFullSelectedValue) As Integer
    Overloads Function Add(ByVal iTechName As String, ByVal iLongText As String) As Boolean
    Overloads Function Contains(ByVal iKey As String) As Boolean
    Shadows Default Property Item(ByVal iIndex As Integer) As ISelFullSelectedValue
    Shadows Default Property Item(ByVal iKey As String) As ISelFullSelectedValue
    Function Equals(ByVal iSelectedValues As ISelFullSelectedValues) As Boolean
    Function CreateSelectedValue() As ISelFullSelectedValue
    Shadows Sub Clear()
End Interface
