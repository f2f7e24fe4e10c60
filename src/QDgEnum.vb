''' <summary>
''' Converts values between the string forms used by an ABAP system and .NET values: booleans,
''' integers, dates and times, plus many Q-prefixed enumerations. Most enumerations use a private
''' string table whose array position is the enum member's integer value, so the To* function finds
''' the string with Array.IndexOf and ToAbap indexes the table with the enum value. The other
''' enumerations carry their number as text and go through CInt or Val. All members are shared, and
''' the tables are the only state; their order fixes the mapping in both directions.
''' </summary>
Friend Class QDgEnum
    ''' <summary>
    ''' The private constructor keeps callers from creating instances, so every conversion is
    ''' reached through the class name.
    ''' </summary>
    Private Sub New()
    End Sub
#Region "Primitive converts"
#Region "Boolean"
    ''' <summary>
    ''' Nothing is treated as empty, and any string with a non-blank character counts as True, so
    ''' "X" and "Y" both give True while " " gives False.
    ''' </summary>
    Public Shared Function ToBoolean(ByVal iAbapValue As String) As Boolean
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Not iAbapValue.Trim() = ""
    End Function
    Public Shared Function ToAbap(ByVal iValue As Boolean) As String
        ' False becomes a single space, which ToBoolean trims to empty and reads back as False, so
        ' the pair round-trips.
        Return IIf(iValue, "X", " ")
    End Function
#End Region
#Region "Integer"
    Public Shared Function ToInteger(ByVal iAbapValue As String) As Integer
        ' VB string comparison treats Nothing as equal to "", so a Nothing input also returns 0
        ' here.
        If iAbapValue = "" Then
            Return 0
        End If
        ' Trailing signs are allowed so the text ToAbap writes parses back, e.g. " 123- " gives
        ' -123.
        Return Integer.Parse(iAbapValue, Globalization.NumberStyles.AllowLeadingSign Or _
                                            Globalization.NumberStyles.AllowTrailingSign Or _
                                            Globalization.NumberStyles.AllowLeadingWhite Or _
                                            Globalization.NumberStyles.AllowTrailingWhite)
    End Function
    Public Shared Function ToAbap(ByVal iValue As Integer) As String
        ' The second format section handles negatives and puts the minus after the digits with no
        ' leading sign, so -42 gives "42-" and 0 gives "0".
        Return iValue.ToString("#########0;#########0-")
    End Function
    Public Shared Function ToAbap(ByVal iValue As Integer, ByVal iDigits As Integer) As String
        ' PadLeft pads to a total width but never truncates, so (7, 3) gives "007", (-7, 3) gives
        ' "07-" and (12345, 3) stays "12345".
        Return ToAbap(iValue).PadLeft(iDigits, "0"c)
    End Function
#End Region
#Region "Date"
    ''' <summary>
    ''' Expects YYYYMMDD after trimming; an empty or all-zero value returns Nothing, which for
    ''' DateTime is DateTime.MinValue.
    ''' </summary>
    Public Shared Function ToDate(ByVal iAbapValue As String) As DateTime
        Dim rtn As DateTime
        Dim _abapDateString As String = iAbapValue.Trim()
        Select Case _abapDateString
            Case "", "00000000"
                'an empty date or abap default value
                rtn = Nothing
            Case Else
                If _abapDateString.Length = 8 Then
                    ' The 8 characters are split 4, 2 and 2; DateSerial rolls an out-of-range
                    ' month or day into the next period instead of failing.
                    rtn = DateSerial(CInt(_abapDateString.Substring(0, 4)), CInt(_abapDateString.Substring(4, 2)), CInt(_abapDateString.Substring(6, 2)))
                Else
                    ' For any other length, rtn keeps its default value, so once the assertion is
                    ' passed the caller gets the same MinValue as for an empty date.
                    Trace.Assert(False, "Could not convert given date value")
                End If
        End Select
        Return rtn
    End Function
    Public Shared Function ToAbap(ByVal iValue As DateTime) As String
        ' Nothing for DateTime equals MinValue; both it and MaxValue become "", and ToDate("")
        ' gives back MinValue in either case.
        If iValue = Nothing Or iValue = DateTime.MaxValue Then
            Return ""
        Else
            ' Writes the 8-digit YYYYMMDD layout that ToDate reads.
            Return String.Format("{0:yyyy}{0:MM}{0:dd}", iValue)
        End If
    End Function
