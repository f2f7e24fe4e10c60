''' <summary>
''' Bundles nine independent Boolean flags, one per comparison operator, from Equal through
''' NotBetween. The constructor takes them in declaration order and copies each to its public field.
''' Being a structure, every assignment or argument pass copies all nine flags, so changing a copy
''' leaves the original as it was.
''' </summary>
Public Structure SelAllowedOperators

    Public Sub New(ByVal iEqual As Boolean, ByVal iBetween As Boolean, ByVal iContainsPattern As Boolean, ByVal iGreaterEqual As Boolean, ByVal iLessEqual As Boolean, ByVal iGreaterThan As Boolean, ByVal iLessThan As Boolean, ByVal iNotEqual As Boolean, ByVal iNotBetween As Boolean)
        Equal = iEqual
        Between = iBetween
        ContainsPattern = iContainsPattern
        GreaterEqual = iGreaterEqual
        LessEqual = iLessEqual
        GreaterThan = iGreaterThan
        LessThan = iLessThan
        NotEqual = iNotEqual
        NotBetween = iNotBetween
    End Sub

    Public Equal As Boolean
    Public Between As Boolean
    Public ContainsPattern As Boolean
    Public GreaterEqual As Boolean
    Public LessEqual As Boolean
    Public GreaterThan As Boolean
    Public LessThan As Boolean
    Public NotEqual As Boolean
    Public NotBetween As Boolean

End Structure
