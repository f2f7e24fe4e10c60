''' <summary>
''' Describes one selectable attribute: its technical name, the texts it inherits from ISelTexts,
''' and flags for value entry, value help, exclusion and visibility. Presentation is kept twice, as
''' PresentationType and UserSetPresentationType, and allowed operators are queried per presentation
''' format.
''' </summary>
Public Interface ISelAttribute
    Inherits ISelTexts

    ReadOnly Property TechName As String
    Property AllowValues As Boolean
    Property AllowValueHelp As Boolean
    Property MetaDataLoaded As Boolean
    Property PresentationType As SELTPresentation
    Property UserSetPresentationType As SELTPresentation
    Property TextType As SELTTextType
    ReadOnly Property AllowedTextTypes As SelAllowedTextTypes
    Function GetAllowedOperators(ByVal iFormat As SELTPresFormat) As SelAllowedOperators
    Function SupportsSelectionOperators(ByVal iFormat As SELTPresFormat) As Boolean
    ReadOnly Property AllowedSelectionFormats As ICollection
    Property AllowExcludeOption As Boolean
    Property Visible As Boolean
    Property Position As Integer
    Property Role As String
End Interface