#End Region
#Region "Time"
    ''' <summary>
    ''' Expects HHMMSS after trimming; an empty or all-zero value returns Nothing, which for
    ''' TimeSpan is TimeSpan.Zero.
    ''' </summary>
    Public Shared Function ToTime(ByVal iAbapValue As String) As TimeSpan
        Dim rtn As TimeSpan
        Dim _abapTimeString As String = iAbapValue.Trim()
        Select Case _abapTimeString
            Case "", "000000"
                'an empty time or abap default value
                rtn = Nothing
            Case Else
                If _abapTimeString.Length = 6 Then
                    Dim _hours As Double = CDbl(_abapTimeString.Substring(0, 2))
                    Dim _minutes As Double = CDbl(_abapTimeString.Substring(2, 2))
                    Dim _seconds As Double = CDbl(_abapTimeString.Substring(4, 2))

                    ' The three pairs are added as separate spans, so "123045" gives 12:30:45, and
                    ' a pair over 59 carries over, e.g. "009900" gives 1:39:00.
                    rtn = TimeSpan.FromHours(_hours) + TimeSpan.FromMinutes(_minutes) + TimeSpan.FromSeconds(_seconds)
                Else
                    ' For any other length, rtn stays TimeSpan.Zero, the same value an empty time
                    ' gives.
                    Trace.Assert(False, "Could not convert given time value")
                End If
        End Select
        Return rtn
    End Function
    Public Shared Function ToAbap(ByVal iValue As TimeSpan) As String
        Dim _retValue As String
        ' Nothing for TimeSpan is Zero, so a real midnight is written as "", which ToTime reads
        ' back as Zero.
        If iValue = Nothing Or iValue = TimeSpan.MinValue Or iValue = TimeSpan.MaxValue Then
            _retValue = ""
        Else
            ' Only the Hours, Minutes and Seconds components are written, so days and milliseconds
            ' are dropped; 1 day 2 hours gives "020000".
            _retValue = String.Format("{0:d2}{1:d2}{2:d2}", iValue.Hours, iValue.Minutes, iValue.Seconds)

        End If
        Return _retValue
    End Function
#End Region
#End Region
#Region "Enum"
#Region "QDeInfoObjectType"
    ''' <summary>
    ''' Position 0 is "", so an empty or Nothing input maps to enum value 0, and each later position
    ''' is the integer value of the matching enum member.
    ''' </summary>
    Private Shared mInfoObjectTypes() As String = New String() {"", "CHA", "KYF", "TIM", "DPA", "VER", "UNI", "ATR", "MTA", "STR", "CKF", "RKF", "VAR"}
    Public Shared Function ToInfoObjectType(ByVal iAbapValue As String) As QDeInfoObjectType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        ' The match is exact and case-sensitive with no trimming, so "CHA " or "cha" is not found;
        ' a miss returns -1, which is converted to the enum without a range check.
        Return Array.IndexOf(Of String)(mInfoObjectTypes, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeInfoObjectType) As String
        ' The enum value is used directly as the array index, so a value outside 0 to 12 throws
        ' IndexOutOfRangeException.
        Return mInfoObjectTypes(iValue)
    End Function
