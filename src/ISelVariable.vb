''' <summary>
''' Read-only description of a variable: uid, technical name, long and display text, type,
''' context-free flag, parameter selection, and date and version flags.
''' </summary>
Public Interface ISelVariable
    ReadOnly Property Uid As String
    ReadOnly Property TechName As String
    ReadOnly Property LongText As String
    ReadOnly Property VariableType As SELTVariableType
    ReadOnly Property IsContextFree As Boolean
    ReadOnly Property ParameterSelection As SELTParameterSelection
    ReadOnly Property DisplayText As String
    ReadOnly Property IsDate As Boolean
    ReadOnly Property IsVersion As Boolean
End Interface
