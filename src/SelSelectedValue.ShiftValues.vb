    ''' <exclude />
Partial Public Class SelSelectedValue

    ''' <summary>
    ''' Backing field of ShiftHigh. The property stores and returns the string unchanged, without
    ''' any check, so Nothing stays Nothing.
    ''' </summary>
    Private pShiftHigh As String
    ''' <exclude />
    Public Property ShiftHigh() As String Implements ISelFullSelectedValue.ShiftHigh
        Get
            Return pShiftHigh
        End Get
        Set(ByVal Value As String)
            pShiftHigh = Value
        End Set
    End Property

    ''' <summary>
    ''' Backing field of ShiftLow, handled exactly like pShiftHigh.
    ''' </summary>
    Private pShiftLow As String
    ''' <exclude />
    Public Property ShiftLow() As String Implements ISelFullSelectedValue.ShiftLow
        Get
            Return pShiftLow
        End Get
        Set(ByVal Value As String)
            pShiftLow = Value
        End Set
    End Property

End Class