#End Region
#Region "QDeSign"
    ''' <summary>
    ''' "I" maps to 1 and "E" to 2.
    ''' </summary>
    Private Shared mSign() As String = New String() {"", "I", "E"}
    Public Shared Function ToSign(ByVal iAbapValue As String) As QDeSign
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mSign, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSign) As String
        Return mSign(iValue)
    End Function
#End Region
#Region "QDeOpt"
    ''' <summary>
    ''' The position is the operator's enum value, e.g. "EQ" gives 1 and "BT" gives 3; this table
    ''' has 21 entries, so values 0 to 20 are valid for ToAbap.
    ''' </summary>
    Private Shared mOpt() As String = New String() {"", "EQ", "NE", "BT", "NB", "LT", "LE", "GT", "GE", "CP", "NP", "AL", "AG", "NA", "HL", "TC", _
                                                    "BC", "TP", "BP", "TS", "BS"}
    Public Shared Function ToOpt(ByVal iAbapValue As String) As QDeOpt
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mOpt, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeOpt) As String
        Return mOpt(iValue)
    End Function
#End Region
#Region "QDeLowHighFlag"
    Public Shared Function ToLowHighFlag(ByVal iAbapValue As String) As QDeLowHighFlag
        ' With no table, the ABAP text is the enum's number itself; unlike the Val-based
        ' converters below, a non-numeric string, including "", makes CInt throw
        ' InvalidCastException.
        Return CInt(iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeLowHighFlag) As String
        ' The Integer is converted implicitly to a String on return, so value 2 gives "2".
        Return CInt(iValue)
    End Function
#End Region
#Region "QDeValuePresentation"
    ''' <summary>
    ''' Positions do not match the digit values: "0" is at 1 and "7" at 8, then "B" gives 9 up to
    ''' "G" at 14.
    ''' </summary>
    Private Shared mValuePresentation() As String = New String() {"", "0", "1", "2", "3", "4", "5", "6", "7", "B", "C", "D", "E", "F", "G"}
    Public Shared Function ToValuePresentation(ByVal iAbapValue As String) As QDeValuePresentation
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mValuePresentation, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeValuePresentation) As String
        Return mValuePresentation(iValue)
    End Function
#End Region
#Region "QDeSelectionMode"
    Public Shared Function ToSelectionMode(ByVal iAbapValue As String) As QDeSelectionMode
        ' Follows the same CInt pattern as ToLowHighFlag, and non-numeric text throws in the same
        ' way.
        Return CInt(iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSelectionMode) As String
        Return CInt(iValue)
    End Function
#End Region
#Region "QDeSelectionType"
    Public Shared Function ToSelectionType(ByVal iAbapValue As String) As QDeSelectionType
        Return CInt(iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSelectionType) As String
        Return CInt(iValue)
    End Function
#End Region
#Region "QDeNavigationMode"
    Public Shared Function ToNavigationMode(ByVal iAbapValue As String) As QDeNavigationMode
        Return CInt(iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeNavigationMode) As String
        Return CInt(iValue)
    End Function
#End Region
#Region "QDeAggregationType"
    ''' <summary>
    ''' For example "SUM" gives 1 and "AVG" gives 7; an unknown code gives -1.
    ''' </summary>
    Private Shared mAggregationType() As String = New String() {"", "SUM", "MAX", "MIN", "NO1", "NO2", "NOP", "AVG", "AV0", "AV1", "AV2", "CNT", "CN0", "FIR", "LAS", "STD", "VAR"}
    Public Shared Function ToAggregationType(ByVal iAbapValue As String) As QDeAggregationType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mAggregationType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeAggregationType) As String
        Return mAggregationType(iValue)
    End Function
#End Region
#Region "QDeKeyFigureType"
    ''' <summary>
    ''' The empty code is 0, then "AMO" is 1 through "TIM" at 7.
    ''' </summary>
    Private Shared mKeyFigureType() As String = New String() {"", "AMO", "QUA", "NUM", "INT", "FLO", "DAT", "TIM"}
    Public Shared Function ToKeyFigureType(ByVal iAbapValue As String) As QDeKeyFigureType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mKeyFigureType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeKeyFigureType) As String
        Return mKeyFigureType(iValue)
    End Function
#End Region
#Region "QDeInternalAbapType"
    ''' <summary>
    ''' These are single-letter type codes; "C" gives 1 and "P" gives 5.
    ''' </summary>
    Private Shared mInternalAbapType() As String = New String() {"", "C", "D", "F", "N", "P", "S", "T", "V", "X"}
    Public Shared Function ToInternalAbapType(ByVal iAbapValue As String) As QDeInternalAbapType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mInternalAbapType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeInternalAbapType) As String
        Return mInternalAbapType(iValue)
    End Function
#End Region
#Region "QDeCompoundState"
    Public Shared Function ToCompoundState(ByVal iAbapValue As String) As QDeCompoundState
        ' Val reads only the leading number and ignores the rest, so "" gives 0, " 2" gives 2 and
        ' "3X" gives 3, with no exception for non-numeric text.
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeCompoundState) As String
        ' Val gives the enum's number as a Double, and CStr writes a whole Double without a
        ' decimal part, so value 2 gives "2".
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeElementType"
    ''' <summary>
    ''' There are 18 entries, so "REP" gives 1, "SEL" gives 3 and "DIM" gives 17.
    ''' </summary>
    Private Shared mElementType() As String = New String() {"", "REP", "STR", "SEL", "CKF", "RKF", "VAR", "SOB", "FML", "ATR", "FLT", "CON", "EXC", "CHA", "CEL", "STM", "SHT", "DIM"}
    Public Shared Function ToElementType(ByVal iAbapValue As String) As QDeElementType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mElementType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeElementType) As String
        Return mElementType(iValue)
    End Function
#End Region
#Region "QDeScalingFactor"
    ''' <summary>
    ''' Each digit string d is at position d+1, so "0" gives enum value 1 and "9" gives 10, leaving
    ''' 0 for empty.
    ''' </summary>
    Private Shared mScalingFactor() As String = New String() {"", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
    Public Shared Function ToScalingFactor(ByVal iAbapValue As String) As QDeScalingFactor
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mScalingFactor, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeScalingFactor) As String
        Return mScalingFactor(iValue)
    End Function
#End Region
#Region "QDeNumberPrecision"
    ''' <summary>
    ''' Uses the same digit-plus-one layout as the scaling factor table, so "2" gives 3.
    ''' </summary>
    Private Shared mNumberPrecision() As String = New String() {"", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"}
    Public Shared Function ToNumberPrecision(ByVal iAbapValue As String) As QDeNumberPrecision
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mNumberPrecision, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeNumberPrecision) As String
        Return mNumberPrecision(iValue)
    End Function
