''' <summary>
''' Entry with a string key that raises events when its key changes and when it is being disposed.
''' </summary>
Public Interface ISelCollectionEntry
    Inherits IDisposable

    Event IsDisposing(ByVal iSender As ISelCollectionEntry, ByVal iEventArgs As EventArgs)
    Event KeyChanged(ByVal iSender As ISelCollectionEntry, ByVal iEventArgs As SelKeyChangedEventArgs)
    ReadOnly Property Key As String
End Interface
