''' <summary>
''' Extends an attribute into the full object a selector works on. It carries read modes (current,
''' user-set, design-time, run-time and the allowed list), multiplicity settings for values,
''' hierarchies and ranges, Allow flags that switch features on or off, a session handle and an info
''' provider name. It holds Attributes and Hierarchies collections, filled through the
''' CreateAttribute/AddAttribute and CreateHierarchy/AddHierarchy pairs. It also tracks an active
''' hierarchy and a presentation hierarchy. Selection conditions, variable type and the variable
''' editor are stored here, and the metadata source methods receive this whole object.
''' </summary>
Public Interface ISelInfoObject
    Inherits ISelAttribute

    Property DisplayType As SELTDisplayType
    Property ReadMode As SELTReadMode
    Property QueryDesignTimeReadMode As SELTReadMode
    Property QueryRunTimeReadMode As SELTReadMode
    Property ValueMultiplicity As SELTMultiplicity
    Property HierMultiplicity As SELTMultiplicity
    Property RangeMultiplicity As SELTMultiplicity
    Property AllowVariables As Boolean
    Property AllowTrex As Boolean
    Property StartMode As SELTStartMode
    Property AllowRestrictions As Boolean
    Property AllowSettings As Boolean
    Property AllowFavourites As Boolean
    Property AllowHistory As Boolean
    Property AllowDirectInput As Boolean
    Property AllowedReadModes As SELTReadMode()
    Property MaxRows As Integer
    Property InfoProviderName As String
    ReadOnly Property Attributes As ISelAttributes
    Property UserSetReadMode As SELTReadMode
    Property SessionHandle As String
    Property VariableEditor As ISelVariableEditor
    Property UseConcatenatedValue As Boolean
    Property IsInVariableScreen As Boolean
    Property UserEntryInInternalFormat As Boolean
    Property IsCompoundCharacteristic As Boolean
    Property ShowOnlyAuthorizedValues As Boolean
    ReadOnly Property Hierarchies As ISelHierarchies
    Function CreateAttribute() As ISelAttribute
    Function CreateHierarchy() As ISelHierarchy
    Function AddAttribute(ByVal iAttribute As ISelAttribute) As Boolean
    Function AddHierarchy(ByVal iHierarchy As ISelHierarchy) As Boolean
    Property IsHierarchyActive As Boolean
    Property ActiveHierarchy As ISelHierarchy
    Property VHParameters As SelVHParameters
    Property VariableType As SELTVariableType
    Property SelectionConditions As ISelSelectionConditions
    Property IsTimeDependent As Boolean
    Property IsStructureTimeDependent As Boolean
    Property IsVersionDependent As Boolean
    Property IsTempHierJoinAllowed As Boolean
    Property AllowHierarchies As Boolean
    Property AllowVariableOffset As Boolean
    Property AllowLowerCase As Boolean
    Property BaseCharName As String
    ReadOnly Property IsDate As Boolean
    ReadOnly Property IsVersion As Boolean
    Property AllowTextSearch As Boolean
    Property PresentationHierarchy As ISelHierarchy
    Property AllowOnlyHierarchies As Boolean
    Property AllowHierarchyVariables As Boolean
    Property AllowVariableMaintenance As Boolean
    Property DataType As String
End Interface