#End Region
#Region "QDeFormulaCollision"
    ''' <summary>
    ''' Only the digits "0" to "3" are known, at positions 1 to 4; any other digit gives -1.
    ''' </summary>
    Private Shared mFormulaCollision() As String = New String() {"", "0", "1", "2", "3"}
    Public Shared Function ToFormulaCollision(ByVal iAbapValue As String) As QDeFormulaCollision
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mFormulaCollision, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeFormulaCollision) As String
        Return mFormulaCollision(iValue)
    End Function
#End Region
#Region "QDeHidden"
    ''' <summary>
    ''' "Y" gives 1 and "X" gives 2; both would read as True through ToBoolean, so this table keeps
    ''' them apart.
    ''' </summary>
    Private Shared mHidden() As String = New String() {"", "Y", "X"}
    Public Shared Function ToHidden(ByVal iAbapValue As String) As QDeHidden
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mHidden, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeHidden) As String
        Return mHidden(iValue)
    End Function
#End Region
#Region "QDeOperandFlag"
    ''' <summary>
    ''' The empty code is 0, then "B" is 1 through "I" at 6.
    ''' </summary>
    Private Shared mOperandFlag() As String = New String() {"", "B", "K", "H", "C", "V", "I"}
    Public Shared Function ToOperandFlag(ByVal iAbapValue As String) As QDeOperandFlag
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mOperandFlag, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeOperandFlag) As String
        Return mOperandFlag(iValue)
    End Function
#End Region
#Region "QDeVariableType"
    Public Shared Function ToVariableType(ByVal iAbapValue As String) As QDeVariableType
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeVariableType) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeProcessingType"
    Public Shared Function ToProcessingType(ByVal iAbapValue As String) As QDeProcessingType
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeProcessingType) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeParameterSelection"
    ''' <summary>
    ''' The empty code is 0, then "P" is 1 through "M" at 6.
    ''' </summary>
    Private Shared mParameterSelection() As String = New String() {"", "P", "I", "S", "Q", "T", "M"}
    Public Shared Function ToParameterSelection(ByVal iAbapValue As String) As QDeParameterSelection
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mParameterSelection, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeParameterSelection) As String
        Return mParameterSelection(iValue)
    End Function
#End Region
#Region "QDeEntryType"
    Public Shared Function ToEntryType(ByVal iAbapValue As String) As QDeEntryType
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeEntryType) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeReplaceSource"
    Public Shared Function ToReplaceSource(ByVal iAbapValue As String) As QDeReplaceSource
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeReplaceSource) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeReplaceBy"
    Public Shared Function ToReplaceBy(ByVal iAbapValue As String) As QDeReplaceBy
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeReplaceBy) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeDimensionSign"
    Public Shared Function ToDimensionSign(ByVal iAbapValue As String) As QDeDimensionSign
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeDimensionSign) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeResultPosition"
    Public Shared Function ToResultPosition(ByVal iAbapValue As String) As QDeResultPosition
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeResultPosition) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeSignPresentation"
    Public Shared Function ToSignPresentation(ByVal iAbapValue As String) As QDeSignPresentation
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSignPresentation) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeSuppressZeros"
    Public Shared Function ToSuppressZeros(ByVal iAbapValue As String) As QDeSuppressZeros
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSuppressZeros) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeAxis"
    Public Shared Function ToAxis(ByVal iAbapValue As String) As QDeAxis
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeAxis) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeLayoutType"
    ''' <summary>
    ''' This table has no "" entry and starts with "NIL" at 0, so an empty or Nothing input is not
    ''' found and returns -1 instead of 0.
    ''' </summary>
    Private Shared mLayoutType() As String = New String() {"NIL", "ROW", "COL", "CEL", "AGG", "FIX", "REP", "VAR", "FLT", "ATR", "QVR", "EXC", "CON", "DYN", "PRO", "WUS"}
    Public Shared Function ToLayoutType(ByVal iAbapValue As String) As QDeLayoutType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mLayoutType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeLayoutType) As String
        Return mLayoutType(iValue)
    End Function
#End Region
#Region "QDeLocalAggregationType"
    ''' <summary>
    ''' Letters come first and digits after, with "0" last, so "2" gives 6, "7" gives 11 and "0"
    ''' gives 12.
    ''' </summary>
    Private Shared mLocalAggregationType() As String = New String() {"", "C", "G", "R", "S", "O", "2", "3", "4", "5", "6", "7", "0"}
    Public Shared Function ToLocalAggregationType(ByVal iAbapValue As String) As QDeLocalAggregationType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mLocalAggregationType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeLocalAggregationType) As String
        Return mLocalAggregationType(iValue)
    End Function
#End Region
#Region "QDeCellType"
    Public Shared Function ToCellType(ByVal iAbapValue As String) As QDeCellType
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeCellType) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeDrillstate"
    ''' <summary>
    ''' The empty code is 0, then "L" is 1, "C" is 2 and "E" is 3.
    ''' </summary>
    Private Shared mDrillstate() As String = New String() {"", "L", "C", "E"}
    Public Shared Function ToDrillstate(ByVal iAbapValue As String) As QDeDrillstate
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mDrillstate, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeDrillstate) As String
        Return mDrillstate(iValue)
    End Function
