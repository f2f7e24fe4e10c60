''' <summary>
''' Keeps entries in two stores that must stay in step: the inherited list, which fixes order and
''' position, and a hashtable mapping each entry's Key to the entry for lookup by key. Every path
''' that puts an entry into the hashtable also subscribes to its KeyChanged and IsDisposing events,
''' and every path that takes it out unsubscribes. As a result, a renamed entry is re-keyed and a
''' disposing entry leaves the collection by itself. Keys are unique: adding a duplicate is skipped,
''' while replacing or removing checks the hashtable first and throws when the key does not fit.
''' </summary>
Public Class SelCollectionBase
    Inherits CollectionBase
    Implements IDisposable, ICloneable

#Region "Members"
    ''' <summary>
    ''' Shared by all instances and raised once per constructor run, so pInstanceNumber numbers
    ''' instances 1, 2, 3 in creation order; clones made by Clone skip the constructor and keep
    ''' their source's number and pDebugId.
    ''' </summary>
    Private Shared mInstanceCounter As Integer
    Protected mNoErrorOnDuplicateKey As Boolean = False
    ''' <summary>
    ''' Maps Key to entry and must hold exactly the entries of List; every add, insert, replace and
    ''' remove below updates both together.
    ''' </summary>
    Protected pHashtable As New Hashtable
    Protected pDebugId As String
    Protected pInstanceNumber As Integer
    Protected pInitCounter As Integer
#End Region

#Region "Constructor"

    Private Sub Init(ByVal iDebugId As String)
        pDebugId = iDebugId
        mInstanceCounter += 1
        pInstanceNumber = mInstanceCounter
    End Sub

    Public Sub New(ByVal iDebugId As String)
        Init(iDebugId)
    End Sub

    Protected Sub RemoveEventHandlers()
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' The order is hashtable, then handlers, then list. If the key is already present, nothing
    ''' changes and 0 is returned, the same value as a real add at position 0, so a caller that
    ''' needs to tell them apart compares Count, as SelVariables.Add1 does. Otherwise the result is
    ''' the new list position, which equals Count before the add.
    ''' </summary>
    Public Overridable Function Add(ByVal iEntry As ISelCollectionEntry) As Integer
        Dim iResult As Integer
        If CheckDuplicateKey(iEntry) Then
            pHashtable.Add(iEntry.Key, iEntry)
            AddHandlers(iEntry)
            iResult = List.Add(iEntry)
        End If
        Return iResult
    End Function

    Public Overridable Function Add(ByVal iEntry As ISelCollectionEntry, ByVal iWithDuplicates As Boolean) As Integer
        Dim iResult As Integer
        ' With iWithDuplicates set, a key already present yields the index of the entry holding
        ' it: keys A, B plus a new entry keyed B gives 1. Without it the call falls through to
        ' Add, which skips the entry and returns 0.
        If iWithDuplicates AndAlso Contains(iEntry.Key) Then
            iResult = IndexOf(iEntry.Key)
        Else
            iResult = Add(iEntry)
        End If
        Return iResult
    End Function

    Public Overridable Sub AddRange(ByVal iEntries As SelCollectionBase, ByVal iWithDuplicates As Boolean)
        Dim cEntry As ISelCollectionEntry
        ' Entries are shared, not copied, so the same objects then sit in both collections and
        ' each collection handles their events.
        For Each cEntry In iEntries
            Add(cEntry, iWithDuplicates)
        Next
    End Sub

    Public Overridable Sub AddRange(ByVal iEntries As SelCollectionBase)
        AddRange(iEntries, False)
    End Sub

    Public Sub CopyTo(ByVal cArray As Array, ByVal iIndex As Integer)
        List.CopyTo(cArray, iIndex)
    End Sub

    Public Overridable Function Contains(ByVal iEntry As ISelCollectionEntry) As Boolean
        Return pHashtable.ContainsKey(iEntry.Key)
    End Function

    Public Function Contains(ByVal iKey As String) As Boolean
        Return pHashtable.ContainsKey(iKey)
    End Function

    ''' <summary>
    ''' The getter searches the list by reference. Setting moves the entry: it is taken out, then
    ''' reinserted at Value, or appended when Value is past the shortened list. Example: in [A, B,
    ''' C], setting A to 5 gives [B, C, A], and setting C to 0 gives [C, A, B]. An entry not in the
    ''' list, or already at Value, is left alone. The hashtable needs no update, because it maps
    ''' keys to entries rather than to positions.
    ''' </summary>
    Default Public Property IndexOf(ByVal iEntry As ISelCollectionEntry) As Integer
        Get
            Return List.IndexOf(iEntry)
        End Get
        Set(ByVal Value As Integer)
            Dim iOldIndex As Integer = List.IndexOf(iEntry)
            If iOldIndex <> Value AndAlso iOldIndex >= 0 Then
                List.RemoveAt(iOldIndex)
                If Value >= List.Count Then
                    List.Add(iEntry)
                Else
                    List.Insert(Value, iEntry)
                End If
            End If
        End Set
    End Property

    Default Public ReadOnly Property IndexOf(ByVal iKey As String) As Integer
        Get
            ' A key not in the hashtable gives Nothing, which no add path can place in the list,
            ' so the result is -1.
            Return IndexOf(CType(pHashtable(iKey), ISelCollectionEntry))
        End Get
    End Property

    Public Overridable Sub Insert(ByVal iIndex As Integer, ByVal iEntry As ISelCollectionEntry)
        ' CheckListCount lets iIndex equal Count, which appends. A duplicate key skips the insert
        ' without an error, whereas an index past Count throws.
        If CheckDuplicateKey(iEntry) AndAlso CheckListCount(iIndex) Then
            pHashtable.Add(iEntry.Key, iEntry)
            List.Insert(iIndex, iEntry)
            AddHandlers(iEntry)
        End If
    End Sub

    Public Overridable Property Item(ByVal iIndex As Integer) As ISelCollectionEntry
        Get
            Return CType(List(iIndex), ISelCollectionEntry)
        End Get
        Set(ByVal iValue As ISelCollectionEntry)
            ' The old key is removed before the new one is added, so a replacement with the
            ' same key works. A key held by another entry throws before anything is changed.
            If CheckListCount(iIndex) Then
                Dim cOldEntry As ISelCollectionEntry = CType(List(iIndex), ISelCollectionEntry)
                ' Setting the same instance again does nothing; CheckExistingKey throws if the
                ' entry at iIndex is no longer stored under its key.
                If iValue IsNot cOldEntry AndAlso CheckExistingKey(cOldEntry) Then
                    If pHashtable.Contains(iValue.Key) AndAlso pHashtable(iValue.Key) IsNot cOldEntry Then
                        Throw New ArgumentException("Key " & iValue.Key & " is already contained in the collection", "iValue.Key")
                    End If
                    RemoveHandlers(cOldEntry)
                    pHashtable.Remove(cOldEntry.Key)
                    pHashtable.Add(iValue.Key, iValue)
                    List(iIndex) = iValue
                    AddHandlers(iValue)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an unknown key rather than throwing.
    ''' </summary>
    Public Overridable Property Item(ByVal iKey As String) As ISelCollectionEntry
        Get
            Dim cEntry As ISelCollectionEntry = Nothing
            If pHashtable.Contains(iKey) Then
                cEntry = CType(pHashtable(iKey), ISelCollectionEntry)
            End If
            Return cEntry
        End Get
        Set(ByVal iValue As ISelCollectionEntry)
            Dim cOldEntry As ISelCollectionEntry = Nothing
            If pHashtable.Contains(iKey) Then
                cOldEntry = CType(pHashtable(iKey), ISelCollectionEntry)
            End If
            ' The replacement goes through the index setter, so it keeps the old entry's position
            ' and gets the same key checks.
            If iValue IsNot cOldEntry Then
                Item(List.IndexOf(cOldEntry)) = iValue
            End If
        End Set
    End Property

    Public Sub Remove(ByVal iIndex As Integer)
        ' Handlers are removed before the entry leaves both stores, so later KeyChanged or
        ' IsDisposing events from it no longer reach this collection.
        If CheckListCount(iIndex) Then
            Dim cEntry As ISelCollectionEntry = CType(List(iIndex), ISelCollectionEntry)
            If CheckExistingKey(cEntry) Then
                RemoveHandlers(cEntry)
                pHashtable.Remove(cEntry.Key)
                List.RemoveAt(iIndex)
            End If
        End If
    End Sub

    Public Sub Remove(ByVal iKey As String)
        ' Looks the entry up by key and removes it by reference; the key must be present.
        Remove(CType(pHashtable(iKey), ISelCollectionEntry))
    End Sub

    Public Overridable Sub Remove(ByVal iEntry As ISelCollectionEntry)
        If CheckExistingKey(iEntry) Then
            RemoveHandlers(iEntry)
            pHashtable.Remove(iEntry.Key)
            List.Remove(iEntry)
        End If
    End Sub

    ''' <summary>
    ''' Being Shadows, this runs only when called through this class or a subclass. A call through a
    ''' CollectionBase or IList reference reaches the inherited Clear, which leaves the hashtable
    ''' and the subscriptions as they were.
    ''' </summary>
    Public Shadows Sub Clear()
        Dim cEntry As ISelCollectionEntry
        For Each cEntry In List
            RemoveHandlers(cEntry)
        Next
        pHashtable.Clear()
        List.Clear()
    End Sub

#End Region

#Region "Event handlers"

    ''' <summary>
    ''' Re-keys the hashtable when an entry's key changes. If the old key is not found, the entry is
    ''' not tracked here and the event is ignored. Hashtable.Add throws if NewKey is already mapped.
    ''' </summary>
    Private Sub KeyChangedHandler(ByVal iSender As ISelCollectionEntry, ByVal iEventArgs As SelKeyChangedEventArgs)
        If pHashtable.ContainsKey(iEventArgs.OldKey) Then
            pHashtable.Remove(iEventArgs.OldKey)
            pHashtable.Add(iEventArgs.NewKey, iSender)
        End If
    End Sub

    Private Sub IsDisposingHandler(ByVal iSender As ISelCollectionEntry, ByVal iEventArgs As EventArgs)
        ' An entry being disposed removes itself, and that removal also unsubscribes both
        ' handlers.
        Remove(iSender)
    End Sub

#End Region

#Region "Helper methods"

    Private Sub AddHandlers(ByVal iEntry As ISelCollectionEntry)
        AddHandler iEntry.KeyChanged, AddressOf KeyChangedHandler
        AddHandler iEntry.IsDisposing, AddressOf IsDisposingHandler
    End Sub

    Private Sub RemoveHandlers(ByVal iEntry As ISelCollectionEntry)
        RemoveHandler iEntry.KeyChanged, AddressOf KeyChangedHandler
        RemoveHandler iEntry.IsDisposing, AddressOf IsDisposingHandler
    End Sub

    ''' <summary>
    ''' Either throws ArgumentException or returns True, so the If statements calling it skip their
    ''' work only by way of the exception.
    ''' </summary>
    Private Function CheckExistingKey(ByVal iEntry As ISelCollectionEntry) As Boolean
        If Not pHashtable.Contains(iEntry.Key) Then
            Throw New ArgumentException("Key " & iEntry.Key & " is not contained in the collection", "iEntry.Key")
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the key is free, meaning the entry may be added.
    ''' </summary>
    Private Function CheckDuplicateKey(ByVal iEntry As ISelCollectionEntry) As Boolean
        Dim bResult As Boolean
        If pHashtable.Contains(iEntry.Key) Then
            bResult = False
        Else
            bResult = True
        End If
        Return bResult
    End Function

    Private Function CheckListCount(ByVal iIndex As Integer) As Boolean
        ' Only an index above Count throws; Count itself passes, so Insert can append.
        If List.Count < iIndex Then
            Throw New ArgumentOutOfRangeException("iIndex", "Index " & iIndex.ToString() & " is too big for collection, current count is " & List.Count.ToString())
        End If
        Return True
    End Function

    Private Sub CheckSanity()
        Dim cEntry As ISelCollectionEntry
        For Each cEntry In List
        Next
        Dim cEnumerator As IDictionaryEnumerator = pHashtable.GetEnumerator()
        While cEnumerator.MoveNext()
            Dim cDictEntry As DictionaryEntry = CType(cEnumerator.Current, DictionaryEntry)
        End While
    End Sub

#End Region

#Region "IDisposable and ICloneable"

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Clear unsubscribes from every entry, so after disposal no entry still holds delegates
    ''' pointing back to this collection.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            Clear()
        End If
    End Sub

    ''' <summary>
    ''' MemberwiseClone is shallow, so the clone then gets a hashtable and a list of its own
    ''' holding the same entries, and handles their events itself, as after AddRange.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements ICloneable.Clone
        Dim cClone As SelCollectionBase = CType(Me.MemberwiseClone(), SelCollectionBase)
        cClone.RemoveEventHandlers()
        cClone.pHashtable = CType(pHashtable.Clone(), Hashtable)
        ' CollectionBase keeps its list in a private field that only its constructor sets.
        For Each lField As Reflection.FieldInfo In GetType(CollectionBase).GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' The field is found by its type because its name is private. The new ArrayList holds
            ' the same entries in the same order, giving the clone a list that is independent of
            ' this one.
            If lField.FieldType Is GetType(ArrayList) Then lField.SetValue(cClone, New ArrayList(InnerList))
        Next
        ' From here on, each entry raises its events to both collections, and each handler updates
        ' only its own hashtable.
        For Each cEntry As ISelCollectionEntry In InnerList
            cClone.AddHandlers(cEntry)
        Next
        Return cClone
    End Function

#End Region

End Class
