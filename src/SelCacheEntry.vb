''' <summary>
''' Pairs a string key with any object value, stored by SELDataCache.
''' </summary>
Public Class SelCacheEntry
  Friend Key As String
  Friend Value As Object

  Friend Sub New(ByVal iKey As String, ByVal iValue As Object)
    Key = iKey
    Value = iValue
  End Sub
End Class
