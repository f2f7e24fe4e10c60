''' <summary>
''' Variable editor contract that creates a variable of a given type, optionally for an info object
''' name, or edits and deletes one by name or uid; each of these returns a Boolean. SetRestrictions
''' limits entry to single values or intervals. GetEditorResult returns the same fields that
''' ISelVariable exposes through ByRef parameters.
''' </summary>
Public Interface ISelVariableEditor
    Function NewVariable(ByVal iType As SELTVariableType, Optional ByVal iInfoObjName As String = "", Optional ByVal iContextQDIsFilterArea As Boolean = False) As Boolean
    Function EditVariableByName(ByVal iVarName As String) As Boolean
    Function EditVariableByUID(ByVal iVarUID As String) As Boolean
    Function DeleteVariableByName(ByVal iVarName As String) As Boolean
    Function DeleteVariableByUID(ByVal iVarUID As String) As Boolean
    Sub SetRestrictions(ByVal iSingleValuesOnly As Boolean, ByVal iIntervalsOnly As Boolean)
    Sub GetEditorResult(ByRef eVarUID As String, ByRef eVarName As String, ByRef eVarType As SELTVariableType, ByRef eVarText As String, ByRef eIsContextFree As Boolean, ByRef eParameterSelection As SELTParameterSelection, ByRef eIsDate As Boolean, ByRef eIsVersion As Boolean)
End Interface
