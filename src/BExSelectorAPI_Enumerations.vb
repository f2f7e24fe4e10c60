' Declares the enumerations shared by the selector API and the query-definition side. Most are
' plain value lists. Several reserve Nil for "not set", at either 0 or -1. Where Nil is -1, a
' zero-initialized field or a New structure holds the first real member, not Nil: a fresh
' QDeNumberPrecision field is Decimals0 and a fresh QDeNavigationMode field is Free. Some pairs of
' enums share numeric values, so an integer cast maps one to the other, while others do not.
Option Explicit On
Option Strict On
Public Enum QDeLayoutType
    Nil = 0
    Row = 1
    Column = 2
    Cell = 3
    Aggregated = 4
    Filter = 5
    Report = 6
    Variable = 7
    Flat = 8   ' Hierarchy display as flat, not tree 
    Attribute = 9
    QueryVariable = 10
    Exception = 11
    Condition = 12
    DynamicFilter = 13
    InfoProvider = 14
    WhereUsedInfo = 15
End Enum

Public Enum QDeLocalAggregationType
    Nil = 0
    Normalize = 1
    NormalizeView = 2
    NormalizeQuery = 3
    Rank = 4
    RankOlympic = 5
End Enum

Public Enum QDeLowHighFlag
    Nil = 0
    Value = 1
    UID = 2
    Variable = 3
    InfoObject = 4
    Constant = 5
End Enum

Public Enum QDeMultiselect
    NoSelectNeeded = 0
    Singleselect = 1
    Simulate = 2 ' FOr Variable Filter Multi mode. This mode allows selection of only one node though.
    Multiselect = 3
End Enum

''' <summary>
''' Nil is -1, so the default value 0 is Free, not Nil.
''' </summary>
Public Enum QDeNavigationMode
    Nil = -1
    Free = 0
    Obligatory = 1
    NotAllowed = 2
    OnlyRestricted = 3
End Enum

Public Enum QDeNormalizationType
    Nil = 0
    Normalize = 1
    NormalizeView = 2
    NormalizeQuery = 3
End Enum

''' <summary>
''' Each member's value equals its number of decimals, for example Decimals3 = 3. Nil is -1, so the
''' default is Decimals0.
''' </summary>
Public Enum QDeNumberPrecision
    Nil = -1
    Decimals0 = 0
    Decimals1 = 1
    Decimals2 = 2
    Decimals3 = 3
    Decimals4 = 4
    Decimals5 = 5
    Decimals6 = 6
    Decimals7 = 7
    Decimals8 = 8
    Decimals9 = 9
End Enum

Public Enum QDeOperandFlag
    Nil = 0
    BaseKeyfigure = 1
    Formula = 2
    HelpLine = 3
    Constant = 4
    Variable = 5
    InfoObject = 6
End Enum

Public Enum QDeOpt
    Nil = 0
    Equal = 1
    NotEqual = 2
    Between = 3
    NotBetween = 4
    Less = 5
    LessEqual = 6
    Greater = 7
    GreaterEqual = 8
    Pattern = 9
    NotPattern = 10
    All = 11
    Aggregated = 12
    NotAggregated = 13
    Hierarchy = 14
    TopN = 15
    BottomN = 16
    TopPercent = 17
    BottomPercent = 18
    TopSum = 19
    BottomSum = 20
End Enum

Public Enum QDeParameterSelection
    Nil = 0
    SingleValue = 1
    Interval = 2
    SelectOption = 3
    Query = 4
    Table = 5
    MultipleSingle = 6
End Enum

''' <summary>
''' Values are implicit and follow declaration order, NumberScale = 0 through LastEntry = 10, so
''' inserting or reordering members changes the stored numbers.
''' </summary>
Public Enum QDePrioProperties
    NumberScale
    NumberPrecision
    TargetCur
    CurConvType
    SignInversion
    Emphasis
    FmlCollsn
    Plevel
    Cumulated
    LocalAggregation
    LastEntry
End Enum

''' <summary>
''' No member has value 2, so the integer 2 converts to an unnamed value of this type.
''' </summary>
Public Enum QDeProcessingType
    Nil = 0
    ReplacementPath = 1
    CustomerExit = 3
    SapExit = 4
    ManualEntry = 5
End Enum

Public Enum QDePropertyViewMode
    Nil = 0
    Display = 1
    Edit = 2
    Changeable = 3
    Create = 4
