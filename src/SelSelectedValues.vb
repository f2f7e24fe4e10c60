Imports com.sap.bi.et.selector.xbase

''' <summary>
''' Collection of the filter values a user picked, with typed wrappers over SelCollectionBase.
''' </summary>
Public Class SelSelectedValues
  Inherits SelCollectionBase
  Implements ISelFullSelectedValues

#Region "Konstruktors / Destructor"

  Public Sub New(Optional ByVal iDebugId As String = "dummy")
    MyBase.New(iDebugId)
  End Sub

#End Region

#Region "Selection collection implementation"

  ''' <summary><para>Adds the currently used SelectedValue object to the 
  ''' SelectedValues object.</para><para>Before giving back the SelectedValue object to the user 
  ''' for filling, the SelectedValue object first must be retrieved by using the 
  ''' SelectedValues.Add method. The returned SelectedValue object must be 
  ''' filled and returned to the SelectedValues object by calling this Add method again. 
  ''' Only, after this completes, the SelectedValue object has really been retrieved from and given
  '''  back to the SelectedValues object.</para></summary>
  ''' <param name="iValue">The currently used SelectedValue object which must be returned to the SelectedValues objct.</param>
  Public Overloads Function Add(ByVal iValue As SelSelectedValue) As Integer
    Return MyBase.Add(iValue)
  End Function

  Public Overloads Sub Remove(ByVal iValue As SelSelectedValue)
    MyBase.Remove(iValue)
  End Sub

  ''' <summary>Returns if the currently used SelectedValue object has already been added to the SelectValues object.</summary>
  ''' <param name="iValue">SelectedValue object to be checked.</param>
  ''' <returns>True if the SelectedValue object has been added to the SelectValues object.</returns>
  Public Overloads Function Contains(ByVal iValue As SelSelectedValue) As Boolean
    Return MyBase.Contains(iValue)
  End Function

  Public Overloads Sub Insert(ByVal iIndex As Integer, ByVal iValue As SelSelectedValue)
    MyBase.Insert(iIndex, iValue)
  End Sub

  Public Overloads Default Property Item(ByVal iIndex As Integer) As SelSelectedValue
    Get
      Return CType(MyBase.Item(iIndex), SelSelectedValue)
    End Get
    Set(ByVal Value As SelSelectedValue)
      MyBase.Item(iIndex) = Value
    End Set
  End Property

  Public Overloads Default Property Item(ByVal iKey As String) As SelSelectedValue
    Get
      Return CType(MyBase.Item(iKey), SelSelectedValue)
    End Get
    Set(ByVal Value As SelSelectedValue)
      MyBase.Item(iKey) = Value
    End Set
  End Property
  ''' <summary>Returns the Index of the SelectedValue object in the SelectedValues object.</summary>
  Public Overloads ReadOnly Property IndexOf(ByVal iValue As SelSelectedValue) As Integer
    Get
      Return MyBase.IndexOf(iValue)
    End Get
  End Property

#End Region

#Region "ISelFullSelection collection implementation"

  Public Overloads Function Add(ByVal iSelectedValue As ISelFullSelectedValue) As Integer Implements ISelFullSelectedValues.Add
    ' Entries added through the interface must be SelSelectedValue instances; any other type
    ' throws InvalidCastException.
    Return Add(CType(iSelectedValue, SelSelectedValue))
  End Function

  Overloads Function Add(ByVal iTechName As String, ByVal iLongText As String) As Boolean Implements ISelFullSelectedValues.Add
    Dim lValue As New SelSelectedValue
    Dim lCount As Integer = Count
    With lValue
      .ValueLowExt = iTechName
      .ValueLowExtNC = iTechName
      .ValueLowInt = iTechName
      .ValueLowIntNC = iTechName
      .ValueLowText = iLongText
      .ValueOperator = SELConvert.ToAbap(SELTOperatorType.Equal)
      .ValueSign = SELConvert.ToAbap(SELTSignType.Including)
      .LowFlag = SELTLowHighFlag.Value
    End With
    Add(lValue)
    Return Count > lCount
  End Function

  Public Overloads Function Contains(ByVal iKey As String) As Boolean Implements ISelFullSelectedValues.Contains
    Return MyBase.Contains(iKey)
  End Function

  Public Function CreateSelectedValue() As ISelFullSelectedValue Implements ISelFullSelectedValues.CreateSelectedValue
    ' The new value is returned unattached and is not added to this collection.
    Return New SelSelectedValue
  End Function

  Private Property ISelFullSelectedValues_Item(ByVal iIndex As Integer) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
    Get
      Return Me(iIndex)
    End Get
    Set(ByVal Value As ISelFullSelectedValue)
      Me(iIndex) = CType(Value, SelSelectedValue)
    End Set
  End Property

  Private Property ISelFullSelectedValues_Item(ByVal iKey As String) As ISelFullSelectedValue Implements ISelFullSelectedValues.Item
    Get
      Return Me(iKey)
    End Get
    Set(ByVal Value As ISelFullSelectedValue)
      Me(iKey) = CType(Value, SelSelectedValue)
    End Set
  End Property

  Public Overloads Sub Clear() Implements ISelFullSelectedValues.Clear
    MyBase.Clear()
  End Sub

  ''' <summary>
  ''' The comparison ignores order. Counts must match, and every entry of the other set must match
  ''' at least one entry here. Entries are not paired one-to-one, so two sets such as {A, A, B} and
  ''' {A, B, B} compare equal.
  ''' </summary>
  Public Overloads Function Equals(ByVal iSelectedValues As ISelFullSelectedValues) As Boolean Implements ISelFullSelectedValues.Equals
    Dim lSelectionsEqual As Boolean = False
    Dim i As Integer
    Dim lSelection As ISelFullSelectedValue
    If iSelectedValues.Count = Me.Count Then
      For Each lSelection In iSelectedValues
        For i = 0 To Me.Count - 1
          If IsEqual(lSelection, Me(i)) Then
            lSelectionsEqual = True
          End If
        Next
        If lSelectionsEqual Then
          ' The flag is reset before the next outer entry is checked.
          lSelectionsEqual = False
        Else
          Return False
        End If
      Next
    Else
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Entries match when the hierarchy name, the internal low value, the sign and the operator are
  ''' equal. Internal high values are compared only when both are non-Nothing. VB string comparison
  ''' treats Nothing and empty as equal.
  ''' </summary>
  Private Function IsEqual(ByVal iSelection1 As ISelFullSelectedValue, ByVal iSelection2 As ISelFullSelectedValue) As Boolean
    If iSelection1.HierName = iSelection2.HierName Then
      If iSelection1.ValueLowInt <> iSelection2.ValueLowInt Then
        Return False
      ElseIf iSelection1.ValueSign <> iSelection2.ValueSign Then
        Return False
      ElseIf iSelection1.ValueOperator <> iSelection2.ValueOperator Then
        Return False
      ElseIf iSelection1.ValueHighInt IsNot Nothing AndAlso iSelection2.ValueHighInt IsNot Nothing _
          AndAlso iSelection1.ValueHighInt <> iSelection2.ValueHighInt Then
        Return False
      Else
        Return True
      End If
    End If
    Return False
  End Function

#End Region

End Class
