' Converts between the string codes and flags of an ABAP/BW backend and the .NET enums, dates,
' times and selection objects used by the selector UI, in both directions. Most enum codes
' round-trip through parallel private arrays whose positions must equal the enum values: the To…
' readers use Array.IndexOf and the ToAbap writers index the array. Overloads of ToSelectedValue
' and ToPersonalValue turn selection values, hierarchy nodes, variables, personal values and
' typed-in strings into one another. ToPersValFlag decides the persisted low/high flags, and
' private helpers fill in the fields for each flag. Two Shared settings steer every caller:
' executionMode decides whether hyphenated keys get wrapped in braces, and IsReadModePRequired
' enables the planning read mode in the read-mode setters. Typed entries pass through TrimEntry,
' ParseSign and then ParseOperator, and the last two strip their prefixes from the string by
' reference before the low/high split.
Option Strict On
Imports com.sap.bi.et.selector.api.BExSelectorDeSer

''' <summary>
''' Every member is Shared, so the class is used without instances. Its two mutable Shared fields,
''' executionMode and cIsReadModePRequired, are process-wide: setting either one changes the result
''' of later calls from anywhere in the program.
''' </summary>
Public Class SELConvert

    ''' <summary>
    ''' Read by ToFixNCPersonalValue: in any mode other than DesignTime, external values containing
    ''' a hyphen or en dash are wrapped in braces before they are stored. Set it before converting
    ''' selected values to personal values.
    ''' </summary>
    Public Shared executionMode As SELTExecutionMode

    ' Represents the various conversions between ABAP and .NET
    '=========================================================

    ' Definitions of string representations
    '======================================
    Private Shared chyphen As String = "-"
    ''' <summary>
    ''' En dash accepted as a range separator next to chyphen. The plain-range split tries chyphen
    ''' first, so the en dash is used only when the entry has no ASCII hyphen.
    ''' </summary>
    Private Shared chyphenx As String = "–"
    ''' <summary>
    ''' The position of each code must equal the numeric value of the matching SELTOperatorType
    ''' member. ToOperatorType returns the index found by Array.IndexOf, and ToAbap indexes back
    ''' into this array, so reordering the array or the enum silently breaks both directions.
    ''' </summary>
    Private Shared mOperatorType() As String = New String() {"EQ", "BT", "CP", "GE", "LE", "GT", "LT", "NE", "NB"}
    ''' <summary>
    ''' Screen labels kept in the same order as mOperatorType, so an index that is valid for one
    ''' array names the same operator in the other.
    ''' </summary>
    Private Shared pScreenOpType() As String = New String() {"Equal To", "Between", "Contains Pattern", "Greater Equal", "Lesser Equal", "Greater Than", "Lesser Than", "Not Equal", "Not Between"}
    ''' <summary>
    ''' "I" at index 0 and "E" at index 1 must line up with the SELTSignType values. ParseSign
    ''' produces exactly these two codes from typed text.
    ''' </summary>
    Private Shared mSignType() As String = New String() {"I", "E"}
    ''' <summary>
    ''' Labels in the same order as mSignType.
    ''' </summary>
    Private Shared pScreenSignType() As String = New String() {"Including", "Excluding"}
    ''' <summary>
    ''' Digits "0" to "5" sit at the index equal to their own value, so a SELTPersValFlag value is
    ''' persisted as the single digit of its number, e.g. value 3 is written as "3".
    ''' </summary>
    Private Shared mPersValFlag() As String = New String() {"0", "1", "2", "3", "4", "5"}
    ''' <summary>
    ''' Index 0 holds the blank code, so a blank or Nothing start mode reads as enum value 0, and
    ''' ToAbap writes that member back as "".
    ''' </summary>
    Private Shared mStartModeType() As String = New String() {"", "F", "H", "O", "R"}
    ''' <summary>
    ''' Read-mode letters in enum order. ToAllowedReadModes matches the same letters explicitly, so
    ''' a letter added here must also be added there.
    ''' </summary>
    Private Shared mReadModeType() As String = New String() {"", "M", "D", "Q", "T", "A", "P"}
    ''' <summary>
    ''' Presentation-format codes. Index positions are the SELTPresFormat values used by
    ''' ToPresentationFormat and the matching ToAbap.
    ''' </summary>
    Private Shared mPresFormatType() As String = New String() {"NONE", "INT", "EXT", "INT_NC", "EXT_NC", "EXT_MIX", "TXTSH", "TXTMD", "TXTLG", "SID"}

    ''' <summary>
    ''' Parameter-selection codes with the blank code at index 0, read and written the same way as
    ''' the start-mode codes.
    ''' </summary>
    Private Shared mParameterSelection() As String = New String() {"", "P", "I", "S", "M", "Q", "T"}

    ''' <summary>
    ''' Backing store for IsReadModePRequired. It starts False, so SetReadMode and SetUserReadMode
    ''' reject the Planning mode until a caller turns it on.
    ''' </summary>
    Private Shared cIsReadModePRequired As Boolean = False

    '--------------------------------------------
    ' Boolean
    '--------------------------------------------
    Public Shared Function ToBoolean(ByVal iAbapValue As String) As Boolean

        ' Nothing is treated like an empty field. Any non-blank text, typically "X", gives True;
        ' "", " " and Nothing give False.
        If iAbapValue Is Nothing Then iAbapValue = ""
        Return (iAbapValue.Trim <> "")

    End Function

    Public Shared Function ToAbap(ByVal iValue As Boolean) As String

        ' ABAP flag convention: "X" for True, a single space for False. ToBoolean reads both back
        ' correctly because the space trims to "".
        Return CStr(IIf(iValue, "X", " "))

    End Function

    '--------------------------------------------
    ' Integer
    '--------------------------------------------
    Public Shared Function ToInteger(ByVal iAbapValue As String) As Integer

        Dim mOffset As Integer

        ' VB string equality treats Nothing as equal to "", so a Nothing argument also returns 0
        ' instead of reaching Integer.Parse.
        If iAbapValue = "" Then
            mOffset = 0
        Else
            ' The trailing sign is allowed so that ToAbap output parses back: "42-" becomes -42,
            ' and " 7 " becomes 7. Any other text or an out-of-range number raises Integer.Parse's
            ' FormatException or OverflowException to the caller.
            mOffset = Integer.Parse(iAbapValue, System.Globalization.NumberStyles.AllowLeadingSign Or System.Globalization.NumberStyles.AllowLeadingWhite Or _
                System.Globalization.NumberStyles.AllowTrailingSign Or System.Globalization.NumberStyles.AllowTrailingWhite)
        End If
        Return mOffset

    End Function
    Public Shared Function ToAbap(ByVal iValue As Integer) As String

        ' The custom format has no group separators, and its negative section puts the minus sign
        ' after the digits in ABAP style: 42 gives "42", -42 gives "42-", 0 gives "0".
        Return iValue.ToString("#########0;#########0-")

    End Function

    ''' <summary>
    ''' Worked numbers: (42, 5) gives "00042". (-42, 5) gives "0042-", because the zeros go in front
    ''' of the trailing-sign text. (123456, 3) gives "123456", because PadLeft never truncates.
    ''' </summary>
    Public Shared Function ToAbap(ByVal iValue As Integer, ByVal iDigits As Integer) As String
        ' Puts the value right justified and fills in zero's until the given iDigits length has been reached so numbers are comparable

        Return ToAbap(iValue).PadLeft(iDigits, "0"c)


    End Function

    '--------------------------------------------
    ' Date
    '--------------------------------------------
    Public Shared Function ToDate(ByVal iAbapValue As String) As Date

        ' No null guard here, unlike ToBoolean: iAbapValue must not be Nothing, or Trim throws.
        Dim mAbapStr As String = iAbapValue.Trim
        ' A blank or all-zero date means "no date" and becomes Date.MinValue. ToAbap(Date) turns
        ' MinValue back into "", so an empty date survives the round trip.
        If mAbapStr = "" Or mAbapStr = "00000000" Then
            Return Date.MinValue
        ElseIf mAbapStr.Length = 8 Then
            ' Expects yyyyMMdd: characters 0–3 are the year, 4–5 the month and 6–7 the day. CInt
            ' throws on non-digit characters.
            Return DateSerial(CInt(mAbapStr.Substring(0, 4)), CInt(mAbapStr.Substring(4, 2)), CInt(mAbapStr.Substring(6, 2)))
        Else
            Trace.Assert(False, "Could not convert given date value")
        End If

    End Function
    Public Shared Function ToAbap(ByVal iValue As Date) As String

        ' Both sentinel values serialise as an empty field, so neither can leak out as a real
        ' eight-digit date.
        If iValue = Date.MinValue Or iValue = Date.MaxValue Then
            Return ""
        Else
            ' Writes the same eight-digit yyyyMMdd layout that ToDate reads.
            Return String.Format("{0:yyyy}{0:MM}{0:dd}", iValue)
        End If

    End Function

    ' TimeSpans "TIM" 
    '--------------------------------------------
    Public Shared Function ToTime(ByVal iAbapValue As String) As TimeSpan

        ' As in ToDate, the argument must not be Nothing, because Trim is called directly.
        Dim mAbapStr As String = iAbapValue.Trim
        ' A blank or all-zero time becomes TimeSpan.Zero, and ToAbap(TimeSpan) writes Zero back as
        ' "", so the pair round-trips.
        If mAbapStr = "" Or mAbapStr = "000000" Then
            Return TimeSpan.Zero
        ElseIf mAbapStr.Length = 6 Then
            ' HHmmss split into three numbers that are added together: "093005" gives 9 h + 30 min
            ' + 5 s. The parts are not range-checked, so "007500" adds 75 minutes and yields 1 h
            ' 15 min.
            Return TimeSpan.FromHours(CDbl(mAbapStr.Substring(0, 2))) + TimeSpan.FromMinutes(CDbl(mAbapStr.Substring(2, 2))) + TimeSpan.FromSeconds(CDbl(mAbapStr.Substring(4, 2)))
        Else
            Trace.Assert(False, "Could not convert given time value")
        End If

    End Function
    Public Shared Function ToAbap(ByVal iValue As TimeSpan) As String

        ' Zero is written as "" rather than "000000", which matches how ToTime reads an empty
        ' field back as Zero.
        If iValue = TimeSpan.Zero Or iValue = TimeSpan.MinValue Or iValue = TimeSpan.MaxValue Then
            Return ""
        Else
            ' Only the Hours, Minutes and Seconds components are used, so whole days and fractions
            ' are dropped: a span of 25 hours gives "010000".
            Return String.Format("{0:d2}{1:d2}{2:d2}", iValue.Hours, iValue.Minutes, iValue.Seconds)
        End If

    End Function


    '--------------------------------------------
    ' Allowed Read Modes in HChyCubeSelector
    '--------------------------------------------
    Public Shared Function ToAllowedOperators(ByVal iAbapValues() As String) As SelAllowedOperators
        ' Converts given array of allowed operators into structure
        Dim mRetVal As SelAllowedOperators

        ' Each code goes through ToOperatorType. Codes that match no member fall through the
        ' Select and set nothing, and duplicates set the same flag again. The structure starts
        ' with every flag False. A Nothing array throws in the For Each.
        For Each mAbapOp As String In iAbapValues
            ' Copy given read mode into appropriate return-flag
            Select Case ToOperatorType(mAbapOp)
                Case SELTOperatorType.Between
                    mRetVal.Between = True
                Case SELTOperatorType.ContainsPattern
                    mRetVal.ContainsPattern = True
                Case SELTOperatorType.Equal
                    mRetVal.Equal = True
                Case SELTOperatorType.GreaterEqual
                    mRetVal.GreaterEqual = True
                Case SELTOperatorType.GreaterThan
                    mRetVal.GreaterThan = True
                Case SELTOperatorType.LessEqual
                    mRetVal.LessEqual = True
                Case SELTOperatorType.LessThan
                    mRetVal.LessThan = True
                Case SELTOperatorType.NotBetween
                    mRetVal.NotBetween = True
                Case SELTOperatorType.NotEqual
                    mRetVal.NotEqual = True
            End Select
        Next

        Return mRetVal

    End Function

    ''' <summary>
    ''' The result has one entry per input item, in input order.
    ''' </summary>
    Public Shared Function ToAllowedReadModes(ByVal iAbapValues() As BExSelectorDeSer_ReadMode) As SELTReadMode()

        ' Sized to the input count so that index i stays aligned with the For Each position. An
        ' empty input gives an empty array.
        Dim mRetVal(iAbapValues.Length - 1) As SELTReadMode
        Dim i As Integer = 0
        Dim mReadMode As SELTReadMode

        For Each mAbapItem As BExSelectorDeSer_ReadMode In iAbapValues
            ' Copy given read mode into appropriate return-flag
            Select Case mAbapItem.READ_MODE
                ' These letters must agree with mReadModeType, which ToReadMode uses for single
                ' codes.
                Case "M"
                    mReadMode = SELTReadMode.MasterData
                Case "A"
                    mReadMode = SELTReadMode.Attributes
                Case "D"
                    mReadMode = SELTReadMode.Dimension
                Case "Q"
                    mReadMode = SELTReadMode.Query
                Case "P"
                    mReadMode = SELTReadMode.Planning
                Case "T"
                    mReadMode = SELTReadMode.Trex

            End Select
            mRetVal(i) = mReadMode
            i += 1
        Next

        Return mRetVal


    End Function

    ''' <summary>
    ''' Only Dimension, MasterData, Query and Planning have screen labels. Attributes, Trex, Default
    ''' and any other value give "".
    ''' </summary>
    Public Shared Function ToScreenAllowedReadMode(ByVal iReadMode As SELTReadMode) As String

        Select Case iReadMode
            Case SELTReadMode.Dimension
                Return SELTexts.Infoprovider

            Case SELTReadMode.MasterData
                Return SELTexts.MasterData

            Case SELTReadMode.Query
                Return SELTexts.QueryContext

            Case SELTReadMode.Planning
                Return SELTexts.PlanningContext

            Case Else
                Return ""

        End Select


    End Function

    Public Shared Function ToOperatorType(ByVal iAbapValue As String) As SELTOperatorType

        ' Nothing becomes "", and mOperatorType contains no "", so a missing code gives
        ' Array.IndexOf's -1 cast to the enum. The match is exact and case-sensitive: "eq" also
        ' gives -1.
        If iAbapValue Is Nothing Then iAbapValue = ""
        Return CType(Array.IndexOf(mOperatorType, iAbapValue), SELTOperatorType)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTOperatorType) As String

        ' The enum's numeric value is used directly as the array index, so a value outside 0–8,
        ' such as the -1 from an unknown code, raises IndexOutOfRangeException.
        Return mOperatorType(CInt(iValue))

    End Function

    Public Shared Function ToSignType(ByVal iAbapValue As String) As SELTSignType

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Same lookup as ToOperatorType: "I" gives 0 and "E" gives 1. Any other code, including
        ' lowercase, gives -1.
        Return CType(Array.IndexOf(mSignType, iAbapValue), SELTSignType)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTSignType) As String

        ' Values other than 0 and 1 fall outside mSignType and throw.
        Return mSignType(CInt(iValue))

    End Function


    Public Shared Function ToPersValFlag(ByVal iAbapValue As String) As SELTPersValFlag

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Exact match on the digits "0" to "5". Anything else, including " 1", gives -1.
        Return CType(Array.IndexOf(mPersValFlag, iAbapValue), SELTPersValFlag)

    End Function

    ''' <summary>
    ''' Derives the persisted low and high flags of a personal value from a selected value's
    ''' low/high flags and its hierarchy-name flag. The results go back through the two ByRef
    ''' arguments. Example: low Value with high Variable gives Value/Variable, and with
    ''' iConcatenatedValue True this becomes ConcatenatedValue/Variable.
    ''' </summary>
    Private Shared Sub ToPersValFlag(ByVal iLowFlag As SELTLowHighFlag, ByVal iHighFlag As SELTLowHighFlag, ByRef iPersLowFlag As SELTPersValFlag, ByRef iPersHighFlag As SELTPersValFlag, ByVal iHierFlag As SELTLowHighFlag, ByVal iConcatenatedValue As Boolean)

        ' Constant, InfoObject and Nil low flags carry nothing to persist, so both outputs become
        ' Nil whatever the high flag is.
        Select Case iLowFlag
            Case SELTLowHighFlag.Constant
                iPersLowFlag = SELTPersValFlag.Nil
                iPersHighFlag = SELTPersValFlag.Nil
            Case SELTLowHighFlag.InfoObject
                iPersLowFlag = SELTPersValFlag.Nil
                iPersHighFlag = SELTPersValFlag.Nil
            Case SELTLowHighFlag.Nil
                iPersLowFlag = SELTPersValFlag.Nil
                iPersHighFlag = SELTPersValFlag.Nil
            ' A UID low flag is persisted like a variable, so UID/Value gives Variable/Value,
            ' matching the Variable branch below.
            Case SELTLowHighFlag.UID
                If iHighFlag = SELTLowHighFlag.Value Then
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Value
                ElseIf iHighFlag = SELTLowHighFlag.Variable Then
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Variable
                Else
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Nil
                End If
            ' The high flag is checked before the hierarchy flag. So Value/Value stays Value/Value
            ' even when iHierFlag is Value, and only a third combination is treated as a hierarchy
            ' node.
            Case SELTLowHighFlag.Value
                If iHighFlag = SELTLowHighFlag.Value Then
                    iPersLowFlag = SELTPersValFlag.Value
                    iPersHighFlag = SELTPersValFlag.Value
                ElseIf iHighFlag = SELTLowHighFlag.Variable Then
                    iPersLowFlag = SELTPersValFlag.Value
                    iPersHighFlag = SELTPersValFlag.Variable
                ElseIf iHighFlag = SELTLowHighFlag.InfoObject OrElse iHierFlag = SELTLowHighFlag.Value Then
                    iPersLowFlag = SELTPersValFlag.HierNode
                    iPersHighFlag = SELTPersValFlag.Nil
                Else
                    iPersLowFlag = SELTPersValFlag.Value
                    iPersHighFlag = SELTPersValFlag.Nil
                End If
            Case SELTLowHighFlag.Variable
                If iHighFlag = SELTLowHighFlag.Value Then
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Value
                ElseIf iHighFlag = SELTLowHighFlag.Variable Then
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Variable
                Else
                    iPersLowFlag = SELTPersValFlag.Variable
                    iPersHighFlag = SELTPersValFlag.Nil
                End If
            ' Any unlisted low flag clears both outputs.
            Case Else
                iPersLowFlag = SELTPersValFlag.Nil
                iPersHighFlag = SELTPersValFlag.Nil
        End Select

        ' Only plain Value flags are upgraded for compound values. Variable and HierNode results
        ' stay as they are, so compound Value/Variable gives ConcatenatedValue/Variable.
        If iConcatenatedValue AndAlso iPersLowFlag = SELTPersValFlag.Value Then
            iPersLowFlag = SELTPersValFlag.ConcatenatedValue
        End If

        If iConcatenatedValue AndAlso iPersHighFlag = SELTPersValFlag.Value Then
            iPersHighFlag = SELTPersValFlag.ConcatenatedValue
        End If

    End Sub
    Public Shared Function ToAbap(ByVal iValue As SELTPersValFlag) As String

        ' Indexes mPersValFlag by the enum value, so values outside 0–5 throw.
        Return mPersValFlag(CInt(iValue))

    End Function

    Public Shared Function ToStartMode(ByVal iAbapValue As String) As SELTStartMode

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Blank or Nothing gives 0 through the "" at index 0, and an unknown letter gives -1.
        Return CType(Array.IndexOf(mStartModeType, iAbapValue), SELTStartMode)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTStartMode) As String

        ' Returns "" for enum value 0.
        Return mStartModeType(CInt(iValue))

    End Function

    Public Shared Function ToReadMode(ByVal iAbapValue As String) As SELTReadMode

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Blank or Nothing reads as enum value 0. The letters are matched exactly and are
        ' case-sensitive.
        Return CType(Array.IndexOf(mReadModeType, iAbapValue), SELTReadMode)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTReadMode) As String

        ' Returns "" for value 0, the member that ToCorrectReadMode and SetUserReadMode treat as
        ' Default.
        Return mReadModeType(CInt(iValue))

    End Function

    ''' <summary>
    ''' Example: tool mode Query with user mode Default yields Query, while a user mode of
    ''' MasterData wins over any tool mode.
    ''' </summary>
    Public Shared Function ToCorrectReadMode(ByVal iToolReadMode As SELTReadMode, ByVal iUserReadMode As SELTReadMode) As SELTReadMode
    ' If user read mode is set to Default use the tool read mode otherwise use the user read mode

        If iUserReadMode = SELTReadMode.Default Then
            Return iToolReadMode
        Else
            Return iUserReadMode
        End If

    End Function

    ' Checks if the given read mode is allowed
    ' =========================================================================
    Public Shared Function IsReadModeAllowed(ByVal iAllowedreadModes() As SELTReadMode, ByVal iReadMode As SELTReadMode) As Boolean

        ' Starts False, so a Nothing or empty allowed list rejects every mode.
        Dim mRetVal As Boolean
        ' A linear search that stops at the first equal entry, so duplicates in the list change
        ' nothing.
        If Not iAllowedreadModes Is Nothing Then
            For Each mAllowedreadMode As SELTReadMode In iAllowedreadModes
                If mAllowedreadMode = iReadMode Then
                    mRetVal = True
                    Exit For
                End If
            Next
        End If
        Return mRetVal

    End Function

    ' Sets a value on the object in the data provider
    ' =========================================================================
    Public Shared Sub SetReadMode(ByVal cSelectionObject As ISelInfoObject, ByVal iReadMode As SELTReadMode)

        ' A mode that is not allowed falls back one step and recurses: Query falls back to
        ' Dimension, and Dimension to MasterData. MasterData is written without a check, which
        ' ends the recursion. Example: Query with only MasterData allowed tries Dimension, which
        ' fails too, and ends on MasterData.
        Select Case iReadMode

            Case SELTReadMode.Dimension
                If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) Then
                    cSelectionObject.ReadMode = iReadMode
                Else
                    ' read mode not allowed
                    SetReadMode(cSelectionObject, SELTReadMode.MasterData)
                End If

            Case SELTReadMode.Query
                If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) Then
                    cSelectionObject.ReadMode = iReadMode
                Else
                    ' read mode not allowed
                    SetReadMode(cSelectionObject, SELTReadMode.Dimension)
                End If

            Case Else
                ' Planning is considered only while IsReadModePRequired is True. Otherwise
                ' Planning, and every mode other than Dimension and Query, is replaced by
                ' MasterData, including Default.
                If iReadMode.Equals(SELTReadMode.Planning) AndAlso IsReadModePRequired Then
                    If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) Then
                        cSelectionObject.ReadMode = iReadMode
                    Else
                        ' read mode not allowed
                        SetReadMode(cSelectionObject, SELTReadMode.MasterData)
                    End If
                Else
                    ' Reached for MasterData itself as well, so MasterData is always accepted
                    ' without consulting AllowedReadModes.
                    cSelectionObject.ReadMode = SELTReadMode.MasterData
                End If
        End Select

    End Sub


    ' Sets a value on user read mode of info object
    ' =========================================================================
    Public Shared Sub SetUserReadMode(ByVal cSelectionObject As ISelInfoObject, ByVal iReadMode As SELTReadMode, Optional ByVal iExecMode As SELTExecutionMode = SELTExecutionMode.Independent)

        ' If value-help parameters are present, the requested mode is stored as given and none of
        ' the checks below run.
        If cSelectionObject.VHParameters Is Nothing Then

            Select Case iReadMode

                Case SELTReadMode.Query
                    ' Query is refused at DesignTime even when it is allowed. The fallback call
                    ' passes Independent, so the Dimension check that follows ignores the
                    ' execution mode.
                    If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) AndAlso iExecMode <> SELTExecutionMode.DesignTime Then
                        cSelectionObject.UserSetReadMode = iReadMode
                    Else
                        ' read mode not allowed
                        SetUserReadMode(cSelectionObject, SELTReadMode.Dimension, SELTExecutionMode.Independent)
                    End If

                Case SELTReadMode.Dimension
                    ' Dimension also needs a non-empty InfoProviderName. With no provider name the
                    ' chain drops to MasterData even if Dimension is allowed.
                    If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) AndAlso Not cSelectionObject.InfoProviderName Is Nothing AndAlso cSelectionObject.InfoProviderName <> "" Then
                        cSelectionObject.UserSetReadMode = iReadMode
                    Else
                        ' read mode not allowed
                        SetUserReadMode(cSelectionObject, SELTReadMode.MasterData, SELTExecutionMode.Independent)
                    End If

                Case SELTReadMode.MasterData
                    ' MasterData is stored unconditionally, so the Query → Dimension → MasterData
                    ' chain always ends here.
                    cSelectionObject.UserSetReadMode = iReadMode

                Case Else
                    ' Unlike SetReadMode, unlisted or refused modes fall back to Default, not
                    ' MasterData. A refused Planning recurses once with Default, which lands in
                    ' the else branch below.
                    If iReadMode.Equals(SELTReadMode.Planning) AndAlso IsReadModePRequired Then
                        If IsReadModeAllowed(cSelectionObject.AllowedReadModes, iReadMode) Then
                            cSelectionObject.UserSetReadMode = iReadMode
                        Else
                            ' read mode not allowed
                            SetUserReadMode(cSelectionObject, SELTReadMode.Default, SELTExecutionMode.Independent)
                        End If
                    Else
                        ' Attributes, Trex and Default all end up as Default.
                        cSelectionObject.UserSetReadMode = SELTReadMode.Default
                    End If

            End Select
        Else
            ' read mode can be set with no check
            cSelectionObject.UserSetReadMode = iReadMode
        End If

    End Sub


    '--------------------------------------------
    ' Presentation Formats
    '--------------------------------------------
    Public Shared Function ToPresentationFormat(ByVal iAbapValue As String) As SELTPresFormat

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Blank or Nothing matches no entry in mPresFormatType, so it gives -1 rather than the
        ' NONE member.
        Return CType(Array.IndexOf(mPresFormatType, iAbapValue), SELTPresFormat)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTPresFormat) As String

        ' The enum value indexes the code array, so -1 or values above 9 throw.
        Return mPresFormatType(CInt(iValue))

    End Function

    ''' <summary>
    ''' Only the three explicit text lengths map across. Default and any other text type become
    ''' None, and ToTextType maps None back to Default.
    ''' </summary>
    Public Shared Function ToPresentationFormat(ByVal iValue As SELTTextType) As SELTPresFormat

        Select Case iValue
            Case SELTTextType.LongText
                Return SELTPresFormat.LongText
            Case SELTTextType.MediumText
                Return SELTPresFormat.MediumText
            Case SELTTextType.ShortText
                Return SELTPresFormat.ShortText
            Case Else
                Return SELTPresFormat.None
        End Select

    End Function

    ''' <summary>
    ''' Only four formats have screen labels. NC_External is shown with the key label, and every
    ''' other format gives an empty string.
    ''' </summary>
    Public Shared Function ToScreenPresentationFormat(ByVal iValue As SELTPresFormat) As String

        Select Case iValue

            Case SELTPresFormat.LongText
                Return SELTexts.LongText

            Case SELTPresFormat.MediumText
                Return SELTexts.MediumText

            Case SELTPresFormat.ShortText
                Return SELTexts.ShortText

            Case SELTPresFormat.NC_External
                Return SELTexts.Key

            Case Else
                Return String.Empty

        End Select

    End Function

    '--------------------------------------------
    ' Variable Offset Check
    '--------------------------------------------
    Public Shared Function ToVarOffsetAllowed(ByVal iAbapDataType As String) As Boolean
        ' check if that characteristic data type in which offsets can be entered at runtime(variable offsets).
        ' Only these data types allow variable offset.The characteristics of data type(DEC, CURR, FLTP, QUAN) do not allow variable offset
        ' Allowed Variable Offset : NUMC, DATS, TIMS
        Dim mRetVal As Boolean = False

        ' Exact, case-sensitive comparison, so "numc" or a padded "NUMC " returns False.
        Select Case iAbapDataType
            Case "NUMC", "DATS", "TIMS"
                mRetVal = True
            Case Else
                mRetVal = False
        End Select

        Return mRetVal

    End Function

    '--------------------------------------------
    ' Presentation Format for Values in Tablix
    '--------------------------------------------
    Public Shared Sub ToPresentationType(ByVal iAbapValue As String, ByRef cPresentationType As SELTPresentation, ByRef cTextType As SELTTextType)

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Each single-character code pairs a presentation with a text length. "0", "3" and "1" use
        ' the Default text type. "2" (Key) leaves cTextType untouched, as does every unknown code.
        Select Case iAbapValue
            Case "2"
                cPresentationType = SELTPresentation.Key
            Case "G"
                cPresentationType = SELTPresentation.KeyText
                cTextType = SELTTextType.LongText
            Case "F"
                cPresentationType = SELTPresentation.KeyText
                cTextType = SELTTextType.MediumText
            Case "E"
                cPresentationType = SELTPresentation.KeyText
                cTextType = SELTTextType.ShortText
            Case "D"
                cPresentationType = SELTPresentation.TextKey
                cTextType = SELTTextType.LongText
            Case "C"
                cPresentationType = SELTPresentation.TextKey
                cTextType = SELTTextType.MediumText
            Case "B"
                cPresentationType = SELTPresentation.TextKey
                cTextType = SELTTextType.ShortText
            Case "4"
                cPresentationType = SELTPresentation.Text
                cTextType = SELTTextType.LongText
            Case "5"
                cPresentationType = SELTPresentation.Text
                cTextType = SELTTextType.MediumText
            Case "7"
                cPresentationType = SELTPresentation.Text
                cTextType = SELTTextType.ShortText
            Case "0"
                cPresentationType = SELTPresentation.KeyText
                cTextType = SELTTextType.Default
            Case "3"
                cPresentationType = SELTPresentation.TextKey
                cTextType = SELTTextType.Default
            Case "1"
                cPresentationType = SELTPresentation.Text
                cTextType = SELTTextType.Default
            ' Unknown and blank codes reset only the presentation. The caller's cTextType keeps
            ' whatever it held before.
            Case Else
                cPresentationType = SELTPresentation.Default
        End Select

    End Sub
    ''' <summary>
    ''' Inverse of ToPresentationType. For example, (TextKey, MediumText) gives "C", which reads
    ''' back as (TextKey, MediumText). Default presentation gives "", which reads back as Default.
    ''' </summary>
    Public Shared Function ToAbap(ByVal iPresentationType As SELTPresentation, ByVal iTextType As SELTTextType) As String

        Select Case iPresentationType

            Case SELTPresentation.Key
                Return "2"

            Case SELTPresentation.KeyText
                ' A text type other than the three explicit lengths falls to the last branch, so
                ' (KeyText, Default) gives "0". The TextKey and Text groups below follow the same
                ' rule.
                If iTextType = SELTTextType.LongText Then
                    Return "G"
                ElseIf iTextType = SELTTextType.MediumText Then
                    Return "F"
                ElseIf iTextType = SELTTextType.ShortText Then
                    Return "E"
                Else
                    Return "0"
                End If


            Case SELTPresentation.TextKey
                If iTextType = SELTTextType.LongText Then
                    Return "D"
                ElseIf iTextType = SELTTextType.MediumText Then
                    Return "C"
                ElseIf iTextType = SELTTextType.ShortText Then
                    Return "B"
                Else
                    Return "3"
                End If

            Case SELTPresentation.Text
                If iTextType = SELTTextType.LongText Then
                    Return "4"
                ElseIf iTextType = SELTTextType.MediumText Then
                    Return "5"
                ElseIf iTextType = SELTTextType.ShortText Then
                    Return "7"
                Else
                    Return "1"
                End If


            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Default and unknown presentations get the key-and-text label, the same label as KeyText.
    ''' </summary>
    Public Shared Function ToScreenPresentationText(ByVal iPresentationType As SELTPresentation) As String

        Select Case iPresentationType

            Case SELTPresentation.Key
                Return SELTexts.KeyType

            Case SELTPresentation.KeyText
                Return SELTexts.KeyTextType

            Case SELTPresentation.TextKey
                Return SELTexts.TextKeyType

            Case SELTPresentation.Text
                Return SELTexts.TextType

            Case Else
                Return SELTexts.KeyTextType
        End Select

    End Function

    '--------------------------------------------
    ' Formated Values
    '--------------------------------------------
    Public Shared Function ToPresentationValue(ByVal iSelectedValue As ISelFullSelectedValue, ByVal iFormat As SELTPresentation) As String

        ' Between and NotBetween show both bounds. Every other operator shows only the low value.
        If ToOperatorType(iSelectedValue.ValueOperator) = SELTOperatorType.Between OrElse ToOperatorType(iSelectedValue.ValueOperator) = SELTOperatorType.NotBetween Then
            Select Case iFormat
                Case SELTPresentation.Key
                    Return iSelectedValue.ValueLowExt & "-" & iSelectedValue.ValueHighExt
                Case SELTPresentation.KeyText
                    ' Example with low key A, high key B and texts Alpha and Beta: Key gives
                    ' "A-B", and KeyText gives "A-B[Alpha;Beta]".
                    Return iSelectedValue.ValueLowExt & "-" & iSelectedValue.ValueHighExt & "[" & iSelectedValue.ValueLowText & ";" & iSelectedValue.ValueHighText & "]"
                Case SELTPresentation.Text
                    Return iSelectedValue.ValueLowText & "-" & iSelectedValue.ValueHighText
                Case SELTPresentation.TextKey
                    Return iSelectedValue.ValueLowText & "-" & iSelectedValue.ValueHighText & "[" & iSelectedValue.ValueLowExt & ";" & iSelectedValue.ValueHighExt & "]"
                Case Else
                    Return iSelectedValue.ValueLowExt & "-" & iSelectedValue.ValueHighExt
            End Select
        Else
            ' Single values put the second representation in brackets: KeyText gives "A[Alpha]",
            ' TextKey gives "Alpha[A]".
            Select Case iFormat
                Case SELTPresentation.Key
                    Return iSelectedValue.ValueLowExt
                Case SELTPresentation.KeyText
                    Return iSelectedValue.ValueLowExt & "[" & iSelectedValue.ValueLowText & "]"
                Case SELTPresentation.Text
                    Return iSelectedValue.ValueLowText
                Case SELTPresentation.TextKey
                    Return iSelectedValue.ValueLowText & "[" & iSelectedValue.ValueLowExt & "]"
                Case Else
                    Return iSelectedValue.ValueLowExt
            End Select
        End If

    End Function
    ''' <summary>
    ''' Same bracket layout as ToPresentationValue, applied to a hierarchy node's technical name and
    ''' display text. Unknown formats show the technical name.
    ''' </summary>
    Public Shared Function ToPresentationNode(ByVal iValue As ISelHierNodeValue, ByVal iFormat As SELTPresentation) As String

        Select Case iFormat
            Case SELTPresentation.Key
                Return iValue.TechName
            Case SELTPresentation.KeyText
                Return iValue.TechName & "[" & iValue.DisplayText & "]"
            Case SELTPresentation.Text
                Return iValue.DisplayText
            Case SELTPresentation.TextKey
                Return iValue.DisplayText & "[" & iValue.TechName & "]"
            Case Else
                Return iValue.TechName
        End Select

    End Function
    ''' <summary>
    ''' Uses ":" between the bounds instead of "-". In the bracketed formats the two halves are
    ''' simply concatenated: KeyText with A/Alpha and B/Beta gives "A[Alpha]B[Beta]".
    ''' </summary>
    Public Shared Function ToPresentationInterval(ByVal iSelectedValue As ISelFullSelectedValue, ByVal iFormat As SELTPresentation) As String

        Select Case iFormat
            Case SELTPresentation.Key
                Return iSelectedValue.ValueLowExt & ":" & iSelectedValue.ValueHighExt
            Case SELTPresentation.KeyText
                Return iSelectedValue.ValueLowExt & "[" & iSelectedValue.ValueLowText & "]" & iSelectedValue.ValueHighExt & "[" & iSelectedValue.ValueHighText & "]"
            Case SELTPresentation.Text
                Return iSelectedValue.ValueLowText & ":" & iSelectedValue.ValueHighText
            Case SELTPresentation.TextKey
                Return iSelectedValue.ValueLowText & "[" & iSelectedValue.ValueLowExt & "]" & iSelectedValue.ValueHighText & "[" & iSelectedValue.ValueHighExt & "]"
            Case Else
                Return iSelectedValue.ValueLowExt & ":" & iSelectedValue.ValueHighExt
        End Select

    End Function
    ''' <summary>
    ''' Default and any unlisted text type both show the default label.
    ''' </summary>
    Public Shared Function ToScreenTextTypeText(ByVal iTextType As SELTTextType) As String

        Select Case iTextType
            Case SELTTextType.Default
                Return SELTexts.Default
            Case SELTTextType.ShortText
                Return SELTexts.ShortText
            Case SELTTextType.MediumText
                Return SELTexts.MediumText
            Case SELTTextType.LongText
                Return SELTexts.LongText
            Case Else
                Return SELTexts.Default
        End Select

    End Function

    '--------------------------------------------
    ' TextType
    '--------------------------------------------
    Public Shared Function ToTextType(ByVal iFormat As SELTPresFormat) As SELTTextType
        ' Inverse of ToPresentationFormat(SELTTextType). None and every non-text format, such as
        ' keys or SID, give Default.
        Select Case iFormat

            Case SELTPresFormat.None
                Return SELTTextType.Default

            Case SELTPresFormat.ShortText
                Return SELTTextType.ShortText

            Case SELTPresFormat.MediumText
                Return SELTTextType.MediumText

            Case SELTPresFormat.LongText
                Return SELTTextType.LongText

            Case Else
                Return SELTTextType.Default

        End Select

    End Function

    '--------------------------------------------
    ' Variable type on GUI
    '--------------------------------------------
    Public Shared Function ToVariableType(ByVal iAbapValue As String) As SELTVariableType

        ' Val reads the leading number and ignores the rest: "2" gives 2, "3A" gives 3, and "" or
        ' "X" gives 0. The result is cast to the enum without a range check.
        Return CType(CInt(Val(iAbapValue)), SELTVariableType)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTVariableType) As String

        ' Val turns the enum into its Double value, and CStr prints it without decimals, so member
        ' value 3 becomes "3". ToVariableType reads that back.
        Return CStr(Val(iValue))

    End Function


    '--------------------------------------------
    ' Parameter Selection
    '--------------------------------------------
    Public Shared Function ToParameterSelection(ByVal iAbapValue As String) As SELTParameterSelection

        If iAbapValue Is Nothing Then iAbapValue = ""
        ' Blank or Nothing reads as value 0 through the "" at index 0, and unknown letters give
        ' -1.
        Return CType(Array.IndexOf(mParameterSelection, iAbapValue), SELTParameterSelection)

    End Function
    Public Shared Function ToAbap(ByVal iValue As SELTParameterSelection) As String

        ' Value 0 is written as "".
        Return mParameterSelection(CInt(iValue))

    End Function


    '--------------------------------------------
    ' Value Key of selected value
    '--------------------------------------------
    Public Shared Function ToSelectedValueKey(ByVal iSelectedValue As ISelFullSelectedValue) As String

        ' Joins ten fields of the selected value with ":" to build a comparison key. Under VB's &
        ' operator a Nothing field contributes empty text, so missing fields still keep their
        ' slot.
        Return iSelectedValue.ValueLowInt & ":" & iSelectedValue.ValueLowExt & ":" & iSelectedValue.ValueHighInt & ":" & iSelectedValue.ValueHighExt & ":" & iSelectedValue.HierName & ":" & iSelectedValue.HierVersion & ":" & iSelectedValue.HierDateToExt & ":" & iSelectedValue.ValueOperator & ":" & iSelectedValue.ShiftLow & ":" & iSelectedValue.ShiftHigh

    End Function
    Public Shared Function ToHierarchyKey(ByVal iHierarchy As ISelHierarchy) As String


        ' Key of technical name, version and valid-to date separated by "|". Hierarchies differing
        ' in any of the three get different keys.
        Return iHierarchy.TechName & "|" & iHierarchy.Version & "|" & iHierarchy.DateTo

    End Function
    Public Shared Function ToPersonalValueKey(ByVal iPersonalValue As ISelPersonalValue) As String

        With iPersonalValue
            ' Operator, sign and flags enter the key as their integer enum values, not their ABAP
            ' codes, so the key does not depend on the code arrays.
            Return .ObjName & "|" & CInt(.Operator) & "|" & CInt(.Sign) & "|" & .LowExternalValue & "|" & CInt(.LowFlag) & "|" & .HighExternalValue & "|" & CInt(.HighFlag) & "|" & .HierarchyName & "|" & .NodeIObjName
        End With

    End Function
    ''' <summary>
    ''' Maps each comparison operator to a fixed image-list index. ContainsPattern, NotBetween and
    ''' any other value fall to Case Else and share Equal's index.
    ''' </summary>
    Public Shared Function ToImageIndex(ByVal iOpType As SELTOperatorType) As Integer

        Select Case iOpType

            Case SELTOperatorType.Equal
                Return 20

            Case SELTOperatorType.GreaterEqual
                Return 21

            Case SELTOperatorType.LessEqual
                Return 23

            Case SELTOperatorType.NotEqual
                Return 24

            Case SELTOperatorType.GreaterThan
                Return 28

            Case SELTOperatorType.LessThan
                Return 29

            Case SELTOperatorType.Between
                Return 30

            ' Same index as Equal.
            Case Else
                Return 20

        End Select

    End Function

    ''' <summary>
    ''' Separate image indexes for operators applied to variables. NotEqual reuses the same index as
    ''' ToImageIndex, and unlisted operators share Equal's index.
    ''' </summary>
    Public Shared Function ToVarImageIndex(ByVal iOpType As SELTOperatorType) As Integer

        Select Case iOpType

            Case SELTOperatorType.Equal
                Return 26

            Case SELTOperatorType.GreaterEqual
                Return 25

            Case SELTOperatorType.LessEqual
                Return 27

            Case SELTOperatorType.NotEqual
                Return 24

            Case SELTOperatorType.GreaterThan
                Return 33

            Case SELTOperatorType.LessThan
                Return 32

            Case SELTOperatorType.Between
                Return 34

            Case Else
                Return 26

        End Select

    End Function

    '--------------------------------------------
    ' Date Format
    '--------------------------------------------
    Public Shared Function ToDateFormat(ByVal iDateString As String, ByVal iFormatString As String) As Date

        Try

            ' If either argument is Nothing, today's date is returned instead of parsing.
            If Not iDateString Is Nothing AndAlso Not iFormatString Is Nothing Then
                Dim mDateTimeFormatInfo As New System.Globalization.DateTimeFormatInfo
                ' The standard "d" specifier resolves to the ShortDatePattern of the supplied
                ' format info, so ParseExact applies iFormatString exactly. With "ddMMyyyy" an
                ' eight-digit day-month-year string is expected.
                mDateTimeFormatInfo.ShortDatePattern = iFormatString
                ' iFormatString would be "ddMMyyyy"
                Return Date.ParseExact(iDateString, "d", mDateTimeFormatInfo)
            Else
                Return Date.Today
            End If
        Catch ex As FormatException
            ' Only FormatException is caught. The warning is logged and today's date is returned,
            ' so a bad string becomes today rather than an error for the caller.
            SELErrorHandler.LogWarning("SELConvert", "ToDateFormat", "Format Exception")
            Return Date.Today
        End Try

    End Function
    Public Shared Function ToDateString(ByVal iDate As Date, ByVal iFormatString As String) As String

        Try
            ' iFormatString is a .NET custom or standard date format. Nothing gives "", and an
            ' invalid pattern is logged and also gives "".
            If Not iFormatString Is Nothing Then
                Return iDate.ToString(iFormatString)
            Else
                Return ""
            End If

        Catch ex As FormatException
            SELErrorHandler.LogWarning("SELConvert", "ToDateString", "Format Exception")
            Return ""
        End Try

    End Function

    '--------------------------------------------
    ' Flat Hier Indicator
    '--------------------------------------------
    Public Shared Function ToHierName(ByVal iHierName As String) As String

        ' A Nothing, empty or whitespace-only name becomes the "!FLATLIST" marker, so the result
        ' is never Nothing or blank. Converters without a hierarchy call this with Nothing to get
        ' the marker.
        If iHierName Is Nothing OrElse Trim(iHierName) = String.Empty Then
            Return "!FLATLIST"
        Else
            Return iHierName
        End If

    End Function

    '--------------------------------------------
    ' Selected Value
    '--------------------------------------------
    Public Shared Function ToSelectedValue(ByVal iSelectionValue As ISelSelectionValue, ByVal iInfoObjectName As String, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' Returns Nothing for a missing selection value, so callers must check the result.
        If iSelectionValue Is Nothing Then Return Nothing

        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            ' The external key is the selection value's TechName. Only the low side is filled, so
            ' the result is a single value under the given operator and sign.
            .ValueLowExt = iSelectionValue.TechName
            .ValueLowExtNC = iSelectionValue.ExternalValueNC
            .ValueLowInt = iSelectionValue.InternalValue
            .ValueLowIntNC = iSelectionValue.InternalValueNC
            .ValueLowText = iSelectionValue.DisplayText
            .LowFlag = SELTLowHighFlag.Value
            .InfoObjectName = iInfoObjectName
            ' No hierarchy in this overload, so the hierarchy name is always the flat-list marker.
            .HierName = ToHierName(Nothing)
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)

        End With
        Return mSelectedValue

    End Function

    Public Shared Function ToSelectedValue(ByVal iSelectionValue As ISelSelectionValue, ByVal iHierarchy As ISelHierarchy, ByVal iInfoObject As ISelInfoObject, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' Convert Selection Value with BW namings (NODEVALUE, SELOPT => no offsets)
        ' ", NODE_INFO is Set but not sent to BW in this method
        If iSelectionValue Is Nothing OrElse iInfoObject Is Nothing Then Return Nothing

        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iSelectionValue.TechName
            .ValueLowExtNC = iSelectionValue.ExternalValueNC
            .ValueLowInt = iSelectionValue.InternalValue
            .ValueLowIntNC = iSelectionValue.InternalValueNC

            ' The displayed text in HChyTablix or Standard Characteristic Selection could change depending on Text type we chose
            ' so assign the Low Text depending on the Text type property. The default will be the key. 

            Select Case iInfoObject.TextType
                ' The low text follows the info object's TextType. Default and any other text type
                ' use DisplayText.
                Case SELTTextType.ShortText
                    .ValueLowText = iSelectionValue.ShortText
                Case SELTTextType.MediumText
                    .ValueLowText = iSelectionValue.MediumText
                Case SELTTextType.LongText
                    .ValueLowText = iSelectionValue.LongText
                Case Else
                    .ValueLowText = iSelectionValue.DisplayText
            End Select


            .LowFlag = SELTLowHighFlag.Value

            .InfoObjectName = iInfoObject.TechName
            .HierName = ToHierName(Nothing)
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)

            If Not iHierarchy Is Nothing Then


                ' The node info object name is stored in the high-side fields as well as in
                ' NodeIObjName. The private ToHierPersonalValue later reads it from ValueHighExt.
                .ValueHighExt = iSelectionValue.NodeIObjName
                .ValueHighExtNC = iSelectionValue.NodeIObjName
                .ValueHighInt = iSelectionValue.NodeIObjName

                .NodeIObjName = iSelectionValue.NodeIObjName

                ' The InfoObject high flag makes ToPersValFlag classify the value as HierNode (low
                ' Value with high InfoObject), so a personal value saved from it is routed to the
                ' hierarchy branch.
                If Not iSelectionValue.NodeIObjName Is Nothing AndAlso iSelectionValue.NodeIObjName <> "" Then
                    .HighFlag = SELTLowHighFlag.InfoObject
                Else
                    .HighFlag = SELTLowHighFlag.Nil
                End If

                ' Passing through ToHierName means a blank technical name still yields
                ' "!FLATLIST", and HierNameExt receives the same normalised text.
                .HierName = ToHierName(iHierarchy.TechName)
                .HierNameExt = .HierName
                .HierNameFlag = SELTLowHighFlag.Value
                .HierText = iHierarchy.DisplayText

                ' Version fields are filled only for version-dependent info objects. Otherwise
                ' they stay at the new object's defaults.
                If iInfoObject.IsVersionDependent Then

                    .HierVersion = iHierarchy.Version
                    .HierVersionExt = iHierarchy.Version
                    .HierVersionText = iHierarchy.Version
                    .HierVersionFlag = SELTLowHighFlag.Value

                End If

                ' The valid-to date is copied only for time-dependent objects or time-dependent
                ' hierarchy structures.
                If iInfoObject.IsTimeDependent OrElse iInfoObject.IsStructureTimeDependent Then

                    .HierDateTo = iHierarchy.DateTo
                    .HierDateToExt = iHierarchy.DateToExt
                    .HierDateToText = iHierarchy.DateToExt
                    .HierDateToFlag = SELTLowHighFlag.Value

                End If
            End If

        End With
        Return mSelectedValue

    End Function

    Public Shared Function ToSelectedValue(ByVal iLowValue As ISelFullSelectedValue, ByVal iHighValue As ISelFullSelectedValue, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' Only the low value is required. iHighValue may be Nothing and is read only for Between
        ' and NotBetween.
        If iLowValue Is Nothing Then Return Nothing

        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iLowValue.ValueLowExt
            .ValueLowExtNC = iLowValue.ValueLowExtNC
            .ValueLowInt = iLowValue.ValueLowInt
            .ValueLowIntNC = iLowValue.ValueLowIntNC
            .ValueLowText = iLowValue.ValueLowText
            .LowFlag = iLowValue.LowFlag
            .InfoObjectName = iLowValue.InfoObjectName
            .HierName = ToHierName(Nothing)
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)
            .ShiftLow = iLowValue.ShiftLow

            ' For ContainsPattern a "*" is appended to each low field that has none yet: "AB"
            ' becomes "AB*", while "A*B" and Nothing stay unchanged. Each field is checked
            ' separately, so one field can gain a star while another already had one.
            If iOperator = SELTOperatorType.ContainsPattern Then
                If Not .ValueLowExt Is Nothing AndAlso Not .ValueLowExt.Contains("*") Then
                    .ValueLowExt = .ValueLowExt + "*"
                End If

                If Not .ValueLowExtNC Is Nothing AndAlso Not .ValueLowExtNC.Contains("*") Then
                    .ValueLowExtNC = .ValueLowExtNC + "*"
                End If

                If Not .ValueLowInt Is Nothing AndAlso Not .ValueLowInt.Contains("*") Then
                    .ValueLowInt = .ValueLowInt + "*"
                End If

                If Not .ValueLowIntNC Is Nothing AndAlso Not .ValueLowIntNC.Contains("*") Then
                    .ValueLowIntNC = .ValueLowIntNC + "*"
                End If

                If Not .ValueLowText Is Nothing AndAlso Not .ValueLowText.Contains("*") Then
                    .ValueLowText = .ValueLowText + "*"
                End If
            End If

            ' Each input carries its value on its low side, so the high bound comes from
            ' iHighValue's low fields. If no high value is supplied, the low value is copied into
            ' the high side, giving the one-point interval A…A.
            If iOperator = SELTOperatorType.Between Or iOperator = SELTOperatorType.NotBetween Then
                If iHighValue Is Nothing Then

                    .ValueHighExt = iLowValue.ValueLowExt
                    .ValueHighExtNC = iLowValue.ValueLowExtNC
                    .ValueHighInt = iLowValue.ValueLowInt
                    .ValueHighIntNC = iLowValue.ValueLowIntNC
                    .ValueHighText = iLowValue.ValueLowText
                    .HighFlag = iLowValue.LowFlag
                    .ShiftHigh = iLowValue.ShiftLow

                Else
                    .ValueHighExt = iHighValue.ValueLowExt
                    .ValueHighExtNC = iHighValue.ValueLowExtNC
                    .ValueHighInt = iHighValue.ValueLowInt
                    .ValueHighIntNC = iHighValue.ValueLowIntNC
                    .ValueHighText = iHighValue.ValueLowText
                    .HighFlag = iHighValue.LowFlag
                    .ShiftHigh = iHighValue.ShiftLow

                End If

            End If

        End With
        Return mSelectedValue

    End Function

#Region "Personal Value to Selected Value"

    ''' -------------------------------------------------------------------------
    ''' <summary>
    ''' Dispatches the given personal value to the corresponding selected value representing function
    ''' </summary>
    ''' <param name="iPersonalValue"></param>
    ''' <param name="iInfoObject"></param>
    ''' <param name="iHierarchy"></param>
    ''' <param name="iCompounded"></param>
    ''' <param name="iConcatinated"></param>
    ''' <returns></returns> 
    ''' <remarks>There is no conversion for personal value set</remarks>
    ''' -------------------------------------------------------------------------
    Public Shared Function ToSelectedValue(ByVal iPersonalValue As ISelPersonalValue, ByVal iInfoObject As ISelInfoObject, Optional ByVal iHierarchy As ISelHierarchy = Nothing, Optional ByVal iCompounded As Boolean = False, Optional ByVal iConcatinated As Boolean = False) As ISelFullSelectedValue

        ' LowFlag is read before any null check, so iPersonalValue must not be Nothing. Value
        ' always passes False/False, while ConcatenatedValue forwards the caller's compound and
        ' concatenation switches.
        Select Case iPersonalValue.LowFlag

            Case SELTPersValFlag.Value
                Return ToFixSelectedValue(iPersonalValue, False, False)

            Case SELTPersValFlag.ConcatenatedValue
                Return ToFixSelectedValue(iPersonalValue, iCompounded, iConcatinated)

            Case SELTPersValFlag.HierNode
                Return ToHierSelectedValue(iPersonalValue, iInfoObject, iHierarchy)

            Case SELTPersValFlag.PersValueSet
                ' Only shows a message. Execution then falls out of the Select and returns
                ' Nothing, as it does for Nil and any unlisted flag.
                SELErrorHandler.ShowInformation("PersValueSet: Not Supported Yet ")

            Case SELTPersValFlag.Variable
                Return ToVarSelectedValue(iPersonalValue)

        End Select

        Return Nothing

    End Function

    Private Shared Function ToFixSelectedValue(ByVal iPersonalValue As ISelPersonalValue, Optional ByVal iCompounded As Boolean = False, Optional ByVal iConcatinated As Boolean = False) As ISelFullSelectedValue

        ' The result always carries a low flag of Value, even when the personal value was stored
        ' as ConcatenatedValue.
        If iPersonalValue Is Nothing Then Return Nothing


        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            ' Copies the low side field by field. The hierarchy name goes through ToHierName, so a
            ' personal value without one becomes a flat-list selection.
            .ValueLowExt = iPersonalValue.LowExternalValue
            .ValueLowExtNC = iPersonalValue.LowExternalValueNC
            .ValueLowInt = iPersonalValue.LowValue
            .ValueLowIntNC = iPersonalValue.LowValueNC
            .ValueLowText = iPersonalValue.LowText
            .LowFlag = SELTLowHighFlag.Value
            .InfoObjectName = iPersonalValue.ObjName
            .HierName = ToHierName(iPersonalValue.HierarchyName)
            ' VB treats Nothing as equal to "", so both an empty and a missing version leave
            ' HierVersion untouched.
            If iPersonalValue.HierVersion <> "" Then
                .HierVersion = iPersonalValue.HierVersion
            End If
            .ValueOperator = ToAbap(iPersonalValue.Operator)
            .ValueSign = ToAbap(iPersonalValue.Sign)

            ' The high side is copied only for interval operators. Its flag becomes Value for
            ' Value or ConcatenatedValue, Variable for Variable, and otherwise keeps the new
            ' object's default.
            If iPersonalValue.Operator = SELTOperatorType.Between Or iPersonalValue.Operator = SELTOperatorType.NotBetween Then

                .ValueHighInt = iPersonalValue.HighValue
                .ValueHighIntNC = iPersonalValue.HighValueNC
                .ValueHighExt = iPersonalValue.HighExternalValue
                .ValueHighExtNC = iPersonalValue.HighExternalValueNC
                .ValueHighText = iPersonalValue.HighText
                If iPersonalValue.HighFlag = SELTPersValFlag.ConcatenatedValue Or iPersonalValue.HighFlag = SELTPersValFlag.Value Then
                    .HighFlag = SELTLowHighFlag.Value
                ElseIf iPersonalValue.HighFlag = SELTPersValFlag.Variable Then
                    .HighFlag = SELTLowHighFlag.Variable
                End If

            End If

        End With
        Return mSelectedValue

    End Function

    Private Shared Function ToHierSelectedValue(ByVal iHierPersonalValue As ISelPersonalValue, ByVal iInfoObject As ISelInfoObject, Optional ByVal iHierarchy As ISelHierarchy = Nothing) As ISelFullSelectedValue
        ' there is a problem in the selection value, the node info object is set as vice versa in most cases , so we have to check for hierarchy names instead
        If iHierPersonalValue Is Nothing Then Return Nothing

        ' Builds a node selection from a personal value saved with the HierNode flag.
        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iHierPersonalValue.LowExternalValue
            ' The NC fields reuse the plain external and internal values rather than separate NC
            ' values.
            .ValueLowExtNC = iHierPersonalValue.LowExternalValue
            .ValueLowInt = iHierPersonalValue.LowValue
            .ValueLowIntNC = iHierPersonalValue.LowValue
            .ValueLowText = iHierPersonalValue.LowText
            .LowFlag = SELTLowHighFlag.Value

            ' use hierarchy name instead of node info object, the hierarchy name to be used like that:
            '"!HIERARCHY!.!H_1ZTEST_2"
            .HierName = iHierPersonalValue.HierarchyName

            ' The version is first taken from the personal value. It is overwritten below by the
            ' hierarchy's own version when a hierarchy is supplied and the object is version
            ' dependent.
            If iHierPersonalValue.HierVersion <> "" And iInfoObject.IsVersionDependent Then
                .HierVersion = iHierPersonalValue.HierVersion
                .HierVersionExt = iHierPersonalValue.HierVersion
                .HierVersionText = iHierPersonalValue.HierVersion
                .HierVersionFlag = SELTLowHighFlag.Value
            End If
            ' Both the name and its external form use the stored hierarchy name as it stands,
            ' without ToHierName, so a blank name is not turned into the flat-list marker here.
            .HierNameExt = iHierPersonalValue.HierarchyName
            .HierNameFlag = SELTLowHighFlag.Value

            .InfoObjectName = iHierPersonalValue.ObjName
            .NodeIObjName = iHierPersonalValue.NodeIObjName

            ' Probs: node info object is not set
            .ValueHighExt = iHierPersonalValue.NodeIObjName
            .ValueHighExtNC = iHierPersonalValue.NodeIObjName
            ' A non-empty node info object gives the InfoObject high flag, which ToPersValFlag
            ' reads back as HierNode, so a save and reload keeps the node classification.
            If Not iHierPersonalValue.NodeIObjName Is Nothing AndAlso iHierPersonalValue.NodeIObjName <> "" Then
                .HighFlag = SELTLowHighFlag.InfoObject
            Else
                .HighFlag = SELTLowHighFlag.Nil
            End If
            .ValueOperator = ToAbap(iHierPersonalValue.Operator)
            .ValueSign = ToAbap(iHierPersonalValue.Sign)


            ' DateTo -------------------------------------------------------------

            'DO NOT THROW AN EXCEPTION IF CONVERSION DID NOT WORK
            If (Not iHierarchy Is Nothing) AndAlso (Not iInfoObject Is Nothing) Then
                ' Date fields are used only for time-dependent objects or time-dependent
                ' structures.
                If iInfoObject.IsTimeDependent OrElse iInfoObject.IsStructureTimeDependent Then
                    ' If the info object has no active hierarchy, the supplied hierarchy's date is
                    ' used. If it has one, the date fields are cleared and flagged Nil.
                    If iInfoObject.ActiveHierarchy Is Nothing Then
                        .HierDateTo = iHierarchy.DateTo
                        .HierDateToExt = iHierarchy.DateToExt
                        .HierDateToText = iHierarchy.DateToExt
                        .HierDateToFlag = SELTLowHighFlag.Value
                    Else
                        'got here if we allow only 1 time dep. selection for the same infoobj, but this is not true 
                        .HierDateTo = ""
                        .HierDateToExt = ""
                        .HierDateToText = ""
                        .HierDateToFlag = SELTLowHighFlag.Nil
                    End If

                End If

                ' Version from root node is used followed by node pa definitions
                If iInfoObject.IsVersionDependent Then
                    ' The hierarchy's version replaces any version copied from the personal value
                    ' above.
                    .HierVersion = iHierarchy.Version
                    .HierVersionExt = iHierarchy.Version
                    .HierVersionText = iHierarchy.Version
                    .HierVersionFlag = SELTLowHighFlag.Value
                End If

                .HierText = iHierarchy.DisplayText
            End If

        End With
        Return mSelectedValue


    End Function

    Private Shared Function ToVarSelectedValue(ByVal iPersonalValue As ISelPersonalValue) As ISelFullSelectedValue

        ' A personal value that is not flagged Variable gives Nothing, even when it is not
        ' Nothing.
        If iPersonalValue Is Nothing OrElse Not iPersonalValue.LowFlag = SELTPersValFlag.Variable Then Return Nothing


        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue
            .InfoObjectName = iPersonalValue.ObjName
            .HierName = ToHierName(iPersonalValue.HierarchyName)
            If iPersonalValue.HierVersion <> "" Then
                .HierVersion = iPersonalValue.HierVersion
            End If
            .ValueLowExt = iPersonalValue.LowExternalValue
            .ValueLowExtNC = iPersonalValue.LowExternalValueNC
            .ValueLowInt = iPersonalValue.LowValue
            .ValueLowIntNC = iPersonalValue.LowValueNC
            .ValueLowText = iPersonalValue.LowText
            .ValueOperator = ToAbap(iPersonalValue.Operator)
            ' The low flag is fixed to Variable, so the low fields hold the variable's names
            ' rather than data values.
            .LowFlag = SELTLowHighFlag.Variable
            .ValueSign = ToAbap(iPersonalValue.Sign)
            ' The high side follows the same flag mapping as ToFixSelectedValue and is filled only
            ' for Between and NotBetween.
            If iPersonalValue.Operator = SELTOperatorType.Between Or iPersonalValue.Operator = SELTOperatorType.NotBetween Then

                .ValueHighExt = iPersonalValue.HighExternalValue
                .ValueHighExtNC = iPersonalValue.HighExternalValueNC
                .ValueHighInt = iPersonalValue.HighValue
                .ValueHighIntNC = iPersonalValue.HighValueNC
                .ValueHighText = iPersonalValue.HighText
                If iPersonalValue.HighFlag = SELTPersValFlag.ConcatenatedValue Or iPersonalValue.HighFlag = SELTPersValFlag.Value Then
                    .HighFlag = SELTLowHighFlag.Value
                ElseIf iPersonalValue.HighFlag = SELTPersValFlag.Variable Then
                    .HighFlag = SELTLowHighFlag.Variable
                End If

            End If

        End With
        Return mSelectedValue

    End Function

#End Region

    Public Shared Function ToSelectedValue(ByVal iHierNodeValue As ISelHierNodeValue, ByVal iHierarchy As ISelHierarchy, ByVal iInfoObject As ISelInfoObject, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' The node, the hierarchy and the info object are all required; if any is Nothing the
        ' result is Nothing.
        If iHierNodeValue Is Nothing OrElse iHierarchy Is Nothing OrElse iInfoObject Is Nothing Then Return Nothing

        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iHierNodeValue.TechName
            .ValueLowExtNC = iHierNodeValue.TechName
            .ValueLowInt = iHierNodeValue.InternalValue
            .ValueLowIntNC = iHierNodeValue.InternalValue
            .LowFlag = SELTLowHighFlag.Value
            .HierName = iHierarchy.TechName
            .HierNameFlag = SELTLowHighFlag.Value
            .HierText = iHierarchy.DisplayText

            ' Node Info Object could happen in Hierarchies in version 1 => Set but not sent
            .NodeIObjName = iHierNodeValue.NodeIObjName
            ' As in the other hierarchy converters, the node info object sits in ValueHighExt and
            ' is marked with the InfoObject high flag below.
            .ValueHighExt = iHierNodeValue.NodeIObjName
            .ValueHighExtNC = iHierNodeValue.NodeIObjName

            ' With no node info object the high flag is Nil, so ToPersValFlag sees low Value with
            ' high Nil. It classifies the value as HierNode only when HierNameFlag is Value, which
            ' is set above.
            If Not iHierNodeValue.NodeIObjName Is Nothing AndAlso iHierNodeValue.NodeIObjName <> "" Then
                .HighFlag = SELTLowHighFlag.InfoObject
            Else
                .HighFlag = SELTLowHighFlag.Nil
            End If

            .ValueLowText = iHierNodeValue.DisplayText
            .InfoObjectName = iInfoObject.TechName
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)

            If iInfoObject.IsTimeDependent OrElse iInfoObject.IsStructureTimeDependent Then

                ' With an active hierarchy on the info object, the date is cleared and the
                ' hierarchy's TempHierValue is carried instead, flagged as Value.
                If iInfoObject.ActiveHierarchy Is Nothing Then

                    .HierDateTo = iHierarchy.DateTo
                    .HierDateToExt = iHierarchy.DateToExt
                    .HierDateToText = iHierarchy.DateToExt
                    .HierDateToFlag = SELTLowHighFlag.Value

                Else
                    .HierDateTo = ""
                    .HierDateToExt = ""
                    .HierDateToText = ""
                    .HierDateToFlag = SELTLowHighFlag.Nil
                    ' TempHierValue is copied only in this branch. Without an active hierarchy it
                    ' keeps its default.
                    .TempHierValue = iHierarchy.TempHierValue
                    .TempHierFlag = SELTLowHighFlag.Value
                End If


            End If

            ' Version fields are filled only for version-dependent info objects.
            If iInfoObject.IsVersionDependent Then

                .HierVersion = iHierarchy.Version
                .HierVersionExt = iHierarchy.Version
                .HierVersionText = iHierarchy.Version
                .HierVersionFlag = SELTLowHighFlag.Value

            End If

            ' Not used yet
            DirectCast(mSelectedValue, SelSelectedValue).Tag = iHierNodeValue.NodeKey

        End With
        Return mSelectedValue

    End Function
    Public Shared Function ToSelectedValue(ByVal iHierNodeValue As ISelHierNodeValue, ByVal iVariableHierSelection As ISelFullSelectedValue, ByVal iInfoObject As ISelInfoObject, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' Hierarchy name, date, version and temporary-hierarchy fields are copied verbatim from
        ' iVariableHierSelection, including their flags, without the dependency checks the
        ' ISelHierarchy overload makes.
        If iHierNodeValue Is Nothing OrElse iVariableHierSelection Is Nothing OrElse iInfoObject Is Nothing Then Return Nothing

        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iHierNodeValue.TechName
            .ValueLowExtNC = iHierNodeValue.TechName
            .ValueLowInt = iHierNodeValue.InternalValue
            .ValueLowIntNC = iHierNodeValue.InternalValue
            .LowFlag = SELTLowHighFlag.Value
            ' The existing selection supplies the hierarchy context, so the new node inherits
            ' whatever hierarchy that selection was made against.
            .HierName = iVariableHierSelection.HierName
            .HierNameFlag = iVariableHierSelection.HierNameFlag
            .HierText = iVariableHierSelection.HierText

            ' Node Info Object could happen in Hierarchies in version 1 => Set but not sent
            .NodeIObjName = iHierNodeValue.NodeIObjName
            .ValueHighExt = iHierNodeValue.NodeIObjName
            .ValueHighExtNC = iHierNodeValue.NodeIObjName

            If Not iHierNodeValue.NodeIObjName Is Nothing AndAlso iHierNodeValue.NodeIObjName <> "" Then
                .HighFlag = SELTLowHighFlag.InfoObject
            Else
                .HighFlag = SELTLowHighFlag.Nil
            End If

            .ValueLowText = iHierNodeValue.DisplayText
            .InfoObjectName = iInfoObject.TechName
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)
            ' Date and version are copied even when they are empty, so the new value mirrors the
            ' template's flags exactly.
            .HierDateTo = iVariableHierSelection.HierDateTo
            .HierDateToExt = iVariableHierSelection.HierDateToExt
            .HierDateToText = iVariableHierSelection.HierDateToText
            .HierDateToFlag = iVariableHierSelection.HierDateToFlag

            .HierVersion = iVariableHierSelection.HierVersion
            .HierVersionExt = iVariableHierSelection.HierVersionExt
            .HierVersionText = iVariableHierSelection.HierVersionText
            .HierVersionFlag = iVariableHierSelection.HierVersionFlag

            .TempHierFlag = iVariableHierSelection.TempHierFlag
            .TempHierValue = iVariableHierSelection.TempHierValue

            ' Not used yet
            DirectCast(mSelectedValue, SelSelectedValue).Tag = iHierNodeValue.NodeKey

        End With
        Return mSelectedValue

    End Function

    Public Shared Function ToSelectedValue(ByVal iSelectionValue As ISelSelectionValue, ByVal iVariableHierSelection As ISelFullSelectedValue, ByVal iInfoObject As ISelInfoObject, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' Convert Selection Value with BW namings (NODEVALUE, SELOPT => no offsets)
        ' ", NODE_INFO is Set but not sent to BW in this method
        If iSelectionValue Is Nothing OrElse iInfoObject Is Nothing Then Return Nothing

        ' iVariableHierSelection is dereferenced below without a null test, so callers must pass a
        ' non-Nothing template even though only the selection value and the info object are
        ' checked.
        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .ValueLowExt = iSelectionValue.TechName
            .ValueLowExtNC = iSelectionValue.ExternalValueNC
            .ValueLowInt = iSelectionValue.InternalValue
            .ValueLowIntNC = iSelectionValue.InternalValueNC
            .ValueLowText = iSelectionValue.DisplayText
            .LowFlag = SELTLowHighFlag.Value
            ' Hierarchy name, flag and text are taken over from the template selection, just as in
            ' the node overload above.
            .HierName = iVariableHierSelection.HierName
            .HierNameFlag = iVariableHierSelection.HierNameFlag
            .HierText = iVariableHierSelection.HierText

            ' Node Info Object could happen in Hierarchies in version 1 => Set but not sent
            .NodeIObjName = iInfoObject.TechName
            ' The high-side key comes from the selection value's node info object, and the high
            ' flag marks it as an InfoObject when present.
            .ValueHighExt = iSelectionValue.NodeIObjName
            .ValueHighExtNC = iSelectionValue.NodeIObjName
            If Not iSelectionValue.NodeIObjName Is Nothing AndAlso iSelectionValue.NodeIObjName <> "" Then
                .HighFlag = SELTLowHighFlag.InfoObject
            Else
                .HighFlag = SELTLowHighFlag.Nil
            End If

            .InfoObjectName = iInfoObject.TechName
            .ValueOperator = ToAbap(iOperator)
            .ValueSign = ToAbap(iSign)
            .HierDateTo = iVariableHierSelection.HierDateTo
            .HierDateToExt = iVariableHierSelection.HierDateToExt
            .HierDateToText = iVariableHierSelection.HierDateToText
            .HierDateToFlag = iVariableHierSelection.HierDateToFlag

            .HierVersion = iVariableHierSelection.HierVersion
            .HierVersionExt = iVariableHierSelection.HierVersionExt
            .HierVersionText = iVariableHierSelection.HierVersionText
            .HierVersionFlag = iVariableHierSelection.HierVersionFlag

            .TempHierFlag = iVariableHierSelection.TempHierFlag
            .TempHierValue = iVariableHierSelection.TempHierValue

        End With
        Return mSelectedValue

    End Function

    Public Shared Function ToSelectedValue(ByVal iVariable As ISelVariable, ByVal iVariableHierSelection As ISelFullSelectedValue, ByVal iInfoObject As ISelInfoObject, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue

        ' in a given dialog, there is a variable selected for a given improvement value
        ' The dialog doesn't support variables, but only allow the selection of 1 variable
        ' At the end a global 'variable' selection has to be created
        If iVariable Is Nothing OrElse iInfoObject Is Nothing Then Return Nothing

        ' Builds a selection that refers to a variable rather than a data value.
        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue

            .InfoObjectName = iInfoObject.TechName
            .ValueLowExt = iVariable.TechName
            .ValueLowExtNC = iVariable.TechName
            ' The internal low value is the variable's Uid and the external value is its technical
            ' name. The Variable low flag makes ToPersValFlag persist it as Variable.
            .ValueLowInt = iVariable.Uid
            .ValueLowIntNC = iVariable.Uid
            .ValueLowText = iVariable.LongText
            .ValueOperator = ToAbap(iOperator)
            .LowFlag = SELTLowHighFlag.Variable

            .ValueSign = ToAbap(iSign)

            ' Hierarchy context is optional here. With no template the selection carries no
            ' hierarchy name at all, not even the flat-list marker.
            If Not iVariableHierSelection Is Nothing Then

                .HierName = iVariableHierSelection.HierName
                .HierNameExt = iVariableHierSelection.HierNameExt

                ' The remaining hierarchy fields are copied only when the template has a non-empty
                ' hierarchy name.
                If Not .HierName Is Nothing AndAlso .HierName <> "" Then

                    .HierNameFlag = iVariableHierSelection.HierNameFlag
                    .HierText = iVariableHierSelection.HierText

                    .HierDateTo = iVariableHierSelection.HierDateTo
                    .HierDateToExt = iVariableHierSelection.HierDateToExt
                    .HierDateToText = iVariableHierSelection.HierDateToText
                    .HierDateToFlag = iVariableHierSelection.HierDateToFlag

                    .HierVersion = iVariableHierSelection.HierVersion
                    .HierVersionExt = iVariableHierSelection.HierVersionExt
                    .HierVersionText = iVariableHierSelection.HierVersionText
                    .HierVersionFlag = iVariableHierSelection.HierVersionFlag

                    .TempHierFlag = iVariableHierSelection.TempHierFlag
                    .TempHierValue = iVariableHierSelection.TempHierValue

                    ' The info object's active hierarchy overrides the template's TempHierValue.
                    If Not iInfoObject.ActiveHierarchy Is Nothing Then
                        .TempHierValue = iInfoObject.ActiveHierarchy.TempHierValue
                    End If

                End If

            End If

        End With
        Return mSelectedValue

    End Function

    ' Date to selected value (tmp, fur die Formel / from Planner)
    Public Shared Function ToSelectedValue(ByVal iDate As Date, ByVal iInfoObjectName As String, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelFullSelectedValue


        ' The date is formatted with literal dots for the external value and as yyyyMMdd, the same
        ' layout as ToAbap(Date), for the internal value. There is no sentinel handling, so
        ' Date.MinValue is written out as digits.
        Dim mSelectedValue As ISelFullSelectedValue = New SelSelectedValue
        With mSelectedValue
            .InfoObjectName = iInfoObjectName
            .HierName = ToHierName(Nothing)
            .ValueLowExt = iDate.ToString("dd.MM.yyyy")
            .ValueLowExtNC = iDate.ToString("dd.MM.yyyy")
            .ValueLowInt = iDate.ToString("yyyyMMdd")
            .ValueLowIntNC = iDate.ToString("yyyyMMdd")
            .ValueLowText = iDate.ToString("dd.MM.yyyy")
            .ValueOperator = ToAbap(iOperator)
            .LowFlag = SELTLowHighFlag.Value
            .ValueSign = ToAbap(iSign)

        End With
        Return mSelectedValue

    End Function

    ' String to selected values (needed for Formular Editor)
    ' ======================================================
    Public Shared Function ToSelectedValues(ByVal iStringEntry As String, ByVal iInfoObject As ISelInfoObject, Optional ByVal iDelimStr As String = ";", Optional ByVal iSkipHyphenCheck As Boolean = False, Optional ByVal iSkipValuesSeparation As Boolean = False) As ISelFullSelectedValues

        ' Create a return value array object
        Dim mReturnValue As ISelFullSelectedValues
        ' A collection is always returned. Blank or Nothing input gives an empty one rather than
        ' Nothing.
        mReturnValue = New SelSelectedValues("dummy")

        Dim mActualValue As ISelFullSelectedValue
        Dim mStringItems() As String = Nothing
        ' Each character of iDelimStr is a separate delimiter, so ";," splits on either character.
        ' A Nothing delimiter throws here, before the input is checked.
        Dim cDelimChars() As Char = iDelimStr.ToCharArray
        ' Check exceptions
        If (iStringEntry Is Nothing) OrElse (Trim(iStringEntry).Length < 1) Then
            Return mReturnValue
        End If

        ' Split string into parts by delimiter
        If Not iSkipValuesSeparation Then
            ' Split keeps empty pieces. The blank check in the private ToSelectedValue drops them,
            ' so "A;;B" produces two values.
            mStringItems = iStringEntry.Split(cDelimChars)
        End If

        ' With iSkipValuesSeparation the array stays Nothing and the whole string is converted as
        ' a single value below.
        If mStringItems IsNot Nothing Then
            ' Loop separated values to add them to the structure
            For Each mStringItem As String In mStringItems
                ' Add values
                mActualValue = ToSelectedValue(mStringItem, iInfoObject, iSkipHyphenCheck)
                If (Not mActualValue Is Nothing) Then
                    mReturnValue.Add(mActualValue)
                End If
            Next

        ElseIf (iStringEntry IsNot Nothing) Then
            ' If we come to here there is only one value to convert
            mActualValue = ToSelectedValue(iStringEntry, iInfoObject, iSkipHyphenCheck)
            ' A blank entry yields Nothing and is not added.
            If (Not mActualValue Is Nothing) Then
                mReturnValue.Add(mActualValue)
            End If
        End If

        Return mReturnValue

    End Function

    Private Shared Function ToSelectedValue(ByVal iStringEntry As String, ByVal iInfoObject As ISelInfoObject, Optional ByVal iSkipHyphenCheck As Boolean = False) As ISelFullSelectedValue

        Dim mReturnValue As ISelFullSelectedValue = Nothing
        Dim mIndex As Integer

        ' Blank entries give Nothing. That is how empty pieces from Split are skipped.
        If (iStringEntry Is Nothing) OrElse (Trim(iStringEntry).Length < 1) Then
            Return mReturnValue
        End If

        ' When variable offsets are allowed, every space is removed, so "A B" becomes "AB".
        ' Otherwise the entry is left exactly as typed.
        If iInfoObject.AllowVariableOffset Then
            iStringEntry = TrimEntry(iStringEntry, True)
        Else
            iStringEntry = TrimEntry(iStringEntry, False)
        End If


        ' Uppercasing happens before parsing, so the stored key and the operator detection both
        ' see the uppercased text.
        If Not iInfoObject.AllowLowerCase Then iStringEntry = iStringEntry.ToUpper

        If iSkipHyphenCheck Then ' There won't be any check of values being ranges or not
            mReturnValue = New SelSelectedValue
            mReturnValue.InfoObjectName = iInfoObject.TechName
            ' ParseSign takes the string by reference and strips a leading "!", so "!AB" stores
            ' sign "E" with value "AB". The operator stays EQ whatever the text contains.
            mReturnValue.ValueSign = ParseSign(iStringEntry)
            mReturnValue.ValueOperator = "EQ"
            mReturnValue.ValueLowExt = iStringEntry
            mReturnValue.LowFlag = SELTLowHighFlag.Value
            ' in order to handle the case of variables we set { } which should always be both present
            ' in order to make our check more relaxed, if one is present we ignore it in this place
            ' we check if the { } is included beginning or in the end other we do not remove it.
            Dim mOpenParenthesisFound As Integer = iStringEntry.IndexOf("{")
            ' Braces are trimmed only as an outer pair: IndexOf finds the first "{" and
            ' LastIndexOf the last "}".
            Dim mClosingParenthesisFound As Integer = iStringEntry.LastIndexOf("}")
            Dim mOutputValue As String = iStringEntry
            Dim mAlpaString As String = Nothing
            Dim mCutLength As Integer = 0
            ' Trace for "{ABC}": the prefix before "{" is empty, so the start is cut and
            ' mCutLength becomes 1. The suffix after "}" is empty, so the end is cut at 4 - 1 = 3,
            ' giving "ABC". For "X{ABC}" the prefix "X" blocks the start cut and the final Replace
            ' yields "XABC".
            If mOpenParenthesisFound > -1 AndAlso mClosingParenthesisFound > -1 Then
                ' previous character
                mAlpaString = iStringEntry.Substring(0, mOpenParenthesisFound)
                ' CheckForAlphaCharacters is True for any non-whitespace character, so a prefix of
                ' only spaces still counts as empty.
                If mAlpaString IsNot Nothing AndAlso Not CheckForAlphaCharacters(mAlpaString) Then
                    mOutputValue = mOutputValue.Substring(mOpenParenthesisFound + 1)
                    mCutLength = mOpenParenthesisFound + 1
                End If
                ' next character
                mAlpaString = iStringEntry.Substring(mClosingParenthesisFound + 1)
                If mAlpaString IsNot Nothing AndAlso Not CheckForAlphaCharacters(mAlpaString) Then
                    ' The cut length subtracts mCutLength because mOutputValue may already have
                    ' lost its prefix, which shifts the closing brace left.
                    mOutputValue = mOutputValue.Substring(0, mClosingParenthesisFound - mCutLength)
                End If
            End If
            ' Any braces left inside the value are removed regardless of whether trimming
            ' happened.
            mReturnValue.ValueLowExt = mOutputValue.Replace("{", "").Replace("}", "")

        Else
            mReturnValue = New SelSelectedValue
            mReturnValue.InfoObjectName = iInfoObject.TechName
            mReturnValue.ValueSign = ParseSign(iStringEntry)
            ' ParseOperator runs after ParseSign and may also shorten the string. For "!>=5":
            ' ParseSign strips "!", and ParseOperator sees ">=", returns GE and leaves "5" as the
            ' low value.
            mReturnValue.ValueOperator = ParseOperator(iStringEntry)
            mReturnValue.ValueLowExt = iStringEntry
            mReturnValue.LowFlag = SELTLowHighFlag.Value
            ' only do the hyphen check if the operator is between (we can add additional check if required)
            If mReturnValue.ValueOperator = "BT" Then
                ' try to find if the string has a value between {} and { } for the Rao values
                If iStringEntry.IndexOf("{") > -1 Then
                    ' Brace-delimited range forms are tried in a fixed order: tight "}-{" first,
                    ' then fully spaced "} - {", then one-sided spacing, then a brace on one side
                    ' only. The first form found decides where the string is split.
                    If iStringEntry.IndexOf("}-{") > -1 OrElse iStringEntry.IndexOf("}–{") > -1 Then

                        If iStringEntry.IndexOf("}-{") > -1 Then
                            mIndex = iStringEntry.IndexOf("}-{")
                        ElseIf iStringEntry.IndexOf("}–{") > -1 Then
                            mIndex = iStringEntry.IndexOf("}–{")
                        End If
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex).Replace("{", "")
                        ' The offset skips the three separator characters. "{A}-{B}" splits at
                        ' index 2 into "{A" and "B}", and the Replace calls leave "A" and "B".
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 3).Replace("}", "")
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    ElseIf iStringEntry.IndexOf("} - {") > -1 OrElse iStringEntry.IndexOf("} – {") > -1 Then

                        If iStringEntry.IndexOf("} - {") > -1 Then
                            mIndex = iStringEntry.IndexOf("} - {")
                        ElseIf iStringEntry.IndexOf("} – {") > -1 Then
                            mIndex = iStringEntry.IndexOf("} – {")
                        End If
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex).Replace("{", "")
                        ' The offset skips the five characters of "} - {": "{A} - {B}" becomes low
                        ' "A" and high "B".
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 5).Replace("}", "")
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    ElseIf iStringEntry.IndexOf("} -{") > -1 OrElse iStringEntry.IndexOf("} –{") > -1 OrElse iStringEntry.IndexOf("}- {") > -1 OrElse iStringEntry.IndexOf("}– {") > -1 Then

                        If iStringEntry.IndexOf("} -{") > -1 Then
                            mIndex = iStringEntry.IndexOf("} -{")
                        ElseIf iStringEntry.IndexOf("} –{") > -1 Then
                            mIndex = iStringEntry.IndexOf("} –{")
                        ElseIf iStringEntry.IndexOf("}- {") > -1 Then
                            mIndex = iStringEntry.IndexOf("}- {")
                        ElseIf iStringEntry.IndexOf("}– {") > -1 Then
                            mIndex = iStringEntry.IndexOf("}– {")
                        End If
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex).Replace("{", "")
                        ' The offset skips the four characters of a separator spaced on one side
                        ' only.
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 4).Replace("}", "")
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    ElseIf iStringEntry.IndexOf("-{") > -1 OrElse iStringEntry.IndexOf("–{") > -1 OrElse iStringEntry.IndexOf("}-") > -1 OrElse iStringEntry.IndexOf("}–") > -1 Then

                        If iStringEntry.IndexOf("-{") > -1 Then
                            mIndex = iStringEntry.IndexOf("-{")
                        ElseIf iStringEntry.IndexOf("–{") > -1 Then
                            mIndex = iStringEntry.IndexOf("–{")
                        ElseIf iStringEntry.IndexOf("}-") > -1 Then
                            mIndex = iStringEntry.IndexOf("}-")
                        ElseIf iStringEntry.IndexOf("}–") > -1 Then
                            mIndex = iStringEntry.IndexOf("}–")
                        End If
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex).Replace("{", "")
                        ' Two-character separators with a brace on one side only. For "{A}-B" the
                        ' "}-" match at index 2 gives low "A" and high "B".
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 2).Replace("}", "")
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    ElseIf iStringEntry.IndexOf("- {") > -1 OrElse iStringEntry.IndexOf("– {") > -1 OrElse iStringEntry.IndexOf("} -") > -1 OrElse iStringEntry.IndexOf("} –") > -1 Then

                        If iStringEntry.IndexOf("- {") > -1 Then
                            mIndex = iStringEntry.IndexOf("- {")
                        ElseIf iStringEntry.IndexOf("– {") > -1 Then
                            mIndex = iStringEntry.IndexOf("– {")
                        ElseIf iStringEntry.IndexOf("} -") > -1 Then
                            mIndex = iStringEntry.IndexOf("} -")
                        ElseIf iStringEntry.IndexOf("} –") > -1 Then
                            mIndex = iStringEntry.IndexOf("} –")
                        End If
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex).Replace("{", "")
                        ' Three-character separators with a single space. The offset skips the
                        ' whole separator.
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 3).Replace("}", "")
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    End If

                Else
                    ' treat as a normal value (no variable)
                    If iStringEntry.IndexOf(chyphen) > -1 Then

                        ' Plain ranges split at the first ASCII hyphen: "10-20" gives "10" and
                        ' "20", while "A-B-C" gives low "A" and high "B-C".
                        mIndex = iStringEntry.IndexOf(chyphen)
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex)
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 1)
                        mReturnValue.HighFlag = SELTLowHighFlag.Value


                    ElseIf iStringEntry.IndexOf(chyphenx) > -1 Then

                        ' The en dash is used only when no ASCII hyphen is present. Both dashes
                        ' are single characters, so the high value starts one position after the
                        ' match.
                        mIndex = iStringEntry.IndexOf(chyphenx)
                        mReturnValue.ValueLowExt = iStringEntry.Substring(0, mIndex)
                        mReturnValue.ValueHighExt = iStringEntry.Substring(mIndex + 1)
                        mReturnValue.HighFlag = SELTLowHighFlag.Value

                    End If

                End If


            ElseIf mReturnValue.ValueOperator = "EQ" Then
                ' EQ entries get the same outer-brace trimming as the skip path, so "{A-B}" (which
                ' ParseOperator keeps as EQ) stores "A-B".
                Dim mOpenParenthesisFound As Integer = iStringEntry.IndexOf("{")
                Dim mClosingParenthesisFound As Integer = iStringEntry.LastIndexOf("}")
                Dim mOutputValue As String = iStringEntry
                Dim mAlpaString As String = Nothing
                Dim mCutLength As Integer = 0
                If mOpenParenthesisFound > -1 AndAlso mClosingParenthesisFound > -1 Then
                    ' previous character
                    mAlpaString = iStringEntry.Substring(0, mOpenParenthesisFound)
                    If mAlpaString IsNot Nothing AndAlso Not CheckForAlphaCharacters(mAlpaString) Then
                        mOutputValue = mOutputValue.Substring(mOpenParenthesisFound + 1)
                        mCutLength = mOpenParenthesisFound + 1
                    End If
                    ' next character
                    mAlpaString = iStringEntry.Substring(mClosingParenthesisFound + 1)
                    If mAlpaString IsNot Nothing AndAlso Not CheckForAlphaCharacters(mAlpaString) Then
                        mOutputValue = mOutputValue.Substring(0, mClosingParenthesisFound - mCutLength)
                    End If
                End If
                ' Remaining braces are dropped, so a value typed as a wrapped key is stored
                ' without them.
                mReturnValue.ValueLowExt = mOutputValue.Replace("{", "").Replace("}", "")

            End If

        End If

        ' All low variants and all high variants are made identical to the external text. For
        ' non-range entries the high fields stay Nothing.
        mReturnValue.ValueLowExtNC = mReturnValue.ValueLowExt
        mReturnValue.ValueLowInt = mReturnValue.ValueLowExt
        mReturnValue.ValueLowIntNC = mReturnValue.ValueLowExt
        mReturnValue.ValueLowText = mReturnValue.ValueLowExt
        mReturnValue.ValueHighExtNC = mReturnValue.ValueHighExt
        mReturnValue.ValueHighInt = mReturnValue.ValueHighExt
        mReturnValue.ValueHighIntNC = mReturnValue.ValueHighExt
        mReturnValue.ValueHighText = mReturnValue.ValueHighExt
        Return mReturnValue


    End Function
    Private Shared Function CheckForAlphaCharacters(ByVal iStringToCheck As String) As Boolean

        ' Returns True at the first non-whitespace character of any kind, digits included, so "1"
        ' gives True, while "" and "   " give False.
        For mIndex As Integer = 0 To iStringToCheck.Length - 1
            If Not Char.IsWhiteSpace(iStringToCheck.Chars(mIndex)) Then
                Return True
            End If
        Next
        Return False

    End Function


    Private Shared Function TrimEntry(ByVal iStringEntry As String, Optional ByVal iRemoveSpacesBrackets As Boolean = False) As String
        ' Trim string
        If iRemoveSpacesBrackets Then
            ' Only the True branch changes the entry: Trim first, then every ASCII space is
            ' removed, so "  A B " becomes "AB". With False the text is returned as given.
            iStringEntry = Trim(iStringEntry)
            ' Remove blanks within entry
            iStringEntry = iStringEntry.Replace(" ", String.Empty)
        End If

        Return iStringEntry

    End Function

    ' Parse operator from string including to Operator Enum
    ' =====================================================
    Private Shared Function ParseOperator(ByRef cString As String) As String

        Dim mSubstring As Char
        Dim mOperator As String

        mOperator = "EQ"
        ' Chars(0) requires a non-empty string. The first character is captured before any prefix
        ' is removed, so the comparison below uses the original first character.
        mSubstring = cString.Chars(0)

        ' try to find if the string has a chyphen
        If cString.IndexOf("-") > -1 OrElse cString.IndexOf("–") > -1 Then

            ' check if the chyphen is within a Rao variable
            If cString.IndexOf("{") > -1 Then
                ' get all possible combinations for the hyphen To be found followed with the Rao values
                If Not (((cString.IndexOf("}-{") > -1 OrElse cString.IndexOf("}–{") > -1) OrElse
                    (cString.IndexOf("} - {") > -1 OrElse cString.IndexOf("} – {") > -1) OrElse
                    (cString.IndexOf("}-") > -1 OrElse cString.IndexOf("}–") > -1) OrElse
                    (cString.IndexOf("-{") > -1 OrElse cString.IndexOf("–{") > -1) OrElse
                    (cString.IndexOf("} -") > -1 OrElse cString.IndexOf("} –") > -1) OrElse
                    (cString.IndexOf("- {") > -1 OrElse cString.IndexOf("– {") > -1) OrElse
                    (cString.IndexOf("} - ") > -1 OrElse cString.IndexOf("} – ") > -1) OrElse
                    (cString.IndexOf(" - {") > -1 OrElse cString.IndexOf(" – {") > -1))) Then
                    ' Braces are present, but the hyphen is not next to any brace, so it counts as
                    ' part of the value. "{A-B}" is therefore EQ, which is how
                    ' ToFixNCPersonalValue's wrapped keys survive reparsing.
                    GoTo normal
                End If
            End If
            ' Any hyphen or en dash not inside braces makes the entry a range. A "*" is not
            ' examined in that case, so "A*-B" is BT.
            mOperator = "BT"
            Return mOperator
        ElseIf cString.IndexOf("*") > -1 Then
            ' CP is chosen only when there is no hyphen. The entry is returned unchanged, so a
            ' leading "<" or ">" is not stripped.
            mOperator = "CP"
            Return mOperator
        End If

normal:
        ' no hyphen or it's just a normal value check for normal operators
        If cString.Length < 2 Then
            ' One-character entries are always EQ, and no prefix is stripped.
            Return mOperator
        End If

        With mSubstring
            Select Case mSubstring
                Case "<"c
                    ' "<=" removes two characters and gives LE, so "<=5" leaves "5". A lone "<"
                    ' removes one character and gives LT. ">" follows the same pattern with GE and
                    ' GT.
                    If cString.Chars(1) = "="c Then
                        mOperator = "LE"
                        cString = cString.Remove(0, 2)
                    Else
                        mOperator = "LT"
                        cString = cString.Remove(0, 1)
                    End If


                Case ">"c
                    If cString.Chars(1) = "="c Then
                        mOperator = "GE"
                        cString = cString.Remove(0, 2)
                    Else
                        mOperator = "GT"
                        cString = cString.Remove(0, 1)
                    End If

                Case Else
                    mOperator = "EQ"

            End Select

            Return mOperator

        End With

    End Function


    ' Parse sign from string (including) to SignType Enum
    ' ====================================================
    Private Shared Function ParseSign(ByRef cString As String) As String

        Dim mSubstring As Char
        Dim mSign As String

        mSign = "I"
        mSubstring = cString.Chars(0)

        ' One-character entries keep sign "I", so a lone "!" is kept as the value "!".
        If cString.Length < 2 Then
            Return mSign
        End If

        With mSubstring
            Select Case mSubstring
                ' Only a "!" in the first position excludes, and only that one character is
                ' removed, so "!!A" leaves "!A" with sign "E".
                Case "!"c
                    mSign = "E"
                    cString = cString.Remove(0, 1)

                Case Else
                    mSign = "I"

            End Select

            Return mSign
        End With

    End Function

    '--------------------------------------------
    ' Personal Value
    '--------------------------------------------
    Public Shared Function ToPersonalValue(ByVal iSelectionValue As ISelSelectionValue, ByVal iInfoObjectName As String, ByVal iCompoundValue As Boolean, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelPersonalValue

        If iSelectionValue Is Nothing Then Return Nothing

        Dim mPersonalValue As ISelPersonalValue = New SelPersonalValue
        With mPersonalValue

            ' A compound key is stored as ConcatenatedValue, which ToSelectedValue(personal value)
            ' later routes through ToFixSelectedValue with the caller's switches.
            If iCompoundValue Then
                .LowFlag = SELTPersValFlag.ConcatenatedValue
            Else
                .LowFlag = SELTPersValFlag.Value
            End If

            .LowValue = iSelectionValue.InternalValue
            .LowValueNC = iSelectionValue.InternalValueNC
            .TechName = iSelectionValue.TechName
            ' TechName and LowExternalValue both receive the external key. The hierarchy name is
            ' the flat-list marker because this overload has no hierarchy.
            .LowExternalValue = iSelectionValue.TechName
            .LowExternalValueNC = iSelectionValue.ExternalValueNC
            .DisplayText = iSelectionValue.DisplayText

            .Operator = iOperator
            .Sign = iSign
            .ObjName = iInfoObjectName
            .HierarchyName = ToHierName(Nothing)


        End With
        Return mPersonalValue

    End Function

    Public Shared Function ToPersonalValue(ByVal iLowValue As ISelFullSelectedValue, ByVal iHighValue As ISelFullSelectedValue, ByVal iCompoundValue As Boolean, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelPersonalValue

        If iLowValue Is Nothing Then Return Nothing

        Dim mPersonalValue As ISelPersonalValue = New SelPersonalValue
        With mPersonalValue

            ' The persisted flags come from the selected value's flags through ToPersValFlag. The
            ' properties are passed ByRef, which VB handles by copying the results back into them.
            ToPersValFlag(iLowValue.LowFlag, iLowValue.HighFlag, .LowFlag, .HighFlag, iLowValue.HierNameFlag, iCompoundValue)

            .LowValue = iLowValue.ValueLowInt
            .LowValueNC = iLowValue.ValueLowIntNC
            .TechName = iLowValue.ValueLowExt
            .LowExternalValue = iLowValue.ValueLowExt
            .LowExternalValueNC = iLowValue.ValueLowExtNC
            .DisplayText = iLowValue.ValueLowText
            .HighValue = iLowValue.ValueHighInt
            .HighValueNC = iLowValue.ValueHighIntNC
            .ObjName = iLowValue.InfoObjectName
            .HierarchyName = ToHierName(Nothing)

            .Operator = iOperator
            .Sign = iSign
            ' Replaces the flat-list marker set just above with the selected value's own hierarchy
            ' name, normalised by ToHierName.
            .HierarchyName = ToHierName(iLowValue.HierName)
            If .HierarchyName Is Nothing Then
                .HierarchyName = "!FLATLIST"
            End If
            ' Handle Intervall case
            If iOperator = SELTOperatorType.Between Or iOperator = SELTOperatorType.NotBetween Then

                ' For Between and NotBetween a high value is mandatory and its absence throws,
                ' unlike ToSelectedValue, which falls back to the low value.
                If (iHighValue Is Nothing) Then
                    Throw New Exception("Please select a High Value")
                End If

                .HighValue = iHighValue.ValueLowInt
                .HighValueNC = iHighValue.ValueLowIntNC
                .HighExternalValue = iHighValue.ValueLowExt
                .HighExternalValueNC = iHighValue.ValueLowExtNC

                ' Build Value as String: "XXXX" or "XXXX - YYYY"
                .TechName = iLowValue.ValueLowExt & "-" & iHighValue.ValueLowExt
                ' The interval is shown as one string joined by "-": low A and high B give
                ' TechName "A-B".
                .DisplayText = iLowValue.ValueLowText & "-" & iHighValue.ValueLowText

            End If
        End With
        Return mPersonalValue

    End Function

    Public Shared Function ToPersonalValue(ByVal iValue As ISelFullSelectedValue, ByVal iCompoundValue As Boolean) As ISelPersonalValue

        If iValue Is Nothing Then Return Nothing

        Dim mPersonalValue As ISelPersonalValue = New SelPersonalValue
        With mPersonalValue

            ' The flags are derived first because they decide which helper fills the rest of the
            ' personal value.
            ToPersValFlag(iValue.LowFlag, iValue.HighFlag, .LowFlag, .HighFlag, iValue.HierNameFlag, iCompoundValue)

            ' For Nil and unlisted flags, Exit Function leaves the Function's return value at its
            ' default, so the caller receives Nothing.
            Select Case .LowFlag
                Case SELTPersValFlag.Nil
                    Exit Function
                Case SELTPersValFlag.Value
                    ToFixNCPersonalValue(iValue, mPersonalValue)

                Case SELTPersValFlag.ConcatenatedValue
                    ToFixConcatenatedPersonalValue(iValue, mPersonalValue)

                Case SELTPersValFlag.HierNode
                    ToHierPersonalValue(iValue, mPersonalValue)

                Case SELTPersValFlag.PersValueSet
                    ' Only shows a message. The personal value is returned with just its flags
                    ' set.
                    SELErrorHandler.ShowInformation("PersValueSet: Not Supported Yet ")

                Case SELTPersValFlag.Variable
                    ToVarPersonalValue(iValue, mPersonalValue)

                Case Else
                    Exit Function

            End Select

        End With
        Return mPersonalValue

    End Function

    Private Shared Sub ToFixNCPersonalValue(ByVal iValue As ISelFullSelectedValue, ByVal cPersonalValue As ISelPersonalValue)

        ' only in SELPersonalValue
        cPersonalValue.LowValue = iValue.ValueLowInt
        cPersonalValue.LowValueNC = iValue.ValueLowIntNC

        ' Outside DesignTime, an external key containing a hyphen or en dash and no "{" is
        ' wrapped: "A-B" becomes "{A-B}". This writes back into iValue, so the caller's selected
        ' value changes too. The braces stop ParseOperator from reading the key as a range later.
        If (Not executionMode = SELTExecutionMode.DesignTime) AndAlso (iValue.ValueLowExt IsNot Nothing) Then
            ' app should transfer RAO value like this ================================================
            If (iValue.ValueLowExt.Contains("-") OrElse iValue.ValueLowExt.Contains("–")) AndAlso (Not iValue.ValueLowExt.Contains("{")) Then
                iValue.ValueLowExt = "{" & iValue.ValueLowExt & "}"
            End If
            '========================================================================================
        End If

        cPersonalValue.TechName = iValue.ValueLowExt
        cPersonalValue.LowExternalValue = iValue.ValueLowExt
        If (Not executionMode = SELTExecutionMode.DesignTime) AndAlso (iValue.ValueLowExtNC IsNot Nothing) Then
            ' app should transfer RAO value like this ================================================
            If (iValue.ValueLowExtNC.Contains("-") OrElse iValue.ValueLowExtNC.Contains("–")) AndAlso (Not iValue.ValueLowExtNC.Contains("{")) Then
                iValue.ValueLowExtNC = "{" & iValue.ValueLowExtNC & "}"
            End If
            '========================================================================================
        End If
        cPersonalValue.LowExternalValueNC = iValue.ValueLowExtNC
        ' If the external value is empty, the NC external value stands in for it.
        If (cPersonalValue.LowExternalValue = "" OrElse cPersonalValue.LowExternalValue Is Nothing) Then
            cPersonalValue.LowExternalValue = cPersonalValue.LowExternalValueNC
        End If
        cPersonalValue.DisplayText = iValue.ValueLowText

        ' HighValue is copied even for single values. For intervals it is set again below together
        ' with the other high fields.
        cPersonalValue.HighValue = iValue.ValueHighInt
        cPersonalValue.ObjName = iValue.InfoObjectName
        cPersonalValue.HierarchyName = ToHierName(iValue.HierName)

        cPersonalValue.Operator = ToOperatorType(iValue.ValueOperator)
        ' Interval bounds get the same brace wrapping as the low side, and an empty high external
        ' value also falls back to its NC form.
        If cPersonalValue.Operator = SELTOperatorType.Between Or cPersonalValue.Operator = SELTOperatorType.NotBetween Then
            cPersonalValue.HighValue = iValue.ValueHighInt
            cPersonalValue.HighValueNC = iValue.ValueHighIntNC

            If (Not executionMode = SELTExecutionMode.DesignTime) AndAlso (iValue.ValueHighExt IsNot Nothing) Then
                ' app should transfer RAO value like this ================================================
                If (iValue.ValueHighExt.Contains("-") OrElse iValue.ValueHighExt.Contains("–")) AndAlso (Not iValue.ValueHighExt.Contains("{")) Then
                    iValue.ValueHighExt = "{" & iValue.ValueHighExt & "}"
                End If
                '========================================================================================
            End If
            cPersonalValue.HighExternalValue = iValue.ValueHighExt

            If (Not executionMode = SELTExecutionMode.DesignTime) AndAlso (iValue.ValueHighExtNC IsNot Nothing) Then
                ' app should transfer RAO value like this ================================================
                If (iValue.ValueHighExtNC.Contains("-") OrElse iValue.ValueHighExtNC.Contains("–")) AndAlso (Not iValue.ValueHighExtNC.Contains("{")) Then
                    iValue.ValueHighExtNC = "{" & iValue.ValueHighExtNC & "}"
                End If
                '========================================================================================
            End If
            cPersonalValue.HighExternalValueNC = iValue.ValueHighExtNC

            If (cPersonalValue.HighExternalValue = "" OrElse cPersonalValue.HighExternalValue Is Nothing) Then
                cPersonalValue.HighExternalValue = cPersonalValue.HighExternalValueNC
            End If

            ' Build Value as String: "XXXX" or "XXXX - YYYY"
            cPersonalValue.TechName = iValue.ValueLowExt & "-" & iValue.ValueHighExt
            ' The joined text keeps the braces. Low "{A-B}" with high "C" gives "{A-B}-C", which
            ' ParseOperator reads as BT and splits at "}-" into "A-B" and "C".
            cPersonalValue.DisplayText = iValue.ValueLowText & "-" & iValue.ValueHighText
        End If
        ' Sign and hierarchy name are set last. The hierarchy name repeats the value already set
        ' above.
        cPersonalValue.Sign = ToSignType(iValue.ValueSign)
        cPersonalValue.HierarchyName = ToHierName(iValue.HierName)

    End Sub

    Private Shared Sub ToFixConcatenatedPersonalValue(ByVal iValue As ISelFullSelectedValue, ByVal cPersonalValue As ISelPersonalValue)

        ' only in SELPersonalValue
        cPersonalValue.LowValue = iValue.ValueLowInt
        ' Unlike ToFixNCPersonalValue, there is no brace wrapping here, and LowText is set as well
        ' as DisplayText.
        cPersonalValue.LowValueNC = iValue.ValueLowIntNC
        ' in most cases and specially in the tablix the user sees the ext value so set both low and high ext values
        cPersonalValue.TechName = iValue.ValueLowExt
        cPersonalValue.LowExternalValue = iValue.ValueLowExt
        cPersonalValue.LowExternalValueNC = iValue.ValueLowExtNC
        ' The text fields are filled here and, for intervals, HighText too, so the texts can be
        ' restored on the way back.
        cPersonalValue.LowText = iValue.ValueLowText
        cPersonalValue.DisplayText = iValue.ValueLowText
        cPersonalValue.HighValue = iValue.ValueHighInt
        cPersonalValue.ObjName = iValue.InfoObjectName
        cPersonalValue.HierarchyName = ToHierName(iValue.HierName)
        cPersonalValue.Operator = ToOperatorType(iValue.ValueOperator)
        ' Interval handling mirrors ToFixNCPersonalValue without the brace wrapping or the
        ' fallback to NC values.
        If cPersonalValue.Operator = SELTOperatorType.Between Or cPersonalValue.Operator = SELTOperatorType.NotBetween Then
            cPersonalValue.HighValue = iValue.ValueHighInt
            cPersonalValue.HighValueNC = iValue.ValueHighIntNC
            cPersonalValue.HighExternalValue = iValue.ValueHighExt
            cPersonalValue.HighExternalValueNC = iValue.ValueHighExtNC
            cPersonalValue.HighText = iValue.ValueHighText

            ' Build Value as String: "XXXX" or "XXXX - YYYY" based on just one text in the tablix
            cPersonalValue.TechName = iValue.ValueLowExt & "-" & iValue.ValueHighExt
            cPersonalValue.DisplayText = iValue.ValueLowText & "-" & iValue.ValueHighText
        End If
        cPersonalValue.Sign = ToSignType(iValue.ValueSign)
        cPersonalValue.HierarchyName = ToHierName(iValue.HierName)

    End Sub

    ''' <summary>
    ''' Builds a HierNode personal value directly from a hierarchy node. The hierarchy name goes
    ''' through ToHierName, so a blank technical name becomes the flat-list marker.
    ''' </summary>
    Public Shared Function ToHierPersonalValue(ByVal iHierNodeValue As ISelHierNodeValue, ByVal iHierarchy As ISelHierarchy, ByVal iInfoObjectName As String, Optional ByVal iOperator As SELTOperatorType = SELTOperatorType.Equal, Optional ByVal iSign As SELTSignType = SELTSignType.Including) As ISelPersonalValue

        ' Both the node and the hierarchy are required; iInfoObjectName is copied as given.
        If iHierNodeValue Is Nothing OrElse iHierarchy Is Nothing Then Return Nothing

        Dim mPersonalValue As ISelPersonalValue = New SelPersonalValue
        With mPersonalValue

            .LowFlag = SELTPersValFlag.HierNode
            .LowValue = iHierNodeValue.InternalValue
            .LowValueNC = iHierNodeValue.InternalValue
            .TechName = iHierNodeValue.TechName
            .LowExternalValue = iHierNodeValue.TechName
            .LowExternalValueNC = iHierNodeValue.TechName
            .DisplayText = iHierNodeValue.DisplayText
            ' Only the hierarchy name is stored here. Version and date are not carried by this
            ' overload.
            .HierarchyName = ToHierName(iHierarchy.TechName)
            .ObjName = iInfoObjectName
            ' Node Info Object could happen in Hierarchies in version 1 => Set but not sent
            .NodeIObjName = iHierNodeValue.NodeIObjName
            .Operator = iOperator
            .Sign = iSign

        End With
        Return mPersonalValue

    End Function
    Private Shared Sub ToHierPersonalValue(ByVal iSelectedValue As ISelFullSelectedValue, ByVal iPersValue As ISelPersonalValue)

        If Not iSelectedValue Is Nothing Then
            iPersValue.LowFlag = SELTPersValFlag.HierNode
            ' Both internal bounds are copied as they are, whatever the operator.
            iPersValue.LowValue = iSelectedValue.ValueLowInt
            iPersValue.LowValueNC = iSelectedValue.ValueLowIntNC
            iPersValue.HighValue = iSelectedValue.ValueHighInt
            iPersValue.HighValueNC = iSelectedValue.ValueHighIntNC
            iPersValue.TechName = iSelectedValue.ValueLowExt
            iPersValue.LowExternalValue = iSelectedValue.ValueLowExt
            iPersValue.LowExternalValueNC = iSelectedValue.ValueLowExtNC
            iPersValue.DisplayText = iSelectedValue.ValueLowText
            ' Node Info Object could happen in Hierarchies in version 1 => Set but not sent
            iPersValue.NodeIObjName = iSelectedValue.ValueHighExt
            ' The node info object is first taken from ValueHighExt, where the hierarchy
            ' converters store it. A non-empty NodeIObjName on the selected value takes
            ' precedence.
            If Not iSelectedValue.NodeIObjName Is Nothing AndAlso iSelectedValue.NodeIObjName <> "" Then
                iPersValue.NodeIObjName = iSelectedValue.NodeIObjName
            End If
            iPersValue.HierarchyName = ToHierName(iSelectedValue.HierName)
            ' The version is copied as it is, even when empty.
            iPersValue.HierVersion = iSelectedValue.HierVersion
            iPersValue.ObjName = iSelectedValue.InfoObjectName
            iPersValue.Operator = ToOperatorType(iSelectedValue.ValueOperator)
            iPersValue.Sign = ToSignType(iSelectedValue.ValueSign)
        End If

    End Sub

    Private Shared Sub ToVarPersonalValue(ByVal iSelectedValue As ISelFullSelectedValue, ByVal iPersValue As ISelPersonalValue)

        If Not iSelectedValue Is Nothing Then

            ' Unlike the fixed-value helper, high external values are copied for every operator,
            ' not only for intervals.
            iPersValue.LowFlag = SELTPersValFlag.Variable
            iPersValue.LowValue = iSelectedValue.ValueLowInt
            iPersValue.LowValueNC = iSelectedValue.ValueLowIntNC
            iPersValue.HighValue = iSelectedValue.ValueHighInt
            iPersValue.HighValueNC = iSelectedValue.ValueHighIntNC
            iPersValue.TechName = iSelectedValue.ValueLowExt
            iPersValue.LowExternalValue = iSelectedValue.ValueLowExt
            ' No brace wrapping is applied to variable names.
            iPersValue.HighExternalValue = iSelectedValue.ValueHighExt
            iPersValue.LowExternalValueNC = iSelectedValue.ValueLowExtNC
            iPersValue.HighExternalValueNC = iSelectedValue.ValueHighExtNC
            iPersValue.DisplayText = iSelectedValue.ValueLowText
            ' The node info object is copied from NodeIObjName only, without the ValueHighExt
            ' fallback used for hierarchy nodes.
            iPersValue.NodeIObjName = iSelectedValue.NodeIObjName
            iPersValue.HierarchyName = ToHierName(iSelectedValue.HierName)
            iPersValue.ObjName = iSelectedValue.InfoObjectName
            iPersValue.Operator = ToOperatorType(iSelectedValue.ValueOperator)
            iPersValue.Sign = ToSignType(iSelectedValue.ValueSign)
        End If

    End Sub

    ' For Planner - validation of values
    ' =======================================================
    Public Shared Function isDataTypeNumeric(ByVal iDataType As String) As Boolean

        Select Case iDataType
            ' Exact, case-sensitive match on a fixed list of ABAP data-type names. NUMC, DATS and
            ' TIMS are also the types ToVarOffsetAllowed accepts.
            Case "INT1", "INT2", "INT4", "NUMC", "DEC", "FLTP", "TIMS", "DATS", "ACCP", "CURR", "QUAN"
                isDataTypeNumeric = True
            Case Else
                isDataTypeNumeric = False
        End Select


    End Function

    Public Shared Function ISStringConvertableToInteger(ByVal str As String) As Boolean
        Try
            ' Convert.ToInt32 returns 0 for a Nothing string, so Nothing gives True. "12.5", "abc"
            ' and values beyond the Int32 range throw inside the Try and give False.
            Convert.ToInt32(str)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function DeleteControlCharactersInString(ByVal iString As String) As String

        Dim mStringBuilder As New System.Text.StringBuilder
        For Each mChar As Char In iString.ToCharArray
            ' Drops every character for which Char.IsControl is True, such as tab, carriage return
            ' and line feed. A Nothing string throws at ToCharArray.
            If Not Char.IsControl(mChar) Then
                mStringBuilder.Append(mChar)
            End If
        Next
        Return mStringBuilder.ToString

    End Function

    ''' <summary>
    ''' Shared switch read by SetReadMode and SetUserReadMode. Only while it is True can Planning be
    ''' stored as a read mode, and then only if the object allows it.
    ''' </summary>
    Public Shared Property IsReadModePRequired() As Boolean
        Get
            Return cIsReadModePRequired
        End Get
        Set(ByVal value As Boolean)
            cIsReadModePRequired = value
        End Set
    End Property

End Class
