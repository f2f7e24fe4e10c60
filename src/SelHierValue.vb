' Represents one hierarchy node as a selection value, keyed by its technical name. The technical
' name is also the internal value, the non-converted internal value and the non-converted external
' value, so all of these read the same field. Long text and display text share one field, while
' medium and short texts live in a separate text object. Child nodes and the leaf flag are plain
' stored values, and the caller must keep them consistent.
Imports com.sap.bi.et.selector.xbase

Public Class SelHierValue
  Inherits SelCollectionEntryBase
  Implements ISelSelectionValue

#Region "Member variables"
  ''' <summary>Name of the hierarchy node (Technical name of dimension member).</summary>
  Private pTechName As String
  ''' <summary>Display text of hierarchy node (Descriptive name of dimension member).</summary>
  Private pDisplayText As String
  ''' <summary>
  ''' Created with the instance, so MediumText and ShortText never meet a missing text object. Its
  ''' long text is not used, because LongText writes to pDisplayText instead.
  ''' </summary>
  Private pTexts As New SelTextObject
  Private pNodeIObjName As String
  ''' <summary>
  ''' Stays Nothing until Children is assigned, because no constructor creates it. Code walking the
  ''' tree must check for Nothing, since nothing ties this field to IsLeafNode.
  ''' </summary>
  Private pChildren As ISelSelectionValues
  Private pIsLeafNode As Boolean
#End Region

#Region "Construction / Destruction"
  Public Sub New()

  End Sub
#End Region

#Region "Public properties"
  ''' <summary>Name of the hierarchy node (Technical name of dimension member).</summary>
  Public Overloads Property TechName() As String Implements ISelSelectionValue.TechName
    Get
      Return pTechName
    End Get
    Set(ByVal Value As String)
      pTechName = Value
    End Set
  End Property

  ''' <summary>Display text of hierarchy node (Descriptive name of dimension member).</summary>
  Public Overloads ReadOnly Property DisplayText() As String Implements ISelTexts.DisplayText
    Get
      Return pDisplayText
    End Get
  End Property

  ''' <summary>Sets the display text of the hierarchy node.</summary>
  Friend WriteOnly Property Text() As String
    Set(ByVal Value As String)
      ' The setter is Friend only; outside this assembly LongText sets the same text.
      pDisplayText = Value
    End Set
  End Property
#End Region

#Region "ISelHierSelNode implementation"
  ''' <summary>
  ''' Both internal values come from _Key, so they always equal TechName. For example, a node with
  ''' TechName "1000" reports "1000" for InternalValue and for InternalValueNC.
  ''' </summary>
  Public ReadOnly Property InternalValue() As String Implements ISelSelectionValue.InternalValue
    Get
      Return _Key
    End Get
  End Property


  Public ReadOnly Property InternalValueNC() As String Implements ISelSelectionValue.InternalValueNC
    Get
      Return _Key
    End Get
  End Property


  ''' <summary>
  ''' Same value as the internal ones, so the external and internal forms of a node never differ
  ''' here.
  ''' </summary>
  Public ReadOnly Property ExternalValueNC() As String Implements ISelSelectionValue.ExternalValueNC
    Get
      Return TechName
    End Get
  End Property


  Public Function AttributeKey(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeKey
  End Function


  Public Function AttributeText(ByVal iAttributeName As String) As String Implements ISelSelectionValue.AttributeText
  End Function


  Public Property Children() As ISelSelectionValues Implements ISelSelectionValue.Children
    Get
      Return pChildren
    End Get
    Set(ByVal Value As ISelSelectionValues)
      pChildren = Value
    End Set
  End Property


  Public Property NodeIObjName() As String Implements ISelSelectionValue.NodeIObjName
    Get
      Return pNodeIObjName
    End Get
    Set(ByVal Value As String)
      pNodeIObjName = Value
    End Set
  End Property


  ''' <summary>
  ''' Reads and writes the same field as DisplayText and Text, so DisplayText returns whatever was
  ''' last written through any of them.
  ''' </summary>
  Public Property LongText() As String Implements ISelSelectionValue.LongText
    Get
      Return pDisplayText
    End Get
    Set(ByVal Value As String)
      pDisplayText = Value
    End Set
  End Property


  ''' <summary>
  ''' Medium and short texts are kept in pTexts, apart from the long text, so changing them does not
  ''' affect DisplayText.
  ''' </summary>
  Public Property MediumText() As String Implements ISelSelectionValue.MediumText
    Get
      Return pTexts.MediumText
    End Get
    Set(ByVal Value As String)
      pTexts.MediumText = Value
    End Set
  End Property


  Public Property ShortText() As String Implements ISelSelectionValue.ShortText
    Get
      Return pTexts.ShortText
    End Get
    Set(ByVal Value As String)
      pTexts.ShortText = Value
    End Set
  End Property


  Public Property IsLeafNode() As Boolean Implements ISelSelectionValue.IsLeafNode
    Get
      Return pIsLeafNode
    End Get
    Set(ByVal Value As Boolean)
      pIsLeafNode = Value
    End Set
  End Property
#End Region

#Region "Key implementation"
  ''' <summary>
  ''' Read from TechName on every access rather than stored, so assigning TechName after the node is
  ''' placed in a keyed collection changes the key this object reports.
  ''' </summary>
  Protected Overrides ReadOnly Property _Key() As String
    Get
      Return pTechName
    End Get
  End Property
#End Region

End Class