#End Region
#Region "QDeDisplayResult"
    ''' <summary>
    ''' The empty string is at position 1, so an empty or Nothing input gives enum value 1, while
    ''' "D" gives 0.
    ''' </summary>
    Private Shared mDisplayResult() As String = New String() {"D", "", "C", "U"}
    Public Shared Function ToDisplayResult(ByVal iAbapValue As String) As QDeDisplayResult
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mDisplayResult, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeDisplayResult) As String
        Return mDisplayResult(iValue)
    End Function
#End Region
#Region "QDeNormalizationType"
    ''' <summary>
    ''' "C", "G" and "R" sit at the same positions 1 to 3 as in the local aggregation table.
    ''' </summary>
    Private Shared mNormalizationType() As String = New String() {"", "C", "G", "R"}
    Public Shared Function ToNormalizationType(ByVal iAbapValue As String) As QDeNormalizationType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mNormalizationType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeNormalizationType) As String
        Return mNormalizationType(iValue)
    End Function
#End Region
#Region "QDeThreeState"
    Public Shared Function ToThreeState(ByVal iAbapValue As String) As QDeThreeState
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeThreeState) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeSortDirection"
    ''' <summary>
    ''' "A" gives 1 and "D" gives 2, with 0 left for no direction.
    ''' </summary>
    Private Shared mSortDirection() As String = New String() {"", "A", "D"}
    Public Shared Function ToSortDirection(ByVal iAbapValue As String) As QDeSortDirection
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mSortDirection, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSortDirection) As String
        Return mSortDirection(iValue)
    End Function
#End Region
#Region "QDeSortBy"
    ''' <summary>
    ''' "K" gives 1 and "T" gives 2, with 0 left for empty.
    ''' </summary>
    Private Shared mSortBy() As String = New String() {"", "K", "T"}
    Public Shared Function ToSortBy(ByVal iAbapValue As String) As QDeSortBy
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mSortBy, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSortBy) As String
        Return mSortBy(iValue)
    End Function
#End Region
#Region "QDeSelectionObjectType"
    Public Shared Function ToSelectionObjectType(ByVal iAbapValue As String) As QDeSelectionObjectType
        Return CInt(Val(iAbapValue))
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeSelectionObjectType) As String
        Return CStr(Val(iValue))
    End Function
#End Region
#Region "QDeErrorType"
    ''' <summary>
    ''' Like the layout table, this one has no "" entry: "S" is 0 and "A" is 4, and an empty input
    ''' returns -1.
    ''' </summary>
    Private Shared mErrorType() As String = New String() {"S", "I", "W", "E", "A"}
    Public Shared Function ToErrorType(ByVal iAbapValue As String) As QDeErrorType
        If iAbapValue Is Nothing Then
            iAbapValue = ""
        End If
        Return Array.IndexOf(Of String)(mErrorType, iAbapValue)
    End Function
    Public Shared Function ToAbap(ByVal iValue As QDeErrorType) As String
        Return mErrorType(iValue)
    End Function
#End Region
#End Region
End Class