End Enum

' Relative Positions for conditions (e.g. TopN, BottomN, ...)
Public Enum QDeRelativePositions
    Nil = 0
    OnItem = 1
    Above = 2
    OnAndAbove = 3
    Below = 4
    OnAndBelow = 5
    AboveAndBelow = 6
    All = 7
End Enum

Public Enum QDeReplaceBy
    Nil = 0
    Key = 1
    Text = 2
End Enum

Public Enum QDeReplaceSource
    Nil = 0
    LowField = 1
    HighField = 2
End Enum

Public Enum QDeResultPosition
    Nil = 0
    BottomRight = 1
    TopLeft = 2
    BottomLeft = 3
    TopRight = 4
End Enum

''' <summary>
''' Each member's value is the power of ten it names. ScaleBy1000 = 3, since 1000 = 10^3, and
''' ScaleBy1 = 0 is the default, not Nil.
''' </summary>
Public Enum QDeScalingFactor
    Nil = -1
    ScaleBy1 = 0
    ScaleBy10 = 1
    ScaleBy100 = 2
    ScaleBy1000 = 3
    ScaleBy10000 = 4
    ScaleBy100000 = 5
    ScaleBy1000000 = 6
    ScaleBy10000000 = 7
    ScaleBy100000000 = 8
    ScaleBy1000000000 = 9
End Enum

Public Enum QDeSelectionMode
    Nil = -1
    Free = 0
    Cell = 1
    CellUnique = 2
    QueryUnique = 3
    NotAllowed = 4
End Enum

''' <summary>
''' Nil is -1, so a zero-initialized field reads As30.
''' </summary>
Public Enum QDeSelectionObjectType
    Nil = -1
    As30 = 0
    Space = 1
    State = 2
    Both = 3
End Enum

Public Enum QDeSelectionType
    Nil = 0
    Range = 1
    Node = 2
    Hierarchy = 3
    SelectOption = 4
    CalculatedKeyfigure = 5
    BasicKeyfigure = 6
    RestrictedKeyfigure = 7
    PreQuery = 8
    PrecalculatedTable = 9
End Enum

Public Enum QDeSign
    Nil = 0 ' no sign chosen
    Include = 1 ' "I"
    Exclude = 2 ' "E"
End Enum

Public Enum QDeSignPresentation
    Nil = 0
    PrefixNotation = 1
    PostfixNotation = 2
    WithBraces = 3
End Enum

Public Enum QDeSortBy
    Nil = 0
    Key = 1
    Text = 2
End Enum

Public Enum QDeSortDirection
    Nil = 0
    Ascending = 1
    Descending = 2
End Enum

''' <summary>
''' Nil is -1, so the default value is Show.
''' </summary>
Public Enum QDeSuppressZeros
    Nil = -1
    Show = 0
    Suppress = 1
    SuppressAsIn20 = 2
End Enum

Public Enum QDeTableName
    WhereUsed = 0
End Enum

Public Enum QDeTechnicalNamePresentation
    Text = 0
    TextKey = 1
    KeyText = 2
    Key = 3
End Enum

''' <summary>
''' The brackets let the keywords False and True serve as member names. Inherited adds a third state
''' at 2.
''' </summary>
Public Enum QDeThreeState
    [False] = 0
    [True] = 1
    Inherited = 2
End Enum

Public Enum QDeThreeStateAllowed
    Nil = -1
    [False] = 0
    [True] = 1
End Enum

