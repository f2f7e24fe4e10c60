Imports System.Collections.Generic
''' <exclude />
Public Class SelSelectedValues
    Inherits SelCollectionBase
    Implements ISelFullSelectedValues

#Region "Constructors"

    ''' <exclude />
    Public Sub New(Optional ByVal iDebugId As String = "dummy")
        MyBase.New(iDebugId)

    End Sub

#End Region

#Region "overloads"

    ''' <exclude />
    Public Shadows Function Add(ByVal iValue As SelSelectedValue) As Integer

        ' The typed overloads shadow the base members and forward to them as ISelCollectionEntry,
        ' so key handling stays in SelCollectionBase.
        Return MyBase.Add(DirectCast(iValue, ISelCollectionEntry))
    End Function

    ''' <exclude />
    Public Shadows Sub Remove(ByVal iValue As SelSelectedValue)

        MyBase.Remove(DirectCast(iValue, ISelCollectionEntry))
    End Sub

    ''' <exclude />
    Public Overloads Function Contains(ByVal iValue As SelSelectedValue) As Boolean

        Return MyBase.Contains(DirectCast(iValue, ISelCollectionEntry))
    End Function

    ''' <exclude />
    Public Shadows Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelSelectedValue)

        MyBase.Insert(iIndex, iValue)
    End Sub

    ''' <exclude />
    Default Public Shadows Property Item(ByVal iIndex As Integer) As SelSelectedValue
        Get
            Return DirectCast(MyBase.Item(iIndex), SelSelectedValue)
        End Get
        Set(ByVal iValue As SelSelectedValue)

            MyBase.Item(iIndex) = iValue
        End Set
    End Property

    ''' <exclude />
    Default Public Shadows Property Item(ByVal iKey As String) As SelSelectedValue
        Get
            Return DirectCast(MyBase.Item(iKey), SelSelectedValue)
        End Get
        Set(ByVal iValue As SelSelectedValue)

            MyBase.Item(iKey) = iValue
        End Set
    End Property

    Public Shadows ReadOnly Property IndexOf(ByVal iValue As SelSelectedValue) As Integer
        Get
            Return MyBase.Item(iValue)
        End Get
    End Property

#End Region

#Region "ISelSelectedValue (overloads)"

    ''' <exclude />
    Public Shadows Function Add1(ByVal iSelectedValue As ISelFullSelectedValue) As Integer Implements ISelFullSelectedValues.Add

        ' DirectCast throws InvalidCastException for any ISelFullSelectedValue that is not a
        ' SelSelectedValue. The same holds for the interface Item setters.
        Return Add(DirectCast(iSelectedValue, SelSelectedValue))
    End Function

    ''' <exclude />
    Public Shadows Function Add(ByVal iTechName As String, ByVal iLongText As String) As Boolean

    End Function

    ''' <exclude />
    Public Shadows Function Contains1(ByVal iKey As String) As Boolean Implements ISelFullSelectedValues.Contains

        Return Contains(iKey)
    End Function

    ''' <exclude />
    Public Function CreateSelectedValue() As ISelFullSelectedValue Implements ISelFullSelectedValues.CreateSelectedValue

        ' The new value is not added to this collection; the caller must Add it.
        Return New SelSelectedValue
    End Function

    ''' <exclude />
    Private Property Item2(ByVal iIndex As Integer) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
        Get
            Return Item(iIndex)
        End Get
        Set(ByVal iValue As ISelFullSelectedValue)

            Item(iIndex) = DirectCast(iValue, SelSelectedValue)
        End Set
    End Property

    ''' <exclude />
    Private Property Item3(ByVal iKey As String) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
        Get
            Return Item(iKey)
        End Get
        Set(ByVal iValue As ISelFullSelectedValue)

            Item(iKey) = DirectCast(iValue, SelSelectedValue)
        End Set
    End Property

    ''' <exclude />
    Public Shadows Sub Clear() Implements ISelFullSelectedValues.Clear

        MyBase.Clear()
    End Sub

    ''' <exclude />
    Public Overloads Function Equals(ByVal iSelectedValues As ISelFullSelectedValues) As Boolean Implements ISelFullSelectedValues.Equals
        ' Order-independent comparison. The counts must match, and each entry of the argument must
        ' match at least one entry here. Matches are not paired off. iSelectedValues must not be
        ' Nothing, or Count throws.
        Dim blnFound As Boolean = False
        If iSelectedValues.Count = Count Then

            For Each iSelSelectedValue As ISelFullSelectedValue In iSelectedValues
                For i As Integer = 0 To Count - 1
                    ' The loop does not stop at the first match; it keeps scanning the remaining
                    ' entries.
                    If IsEqual(iSelSelectedValue, Item(i)) Then
                        blnFound = True
                    End If
                Next
                If Not blnFound Then
                    Return False
                Else
                    ' Reset so the next argument entry starts unmatched.
                    blnFound = False
                End If
            Next
        Else
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Equal means the same HierName, ValueLowInt, ValueSign and ValueOperator. Texts, external
    ''' values and flags are ignored.
    ''' </summary>
    Private Function IsEqual(ByVal iSelection1 As ISelFullSelectedValue, ByVal iSelection2 As ISelFullSelectedValue) As Boolean

        If iSelection1.HierName = iSelection2.HierName Then
            If iSelection1.ValueLowInt <> iSelection2.ValueLowInt Then Return False
            If iSelection1.ValueSign <> iSelection2.ValueSign Then Return False
            If iSelection1.ValueOperator <> iSelection2.ValueOperator Then Return False
            ' A Nothing high value on either side matches any high value. For example, low "100"
            ' with high Nothing equals low "100" with high "200".
            If iSelection1.ValueHighInt IsNot Nothing AndAlso iSelection2.ValueHighInt IsNot Nothing _
               AndAlso iSelection1.ValueHighInt <> iSelection2.ValueHighInt Then Return False
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
