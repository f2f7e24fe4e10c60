''' <summary>
''' Holds SelCacheEntry objects in one shared Hashtable keyed by their Key. Add keeps the first
''' entry for a key, and GetValue returns Nothing for a null or absent key.
''' </summary>
Public Class SELDataCache
  Private Shared psHashTable As Hashtable = New Hashtable()

  Public Shared Sub Add(ByVal pEntry As SelCacheEntry)
    If Not psHashTable.ContainsKey(pEntry.Key) Then
      psHashTable.Add(pEntry.Key, pEntry)
    End If
  End Sub

  Public Shared Function GetValue(ByVal iKey As String) As SelCacheEntry
    If Not iKey Is Nothing Then
      GetValue = CType(psHashTable.Item(iKey), SelCacheEntry)
    End If
  End Function

  Public Shared Sub ClearCache()
    psHashTable.Clear()
  End Sub     'ClearCache

End Class
