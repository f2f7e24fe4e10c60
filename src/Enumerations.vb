''' <summary>
''' </summary>
''' <remarks>(REM: destination = c_sel_vh_sign)</remarks>
Public Enum QDeDimensionSign
   ''' <summary>
   ''' Members take values 0 to 7 in declaration order, so Nil is also what an unset field holds.
   ''' </summary>
   Nil
   Number  'N       Number
   Amount  '        Amount/Currency
   Quantity 'M      Quantity
   Price '          Exchange Rate/Price
   Ratio '%      Ratio/Percentage
   [Date]  'T      Date
   Time  'Z      Time
End Enum

Public Enum QDeAggregationType
    ''' <summary>
    ''' Nil is -1 so that None is 0; a field never assigned reads None, not Nil.
    ''' </summary>
    Nil = -1
    None
    Summation
    Maximum
    Minimum
    ExceptionMoreThanOneRow
    ExceptionMoreThanOneValue
    ExceptionMoreThanOneValueNotZero
    AverageAllValues
    AverageValuesNotZero
    AverageWeightedByCalendarDays
    AverageWeightedByBookingPeriod
    EnumAllValues
    EnumAllValuesNotZero
    FirstValue
    LastValue
    StandardDeviation
    Variance
End Enum

Public Enum QDeInfoObjectType
    ''' <summary>
    ''' Values run from 0 in declaration order, e.g. Variable is 15, so inserting a member shifts
    ''' every later value.
    ''' </summary>
    Nil = 0
    Characteristic
    KeyFigure
    Time            'SAP only
    DataPackage     'SAP only
    Version         'SAP only
    Unit            'SAP only
    Attribute   '   EPM only
    Meta    '       EPM only
    Structures
    StructuresRecent    'SAP only
    StructuresKeyfigure     'SAP only
    StructuresNonKeyfigure    'SAP only
    CalculatedKeyFigures
    RestrictedKeyFigures
    Variable
    Value
    'BEx only
    SheetsRecent    'SAP only
    SheetsOneDimension     'SAP only
    SheetsTwoDimension     'SAP only
    SelectionObjectsRecent  'SAP only
    SelectionObjectsAll  'SAP only
End Enum
''' <summary>
''' </summary>
''' <remarks>(REM: destination = RRSHELPER_PRESENTATION)</remarks>
Public Enum QDeDisplayResult
    Nil
    Always
    IfMoreThanOneEntry
    Never
End Enum

Public Enum QDeElementType
    Nil
    Query
    [Structure]
    Selection
    CalculatedKeyfigure
    RestrictedKeyfigure 'SAP only
    Variable
    SelectionObject 'SAP only
    Formula
    Attribute 'EPM only
    FlatMode
    Condition
    Exception
    Drilldown
    Cell
    StructureMember
    Sheet
    Dimension
End Enum

Public Enum QDeCompoundState
    ''' <summary>
    ''' Nil is -1, so an unset field reads CompoundedNot (0), not Nil.
    ''' </summary>
    Nil = -1
    CompoundedNot
    CompoundedConstant
    CompoundedNormal
End Enum

Public Enum QDeKeyFigureType
    Nil = 0
    Amount
    Quantity
    Number
    [Integer]
    Float
    [Date]            ' SAP only
    Time            ' SAP only
End Enum

Public Enum QDeDrillstate
    Nil = 0
    Leaf            'No children
    Compressed      'Contains children but not expanded
    Expanded        'Contains children and is expanded
End Enum
''' <summary>
''' </summary>
''' <remarks>(destination = rrd_vartyps)</remarks>
Public Enum QDeEntryType
    ''' <summary>
    ''' Nil is -1, so an unset field reads Optional (0), not Nil.
    ''' </summary>
    Nil = -1
    [Optional]    'nicht erforderlich
    Duty        'erforderlich
    MegaDuty    'erforderlich mehrfach
End Enum

Public Enum QDeInternalAbapType
    Nil
    Character       'C
    AbapDate        'D
    Float           'f
    Numeric         'n
    Packed          'P
    ''' <summary>
    ''' Packed (5) and TimeStamp (6) share the letter P in these comments, as VariantChar and Binary
    ''' share X, so a letter alone does not identify one member.
    ''' </summary>
    TimeStamp       'P
    AbapTime        'T
    VariantChar     'X
    Binary          'X
End Enum

Public Enum QDeAxis
    ''' <summary>
    ''' Nil is -1, so an unset field reads None (0), not Nil.
    ''' </summary>
    Nil = -1
    None
    Rows
    Columns
End Enum

Public Enum QDeCellType
    Nil
    Redefine
    Mark
    External
    Deleted     'SAP only
End Enum

Public Enum QDeErrorType
    Success
    Information
    Warning
    [Error]
    Abort
    ''' <summary>
    ''' LastEntry is 5, one past Abort.
    ''' </summary>
    LastEntry
End Enum

Public Enum QDeInitializationState
    ''' <summary>
    ''' Uninitialized is 0, the value of any field not yet assigned.
    ''' </summary>
    Uninitialized
    Success
    Failed
End Enum

Public Enum QDeKeyState
    ''' <summary>
    ''' Bit flags: combine with Or and test with And, e.g. KeyShift Or KeyCtrl is 12. Without a
    ''' Flags attribute, ToString on a combination gives the number.
    ''' </summary>
    MouseButtonLeft = 1
    MouseButtonRight = 2
    KeyShift = 4
    KeyCtrl = 8

    'not yet supported by activeX control
    MouseButtonMiddle = 16
    KeyAlt = 32
End Enum
''' <summary>
''' defines possible values for the type of formula collision
''' </summary>
Public Enum QDeFormulaCollision
    Nil = 0
    ''' <summary>
    ''' Values are set explicitly, so reordering the members does not change them.
    ''' </summary>
    UseOwnFormula = 1
    UseConcurrentFomula = 2
    UseOlapDefault = 3
End Enum

Public Enum QDeFormulaComplexity
    Nil = 0
    Assignment
    BasicOperands
    Complex
End Enum

Public Enum QDeContextMenu
    ''' <summary>
    ''' Bit flags like QDeKeyState, e.g. Variable Or Range is 20.
    ''' </summary>
    Nil = 0
    Common = 1
    [Structure] = 2
    Variable = 4
    SelectionObject = 8
    Range = 16
    StructureMember = 32
End Enum

Public Enum QDeDepth
    ''' <summary>
    ''' Starts at 1 with no zero member, so an unset field holds 0, which matches no name.
    ''' </summary>
    [Single] = 1
    Flat
    FlatWithRoot
    Deep
End Enum
''' <summary>
'''defines possible values for control of the description text
''' </summary>
Public Enum QDeDescriptionType
    [Default]
    ObjectName
    TaskBarDescription
    TaskBarDetails
    TaskBarNameAndText
    Text
    UndoRedoList
    StatusBar
    MenuBar
    Tooltip
End Enum

Public Enum QDeHidden
    ''' <summary>
    ''' Show is 0, so an unset field means shown.
    ''' </summary>
    Show
    Hidden
    VeryHidden
End Enum

Public Enum QDeAssistantLabelStyle
    Nil
    Header
    Paragraph
    Link
    Custom
End Enum
