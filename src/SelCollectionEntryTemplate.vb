''' <summary>
''' Base for entries held in keyed collections. Subclasses set the key through pKey.
''' </summary>
Friend Class SelCollectionEntryTemplate
    Implements ISelCollectionEntry, ICloneable
#Region "Construction and destruction"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region 'Construction and destruction
#Region "Events"
    Public Event IsDisposing As ISelCollectionEntry.IsDisposingEventHandler Implements ISelCollectionEntry.IsDisposing
    Protected Overridable Sub OnIsDisposing(ByVal iEventArgs As EventArgs)
        RaiseEvent IsDisposing(Me, iEventArgs)
    End Sub

    Public Event KeyChanged As ISelCollectionEntry.KeyChangedEventHandler Implements ISelCollectionEntry.KeyChanged
    Protected Overridable Sub OnKeyChanged(ByVal iEventArgs As SelKeyChangedEventArgs)
        RaiseEvent KeyChanged(Me, iEventArgs)
    End Sub
#End Region 'Events
#Region "Key"
    ''' <summary>
    ''' Assigning pKey raises no KeyChanged event. Subclasses must call OnKeyChanged themselves.
    ''' </summary>
    Protected pKey As String
    Public ReadOnly Property Key() As String
        Get
            Return pKey
        End Get
    End Property
    ''' <summary>
    ''' Exposes the same pKey through ISelCollectionEntry, so both Key properties always agree.
    ''' </summary>
    Private ReadOnly Property ISelCollectionEntry_Key() As String Implements ISelCollectionEntry.Key
        Get
            Return pKey
        End Get
    End Property
#End Region 'Key
#Region "Cloning"
    Public Function Clone() As Object Implements ICloneable.Clone
        ' MemberwiseClone copies the event delegate fields as well, so without the next call the
        ' clone would notify the original's subscribers.
        Dim result As SelCollectionEntryTemplate = CType(MemberwiseClone(), SelCollectionEntryTemplate)
        result.RemoveEventHandlers()
        Return result
    End Function
    ''' <summary>
    ''' Overriders that declare more events should clear them too and call this base version.
    ''' </summary>
    Protected Overridable Sub RemoveEventHandlers()
        IsDisposingEvent = Nothing
        KeyChangedEvent = Nothing
    End Sub
#End Region 'Cloning
#Region "IDisposable"
    Public Overloads Sub Dispose() Implements ISelCollectionEntry.Dispose
        Me.Dispose(True)
        ' Prevent finalization code for this object from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub
    ' Dispose(ByVal disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals True, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals False, the method has been called by the
    ' runtime from inside the finalizer and you should not reference
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' IsDisposing is raised only on the disposing path, and again on every call to Dispose.
        If disposing Then
            ' Notify any user subscribers.
            RaiseEvent IsDisposing(Me, New EventArgs())
        End If
    End Sub
#End Region 'IDisposable
End Class