''' <summary>
''' Inherit is -1, so a zero-initialized field means KeyText, not Inherit.
''' </summary>
Public Enum QDeValuePresentation
    Inherit = -1
    KeyText = 0
    Text = 1
    Key = 2
    TextKey = 3
    TextLong = 4
    TextMiddle = 5
    None = 6
    TextShort = 7
    KeyTextShort = 8
    KeyTextMiddle = 9
    KeyTextLong = 10
    TextKeyShort = 11
    TextKeyMiddle = 12
    TextKeyLong = 13
End Enum

Public Enum QDeVariableType
    Nil = 0
    Characteristic = 1
    HierarchyNode = 2
    Text = 3
    Formula = 4
    Hierarchy = 5
End Enum

Public Enum SELTCaller
    None = 0
    AnalyzerFilter = 1
    VariableFilter = 2
    QueryDefinition = 3
    Restriction = 4
    StructureMemberSelection = 5
    ValueHelpTool = 6
End Enum

' for calendar control, calendar values will come in different format
Public Enum SELTDisplayType
    [Default] = 0
    Calendar = 1
End Enum

Public Enum SELTExecutionMode
    Independent = 0 ' selector has been created without a context
    DesignTime = 1 ' selector has been created with a context and only for definition (no personalization)
    RunTime = 2 ' selector has been created with a context and is used for personalization or execution
End Enum

''' <summary>
''' Has the same names and values as QDeLowHighFlag, so an integer cast between the two maps each
''' member to its same-named member.
''' </summary>
Public Enum SELTLowHighFlag
    Nil = 0
    Value = 1
    UID = 2
    Variable = 3
    InfoObject = 4
    Constant = 5
End Enum

Public Enum SELTMultiplicity
    None = 0
    [Single] = 1
    Multiple = 2
End Enum

''' <summary>
''' The values pair one-to-one with SELTOperatorType: EQ = Equal = 0, BT = Between = 1, CP =
''' ContainsPattern = 2, up to NB = NotBetween = 8. Casting CP through Int32 gives 2, which is
''' ContainsPattern.
''' </summary>
Public Enum SELTOperatorString
    EQ = 0
    BT = 1
    CP = 2
    GE = 3
    LE = 4
    GT = 5
    LT = 6
    NE = 7
    NB = 8
End Enum

Public Enum SELTOperatorType
    [Equal] = 0
    Between = 1
    ContainsPattern = 2
    GreaterEqual = 3
    LessEqual = 4
    GreaterThan = 5
    LessThan = 6
    NotEqual = 7
    NotBetween = 8
End Enum

''' <summary>
''' The numbers differ from QDeParameterSelection after SelectOption: MultipleSingle is 4 here but 6
''' there, so a plain integer cast does not carry it across.
''' </summary>
Public Enum SELTParameterSelection
    Nil = 0
    SingleValue = 1
    Interval = 2
    SelectOption = 3
    MultipleSingle = 4
    All = 5
End Enum

Public Enum SELTPersValFlag
    Nil = 0
    Value = 1
    Variable = 2
    HierNode = 3
    PersValueSet = 4
    ConcatenatedValue = 5
End Enum

' Presentation format for selector (Number different external, internal, Short, Medium, Long Text)
Public Enum SELTPresFormat
    ''' <summary>
    ''' Values are implicit, from None = 0 to SID = 9 in declaration order. SelAttribute uses them
    ''' as Hashtable keys, and the default value is None.
    ''' </summary>
    None
    Internal
    External
    NC_Internal
    NC_External
    Mix_External
    ShortText
    MediumText
    LongText
    SID
End Enum

Public Enum SELTPresentation
    [Default] = 0
    Key = 1
    KeyText = 2
    TextKey = 3
    Text = 4
End Enum

''' <summary>
''' The implicit values make Success = 0 the default result.
''' </summary>
Public Enum SELTProcessResult
    Success
    Abort
    ProcessDefault
End Enum

Public Enum SELTReadMode
    [Default] = 0
    MasterData = 1
    Dimension = 2
    Query = 3
    Trex = 4
    Attributes = 5
    Planning = 6
End Enum

Public Enum SELTSelectorType
    Simple = 0
    Advanced = 1
    DropDown = 2
    HierarchySimple = 3
    VariableHierarchy = 4
End Enum

''' <summary>
''' Starts at 0, while QDeSign.Include is 1, so a sign cannot be passed between the two by integer
''' value.
''' </summary>
Public Enum SELTSignType
    Including = 0
    Excluding = 1
End Enum

Public Enum SELTStartMode
    [Default] = 0
    Favourites = 1
    History = 2
    Olap = 3
    Restrictions = 4
    AllValues = 5
End Enum

Public Enum SELTSupport
    DefaultSupport = 0
    Yes = 1
    No = 2
End Enum

Public Enum SELTTextType
    [Default] = 0
    ShortText = 1
    MediumText = 2
    LongText = 3
End Enum

''' <summary>
''' Only Characteristic and HierarchyNode match QDeVariableType numerically. Hierarchy is 3 here but
''' 5 there, and Text is 4 here but 3 there.
''' </summary>
Public Enum SELTVariableType
    CharAndNode = 0
    Characteristic = 1
    HierarchyNode = 2
    Hierarchy = 3
    Text = 4
    Formula = 5
End Enum
