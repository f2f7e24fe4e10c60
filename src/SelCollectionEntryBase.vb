' Base for keyed collection entries. It supplies the IsDisposing and KeyChanged events, a dispose
' pattern that announces disposal, and a cloning routine. Each subclass provides its key by
' overriding _Key, which the public Key members read.
Imports System
Imports System.ComponentModel

''' <exclude /> 
Public MustInherit Class SelCollectionEntryBase
    Implements ISelCollectionEntry, ICloneable

#Region "EventHandlers"

    Protected Overridable Sub RemoveEventHandlers()

        ' Clearing the backing fields detaches every subscriber at once.
        IsDisposingEvent = Nothing
        KeyChangedEvent = Nothing

    End Sub

    Public Event IsDisposing As ISelCollectionEntry.IsDisposingEventHandler Implements ISelCollectionEntry.IsDisposing

    Protected Overridable Sub OnIsDisposing(ByVal iEventArgs As EventArgs)

        RaiseEvent IsDisposing(Me, iEventArgs)

    End Sub

    Public Event KeyChanged As ISelCollectionEntry.KeyChangedEventHandler Implements ISelCollectionEntry.KeyChanged

    Protected Overridable Sub OnKeyChanged(ByVal iEventArgs As SelKeyChangedEventArgs)

        RaiseEvent KeyChanged(Me, iEventArgs)

    End Sub

#End Region

#Region "IDisposable"

    Public Sub Dispose() Implements ISelCollectionEntry.Dispose, IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If disposing Then
            ' Raised only on an explicit Dispose call, never from a finalizer path.
            RaiseEvent IsDisposing(Me, New EventArgs)
        End If

    End Sub

#End Region

    Protected MustOverride ReadOnly Property _Key() As String

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim SelCollectionEntry As SelCollectionEntryBase
        SelCollectionEntry = DirectCast(Me.MemberwiseClone(), SelCollectionEntryBase) 'shallow copy
        ' MemberwiseClone copies the event backing delegates too, so without this the clone would
        ' notify the original's subscribers.
        SelCollectionEntry.RemoveEventHandlers()
        Return SelCollectionEntry

    End Function

End Class
