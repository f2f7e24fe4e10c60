''' <summary>
''' Adds values to the base parameter collection and wraps them in double quotes when escaping is on
''' and the name is in the fixed list. The list is matched exactly and case-sensitively, so
''' Add("VALUE", 0, "abc") stores "abc" inside quotes, while "value" is stored unquoted.
''' </summary>
Public Class SelParameter
    Inherits com.sap.bi.et.common.BExParameter

    Shared mEscapeParameterList As New ArrayList(New String() {"FILTER_VALUE_HIGH_EXT", "FILTER_VALUE_HIGH_EXT_NC", "FILTER_VALUE_HIGH_INT", _
        "FILTER_VALUE_HIGH_INT_NC", "FILTER_VALUE_LOW_EXT", "FILTER_VALUE_LOW_EXT_NC", "FILTER_VALUE_LOW_INT", _
        "FILTER_VALUE_LOW_INT_NC", "SELDR_RANGE_HIGH", "SELDR_RANGE_LOW", "SEARCH_VALUE", "INPUT", "VALUE", _
        "VALUE_STRING"})

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Sub Add(ByVal iName As String, ByVal iIndex As Integer, ByVal iValue As String)
        If SELCapabilities.isParameterEscaping() AndAlso mEscapeParameterList.Contains(iName) Then
            Call MyBase.Add(iName, iIndex, """" & iValue & """")
        Else
            Call MyBase.Add(iName, iIndex, iValue)
        End If
    End Sub

End Class
