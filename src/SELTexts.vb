' Supplies the localized user-interface strings for the selector dialogs. Every shared read-only
' property calls BExTextPool.BWTextReport with the text group "RSR_NET_SELECTOR_TEXT", a
' three-digit id string and an English text, and returns whatever that call gives back. The two
' shared functions, SearchConditionNotValid and InvalidReadMode, handle messages that take
' parameters: they build a longer English text when enough parameters arrive and forward the
' parameter array to the same call. The class holds no state and caches nothing, so every read
' performs a fresh lookup, members can be read in any order, and nothing has to be initialized
' first.
Imports com.sap.bi.et.Communication

'''<summary>
''' This class contains the list of text constants for Selector Localization
'''</summary>
Public NotInheritable Class SELTexts

    ''' <summary>
    ''' Ids 101 to 155 form the first block of the group. The id string, not the property name,
    ''' selects the entry, so each id must stay unique within "RSR_NET_SELECTOR_TEXT". Giving a
    ''' second property an id already used here would make both properties return the same text.
    ''' Renaming a property leaves its lookup unchanged, while editing the id changes which entry it
    ''' reads.
    ''' </summary>
    Public Shared ReadOnly Property Show As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "101", "Show")
        End Get
    End Property

    ''' <summary>
    ''' Find (102) and FindToolTip (516) share the English text "Find" but use different ids. They
    ''' are looked up independently, so changing one never affects the other.
    ''' </summary>
    Public Shared ReadOnly Property Find As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "102", "Find")
        End Get
    End Property

    Public Shared ReadOnly Property Hierarchy As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "103", "Hierarchy")
        End Get
    End Property

    ''' <summary>
    ''' The brackets escape the Visual Basic keyword Date so that it can be used as a property name.
    ''' The same escaping is used for Operator, Select and Default further down.
    ''' </summary>
    Public Shared ReadOnly Property [Date] As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "104", "Date")
        End Get
    End Property

    Public Shared ReadOnly Property UseVariableHierarchy As String
        Get
            ' This is one of the longer labels in the first block. The property name is shorter
            ' than the English text, so search by id or by text rather than by name when locating
            ' where a label comes from.
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "105", "Use Variable Hierarchy for Selection")
        End Get
    End Property

    Public Shared ReadOnly Property VariableHierarchy As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "106", "Variable Hierarchy")
        End Get
    End Property

    ''' <summary>
    ''' Ids 105 to 109 belong together by name: variable hierarchy, time-dependent structure and the
    ''' two key-date choices. Each one is still a separate lookup with no link between them in this
    ''' class.
    ''' </summary>
    Public Shared ReadOnly Property TimeDepHierStructure As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "107", "Time-Dependent Hierarchy Structure")
        End Get
    End Property

    Public Shared ReadOnly Property KeyDate As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "108", "Key Date of Query")
        End Get
    End Property

    Public Shared ReadOnly Property OtherDate As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "109", "Other Key Date")
        End Get
    End Property

    Public Shared ReadOnly Property SelectionType As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "110", "Selection Type")
        End Get
    End Property

    Public Shared ReadOnly Property Name As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "111", "Name")
        End Get
    End Property

    Public Shared ReadOnly Property Version As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "112", "Version")
        End Get
    End Property

    ''' <summary>
    ''' The id jumps from 112 to 114 here, and later from 119 to 121 and from 305 to 308. Ids are
    ''' therefore not contiguous, so a new entry cannot be numbered by counting properties; it needs
    ''' an id known to be free in the group.
    ''' </summary>
    Public Shared ReadOnly Property Variable As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "114", "Variable")
        End Get
    End Property

    ''' <summary>
    ''' HierVersionDependent (115) and HierTimeDependent (116) are full sentences rather than short
    ''' labels, which matters if the surrounding layout has little room.
    ''' </summary>
    Public Shared ReadOnly Property HierVersionDependent As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "115", "Hierarchy is version dependent")
        End Get
    End Property

    Public Shared ReadOnly Property HierTimeDependent As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "116", "Hierarchy is time dependent")
        End Get
    End Property

    Public Shared ReadOnly Property Options As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "117", "Options")
        End Get
    End Property

    ''' <summary>
    ''' The property name MaximumNumber and its English text "Maximum values displayed" differ in
    ''' wording. The similar NoOfDisplayedValues at id 151 is a separate entry with its own id.
    ''' </summary>
    Public Shared ReadOnly Property MaximumNumber As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "118", "Maximum values displayed")
        End Get
    End Property

    Public Shared ReadOnly Property RetrieveValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "119", "Retrieve Values")
        End Get
    End Property

    ''' <summary>
    ''' Ids 119 and 121 sit on either side of an unused 120 in this class. AuthorizedValuesOnly
    ''' (121) and ShowOnlyAuthorizedValues (801) carry different English wording under different
    ''' ids.
    ''' </summary>
    Public Shared ReadOnly Property AuthorizedValuesOnly As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "121", "Only Values with Authorization")
        End Get
    End Property

    Public Shared ReadOnly Property AddToSelection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "122", "Add to Selection")
        End Get
    End Property

    ''' <summary>
    ''' FavoriteSelections (123) and RecentSelections (124) are one pair. Favourites (602) and
    ''' History (601) are a second, separately looked-up pair with shorter English texts.
    ''' </summary>
    Public Shared ReadOnly Property FavoriteSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "123", "Favorite Selections")
        End Get
    End Property

    Public Shared ReadOnly Property RecentSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "124", "Recent Selections")
        End Get
    End Property

    Public Shared ReadOnly Property ChangeOrder As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "125", "Change Order")
        End Get
    End Property

    Public Shared ReadOnly Property HierarchyNode As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "126", "Hierarchy Node")
        End Get
    End Property

    Public Shared ReadOnly Property ParentNode As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "127", "Parent Node")
        End Get
    End Property

    ''' <summary>
    ''' Ids 128 to 130 are three parallel "Select Hierarchy ..." labels. Keeping them on consecutive
    ''' ids has no effect on the lookup; it only keeps related entries easy to find.
    ''' </summary>
    Public Shared ReadOnly Property SelectHierarchy As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "128", "Select Hierarchy")
        End Get
    End Property

    Public Shared ReadOnly Property SelectHierarchyVersion As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "129", "Select Hierarchy Version")
        End Get
    End Property

    Public Shared ReadOnly Property SelectHierarchyDate As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "130", "Select Hierarchy Date")
        End Get
    End Property

    ''' <summary>
    ''' Ids 131 to 137 alternate between a hierarchy attribute and its variables: name and
    ''' variables, version and version variables, default date, date and date variables.
    ''' </summary>
    Public Shared ReadOnly Property HierarchyName As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "131", "Hierarchy Name")
        End Get
    End Property

    Public Shared ReadOnly Property HierarchyVariables As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "132", "Hierarchy Variables")
        End Get
    End Property

    Public Shared ReadOnly Property HierVersion As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "133", "Hierarchy Version")
        End Get
    End Property

    Public Shared ReadOnly Property HierVersionVariables As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "134", "Version Variables")
        End Get
    End Property

    Public Shared ReadOnly Property HierDefaultDate As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "135", "Default Date from the Query")
        End Get
    End Property

    Public Shared ReadOnly Property HierDate As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "136", "Hierarchy Date")
        End Get
    End Property

    Public Shared ReadOnly Property HierDateVariables As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "137", "Date Variables")
        End Get
    End Property

    ''' <summary>
    ''' "Temp Hier Join" is abbreviated in its English text, unlike the surrounding entries.
    ''' </summary>
    Public Shared ReadOnly Property HierTemporaryJoin As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "138", "Temp Hier Join")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayValuesAs As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "139", "Display Values As")
        End Get
    End Property

    Public Shared ReadOnly Property Custom As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "140", "Custom")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayAs As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "141", "Display As")
        End Get
    End Property

    ''' <summary>
    ''' The English text is "Always Use These Settings" although the property is named UseSettings.
    ''' A wording change belongs in the third argument, not in the name.
    ''' </summary>
    Public Shared ReadOnly Property UseSettings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "142", "Always Use These Settings")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayAttributes As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "143", "Display Attributes")
        End Get
    End Property

    ''' <summary>
    ''' Text (144), TextType (628) and TextDisplay (633) all carry the English text "Text" under
    ''' three different ids. Each lookup is independent, so merging them onto one id would force the
    ''' same wording everywhere they appear, even where a translation needs to differ.
    ''' </summary>
    Public Shared ReadOnly Property Text As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "144", "Text")
        End Get
    End Property

    Public Shared ReadOnly Property NoAttributes As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "145", "No Attributes")
        End Get
    End Property

    ''' <summary>
    ''' SaveAsNewFavorite (146) and OverwriteFavorite (147) name two alternatives. The message
    ''' FavoriteExists (731) refers to the same choice with its own text.
    ''' </summary>
    Public Shared ReadOnly Property SaveAsNewFavorite As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "146", "Save as New Favorite Selection")
        End Get
    End Property

    Public Shared ReadOnly Property OverwriteFavorite As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "147", "Overwrite Existing Favorite Selection")
        End Get
    End Property

    Public Shared ReadOnly Property VariableName As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "148", "Variable Name")
        End Get
    End Property

    Public Shared ReadOnly Property VariableDescription As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "149", "Variable Description")
        End Get
    End Property

    ''' <summary>
    ''' VariableOffset (150) is the label "Variable Offset Value". The action texts
    ''' SetVariableOffsetToolTip (530) and SetVariableOffset (807) both read "Set Offset for
    ''' Variable" under separate ids.
    ''' </summary>
    Public Shared ReadOnly Property VariableOffset As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "150", "Variable Offset Value")
        End Get
    End Property

    Public Shared ReadOnly Property NoOfDisplayedValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "151", "No. of Displayed Values")
        End Get
    End Property

    Public Shared ReadOnly Property AllValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "152", "All Values")
        End Get
    End Property

    Public Shared ReadOnly Property ReadModeSetting As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "153", "Read Mode Setting")
        End Get
    End Property

    Public Shared ReadOnly Property DirectInput As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "154", "Direct Input")
        End Get
    End Property

    ''' <summary>
    ''' TextTypeLabel (155) returns "Text Type", while TextType (628) returns just "Text". The
    ''' similar names lead to different entries.
    ''' </summary>
    Public Shared ReadOnly Property TextTypeLabel As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "155", "Text Type")
        End Get
    End Property

    ''' <summary>
    ''' Ids 201 to 206 start a new block. The property is named Selection but its English text is
    ''' about chosen selections, so the name alone does not show the wording.
    ''' </summary>
    Public Shared ReadOnly Property Selection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "201", "Choosen Selections")
        End Get
    End Property

    Public Shared ReadOnly Property General As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "202", "General")
        End Get
    End Property

    Public Shared ReadOnly Property Attributes As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "203", "Attributes")
        End Get
    End Property

    ''' <summary>
    ''' GeneralDisplaySettings, ValueHelpSettings and ValueRestrictionSettings (204 to 206) have
    ''' English texts that drop the word "Settings" found in their names.
    ''' </summary>
    Public Shared ReadOnly Property GeneralDisplaySettings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "204", "General Display")
        End Get
    End Property

    Public Shared ReadOnly Property ValueHelpSettings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "205", "Value Help Dialog")
        End Get
    End Property

    Public Shared ReadOnly Property ValueRestrictionSettings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "206", "Value Restrictions")
        End Get
    End Property

    ''' <summary>
    ''' Ids 251 to 255 are the window titles. The English texts for 251 and 252 end in a trailing
    ''' space, which must be kept when editing them if anything is joined after the returned string.
    ''' </summary>
    Public Shared ReadOnly Property SelectorWindowTitle As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "251", "Select Values for ")
        End Get
    End Property

    ''' <summary>
    ''' Like 251, this English text ends in "for " with a trailing space. "Select Hierarchy for "
    ''' followed directly by a name yields "Select Hierarchy for Name" with a single separating
    ''' space.
    ''' </summary>
    Public Shared ReadOnly Property HierarchyWindowTitle As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "252", "Select Hierarchy for ")
        End Get
    End Property

    Public Shared ReadOnly Property SettingsWindowTitle As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "253", "User Settings")
        End Get
    End Property

    Public Shared ReadOnly Property SaveFavoritesWindowTitle As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "254", "Save Selection")
        End Get
    End Property

    Public Shared ReadOnly Property KeyFiguresWindowTitle As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "255", "Displayed Key Figures")
        End Get
    End Property

    ''' <summary>
    ''' Key (301), KeyType (625) and KeyDisplay (630) differ. The first two both return "Key" from
    ''' separate ids, and the third returns the bracketed pattern "[Key]".
    ''' </summary>
    Public Shared ReadOnly Property Key As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "301", "Key")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "302", "Display Text")
        End Get
    End Property

    ''' <summary>
    ''' The brackets let the keyword Operator serve as a member name. Ids 303 to 305 (Operator,
    ''' Sign, Value) are followed by 308, not 306.
    ''' </summary>
    Public Shared ReadOnly Property [Operator] As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "303", "Operator")
        End Get
    End Property

    Public Shared ReadOnly Property Sign As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "304", "Sign")
        End Get
    End Property

    Public Shared ReadOnly Property Value As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "305", "Value")
        End Get
    End Property

    Public Shared ReadOnly Property NodeIObjName As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "308", "Node InfoObject Name")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayedAttributes As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "309", "Displayed Attributes")
        End Get
    End Property

    Public Shared ReadOnly Property AllAttributes As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "310", "All Attributes")
        End Get
    End Property

    ''' <summary>
    ''' Ids 401 to 414 hold the button captions. Ok (401) and OkToolTip (505) both read "OK" in
    ''' English but are separate entries, so a caption and its tooltip can be translated
    ''' differently.
    ''' </summary>
    Public Shared ReadOnly Property Ok As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "401", "OK")
        End Get
    End Property

    Public Shared ReadOnly Property Cancel As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "402", "Cancel")
        End Get
    End Property

    ''' <summary>
    ''' The brackets escape the Select keyword. SelectToolTip (508) carries the same English word
    ''' under its own id.
    ''' </summary>
    Public Shared ReadOnly Property [Select] As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "403", "Select")
        End Get
    End Property

    Public Shared ReadOnly Property Help As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "404", "Help")
        End Get
    End Property

    Public Shared ReadOnly Property Simple As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "405", "Simple")
        End Get
    End Property

    Public Shared ReadOnly Property Advanced As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "406", "Advanced")
        End Get
    End Property

    Public Shared ReadOnly Property StartSearch As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "407", "Start Search")
        End Get
    End Property

    ''' <summary>
    ''' CancelSearch (408) returns "Cancel", the same English text as Cancel (402). The longer
    ''' "Cancel Search" belongs to CancelSearchToolTip (507), so the caption and the tooltip differ
    ''' in wording.
    ''' </summary>
    Public Shared ReadOnly Property CancelSearch As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "408", "Cancel")
        End Get
    End Property

    Public Shared ReadOnly Property Up As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "409", "Up")
        End Get
    End Property

    Public Shared ReadOnly Property Down As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "410", "Down")
        End Get
    End Property

    Public Shared ReadOnly Property SaveSettings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "411", "Save Settings")
        End Get
    End Property

    ''' <summary>
    ''' Less (412) and More (413) are a pair. Their English texts are single words, unlike the
    ''' fuller tooltips in the 500 block.
    ''' </summary>
    Public Shared ReadOnly Property Less As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "412", "Less")
        End Get
    End Property

    Public Shared ReadOnly Property More As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "413", "More")
        End Get
    End Property

    ''' <summary>
    ''' The property is named TodaysText but its English text is just "Today".
    ''' </summary>
    Public Shared ReadOnly Property TodaysText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "414", "Today")
        End Get
    End Property

    ''' <summary>
    ''' Ids 501 to 535 mix action labels and tooltips. Names ending in ToolTip start at 505, while
    ''' 501 to 504 are the selection and favorites actions.
    ''' </summary>
    Public Shared ReadOnly Property MoveToSelection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "501", "Move to Selection")
        End Get
    End Property

    Public Shared ReadOnly Property RemoveFromSelection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "502", "Remove from Selection")
        End Get
    End Property

    Public Shared ReadOnly Property AddToFavourites As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "503", "Add to Favorites")
        End Get
    End Property

    Public Shared ReadOnly Property RemoveFromFavourites As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "504", "Remove from Favorites")
        End Get
    End Property

    Public Shared ReadOnly Property OkToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "505", "OK")
        End Get
    End Property

    Public Shared ReadOnly Property CancelToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "506", "Cancel")
        End Get
    End Property

    Public Shared ReadOnly Property CancelSearchToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "507", "Cancel Search")
        End Get
    End Property

    Public Shared ReadOnly Property SelectToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "508", "Select")
        End Get
    End Property

    Public Shared ReadOnly Property HelpToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "509", "Help")
        End Get
    End Property

    Public Shared ReadOnly Property SimpleToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "510", "Simple")
        End Get
    End Property

    Public Shared ReadOnly Property AdvancedToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "511", "Advanced")
        End Get
    End Property

    Public Shared ReadOnly Property StartSearchToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "512", "Start Search")
        End Get
    End Property

    ''' <summary>
    ''' UpToolTip (513) and DownToolTip (514) read "Move up" and "Move down", while the captions Up
    ''' (409) and Down (410) are the single words. The tooltip therefore carries the fuller phrase.
    ''' </summary>
    Public Shared ReadOnly Property UpToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "513", "Move up")
        End Get
    End Property

    Public Shared ReadOnly Property DownToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "514", "Move down")
        End Get
    End Property

    Public Shared ReadOnly Property SaveSettingsToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "515", "Save Settings")
        End Get
    End Property

    Public Shared ReadOnly Property FindToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "516", "Find")
        End Get
    End Property

    Public Shared ReadOnly Property SettingsToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "517", "Settings")
        End Get
    End Property

    Public Shared ReadOnly Property DeleteFavorites As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "518", "Delete Favorite Selection")
        End Get
    End Property

    Public Shared ReadOnly Property DisplayKeyText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "519", "Display Key/Text")
        End Get
    End Property

    ''' <summary>
    ''' TopToolTip (520) and BottomToolTip (521) extend the up and down pair with moves to the ends.
    ''' They have no matching caption ids in the 400 block.
    ''' </summary>
    Public Shared ReadOnly Property TopToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "520", "Move to Top")
        End Get
    End Property

    Public Shared ReadOnly Property BottomToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "521", "Move to Bottom")
        End Get
    End Property

    ''' <summary>
    ''' IncludeInSelection (522) and ExcludeFromSelection (523) are a pair. IncludeSelections (802)
    ''' and ExcludeSelections (803) are a second pair under different ids with different English
    ''' texts.
    ''' </summary>
    Public Shared ReadOnly Property IncludeInSelection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "522", "Include in Selection")
        End Get
    End Property

    Public Shared ReadOnly Property ExcludeFromSelection As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "523", "Exclude from Selection")
        End Get
    End Property

    Public Shared ReadOnly Property SaveSelectionToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "524", "Save Selection")
        End Get
    End Property

    Public Shared ReadOnly Property InvokeSelectorToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "525", "Select from List")
        End Get
    End Property

    ''' <summary>
    ''' The English text ends with a colon. If the wording is edited, the colon is part of the
    ''' returned string and stays unless removed here.
    ''' </summary>
    Public Shared ReadOnly Property ErrorMessageToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "526", "The following values are not correct:")
        End Get
    End Property

    Public Shared ReadOnly Property CreateVariableToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "527", "Create new Variable")
        End Get
    End Property

    Public Shared ReadOnly Property EditVariableToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "528", "Edit Variable")
        End Get
    End Property

    Public Shared ReadOnly Property DeleteVariableToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "529", "Delete Variable")
        End Get
    End Property

    Public Shared ReadOnly Property SetVariableOffsetToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "530", "Set Offset for Variable")
        End Get
    End Property

    Public Shared ReadOnly Property ManualEditingNotAllowed As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "531", "Manual editing is not supported for these types of values; select from the list")
        End Get
    End Property

    ''' <summary>
    ''' The shortcut Ctrl + K appears only inside this message text, and nothing in this class binds
    ''' a key. If the shortcut changes elsewhere, this wording stays the same until it is edited
    ''' here too.
    ''' </summary>
    Public Shared ReadOnly Property ChangeToKeyMode As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "532", "To enter values, change the display mode to [Key] or press 'Ctrl + K'")
        End Get
    End Property

    ''' <summary>
    ''' This message names Ctrl + T in the same way as 532 names Ctrl + K. The two texts quote the
    ''' mode name differently: [Key] in brackets and 'Text' in single quotes.
    ''' </summary>
    Public Shared ReadOnly Property ChangeToTextMode As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "533", "To change the display mode to 'Text', press 'Ctrl + T'")
        End Get
    End Property

    ''' <summary>
    ''' UploadToolTip (534) and DownloadToolTip (535) are the tooltip texts. UploadSelections (806)
    ''' and DownloadSelections (805) are separate entries with other wording.
    ''' </summary>
    Public Shared ReadOnly Property UploadToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "534", "Upload Selection from File")
        End Get
    End Property

    Public Shared ReadOnly Property DownloadToolTip As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "535", "Download Selection to File")
        End Get
    End Property

    ''' <summary>
    ''' Ids 601 onward start another block, holding tab-like labels (History, Favorites,
    ''' Restrictions) and list entries.
    ''' </summary>
    Public Shared ReadOnly Property History As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "601", "History")
        End Get
    End Property

    Public Shared ReadOnly Property Favourites As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "602", "Favorites")
        End Get
    End Property

    Public Shared ReadOnly Property Restrictions As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "603", "Restrictions")
        End Get
    End Property

    ''' <summary>
    ''' The brackets escape the Default keyword so that it can be used as a property name.
    ''' </summary>
    Public Shared ReadOnly Property [Default] As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "604", "Default")
        End Get
    End Property

    Public Shared ReadOnly Property All As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "605", "All")
        End Get
    End Property

    Public Shared ReadOnly Property Search As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "606", "Search")
        End Get
    End Property

    Public Shared ReadOnly Property AdvancedSearch As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "607", "Advanced Search")
        End Get
    End Property

    ''' <summary>
    ''' The property is named Range but its English text is plural, "Value Ranges".
    ''' </summary>
    Public Shared ReadOnly Property Range As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "608", "Value Ranges")
        End Get
    End Property

    Public Shared ReadOnly Property Variables As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "609", "Variables")
        End Get
    End Property

    Public Shared ReadOnly Property SingleValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "610", "Single Values")
        End Get
    End Property

    ''' <summary>
    ''' Ids 611 to 615 are the comparison labels, and Equal sits apart at 629. Each comparison is a
    ''' separate lookup, so their order here implies no ordering in the returned texts.
    ''' </summary>
    Public Shared ReadOnly Property LessThan As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "611", "Less Than")
        End Get
    End Property

    Public Shared ReadOnly Property LessEqual As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "612", "Less Than or Equal To")
        End Get
    End Property

    Public Shared ReadOnly Property GreaterThan As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "613", "Greater Than")
        End Get
    End Property

    Public Shared ReadOnly Property GreaterEqual As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "614", "Greater Than or Equal To")
        End Get
    End Property

    Public Shared ReadOnly Property Between As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "615", "Between")
        End Get
    End Property

    Public Shared ReadOnly Property ContainsPattern As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "616", "Contains Pattern")
        End Get
    End Property

    Public Shared ReadOnly Property FlatList As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "617", "Flat List")
        End Get
    End Property

    Public Shared ReadOnly Property HideSearch As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "618", "Hide Search")
        End Get
    End Property

    Public Shared ReadOnly Property FixedValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "619", "Fixed Values")
        End Get
    End Property

    Public Shared ReadOnly Property Calendar As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "620", "Calendar")
        End Get
    End Property

    ''' <summary>
    ''' NoText (621) returns "None", followed by the three text lengths at 622 to 624. Ids 621 to
    ''' 624 together list the text-length choices.
    ''' </summary>
    Public Shared ReadOnly Property NoText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "621", "None")
        End Get
    End Property

    Public Shared ReadOnly Property ShortText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "622", "Short Text")
        End Get
    End Property

    Public Shared ReadOnly Property MediumText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "623", "Medium Text")
        End Get
    End Property

    Public Shared ReadOnly Property LongText As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "624", "Long Text")
        End Get
    End Property

    ''' <summary>
    ''' Ids 625 to 628 name the display types in words ("Key and Text"), while 630 to 633 give the
    ''' matching patterns. For example, KeyTextDisplay (631) returns "[Key] Text", with the key in
    ''' brackets placed before the text, and TextKeyDisplay (632) returns "Text [Key]" with the
    ''' order reversed.
    ''' </summary>
    Public Shared ReadOnly Property KeyType As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "625", "Key")
        End Get
    End Property

    Public Shared ReadOnly Property KeyTextType As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "626", "Key and Text")
        End Get
    End Property

    Public Shared ReadOnly Property TextKeyType As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "627", "Text and Key")
        End Get
    End Property

    Public Shared ReadOnly Property TextType As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "628", "Text")
        End Get
    End Property

    Public Shared ReadOnly Property Equal As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "629", "Equal")
        End Get
    End Property

    Public Shared ReadOnly Property KeyDisplay As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "630", "[Key]")
        End Get
    End Property

    Public Shared ReadOnly Property KeyTextDisplay As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "631", "[Key] Text")
        End Get
    End Property

    Public Shared ReadOnly Property TextKeyDisplay As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "632", "Text [Key]")
        End Get
    End Property

    Public Shared ReadOnly Property TextDisplay As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "633", "Text")
        End Get
    End Property

    ''' <summary>
    ''' Ids 634 to 637 are the four read-mode labels. The message InvalidReadMode (735) uses its own
    ''' id, so changing these labels does not change that message.
    ''' </summary>
    Public Shared ReadOnly Property MasterData As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "634", "Values in Master Data Table")
        End Get
    End Property

    Public Shared ReadOnly Property Infoprovider As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "635", "Only Values in Infoprovider")
        End Get
    End Property

    Public Shared ReadOnly Property QueryContext As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "636", "Only Posted Values for Navigation")
        End Get
    End Property

    Public Shared ReadOnly Property PlanningContext As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "637", "Only Values in Planning Context")
        End Get
    End Property

    ''' <summary>
    ''' Ids 701 to 706 are status and message-list headers. The English texts for 704 to 706 end in
    ''' a colon and 703 does not.
    ''' </summary>
    Public Shared ReadOnly Property LoadingValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "701", "Loading values ...")
        End Get
    End Property

    Public Shared ReadOnly Property NoValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "702", "No values Found")
        End Get
    End Property

    Public Shared ReadOnly Property OccurredErrors As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "703", "The following errors occured")
        End Get
    End Property

    Public Shared ReadOnly Property CorrectErrors As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "704", "Please correct the following errors :")
        End Get
    End Property

    Public Shared ReadOnly Property OccurredWarnings As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "705", "The following warnings exist:")
        End Get
    End Property

    Public Shared ReadOnly Property OccurredInformation As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "706", "The following messages exist:")
        End Get
    End Property

    ''' <summary>
    ''' Ids 731 to 733 are longer explanatory messages. Their English texts contain semicolons but
    ''' no parameters; only 734 and 735 take parameters.
    ''' </summary>
    Public Shared ReadOnly Property FavoriteExists As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "731", "Favorite set name already exists; change the name or overwrite the existing favorite set")
        End Get
    End Property

    Public Shared ReadOnly Property ValueNotInMasterData As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "732", "The following values are not present in masterdata")
        End Get
    End Property

    ''' <summary>
    ''' The English text names hierarchy nodes and variables as the complex values. The message is a
    ''' fixed string and does not list which values were found.
    ''' </summary>
    Public Shared ReadOnly Property DownloadNotAllowed As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "733", "Selection contains complex values (such as hierarchy nodes and variables); only simple values can be saved or copied")
        End Get
    End Property

    ''' <summary>
    ''' Builds the id 734 message. ParamArray lets callers pass the parts as separate strings;
    ''' called with no arguments, iParameter is an empty array of length 0 and the generic text is
    ''' used.
    ''' </summary>
    Public Shared Function SearchConditionNotValid(ByVal ParamArray iParameter As String()) As String
        ' This generic text is used whenever fewer than four parameters are supplied.
        Dim defaultMessage As String = "Search condition not valid"
        ' Exactly four parameters are needed for the detailed text. With three, for example, the
        ' generic text remains. With five or more, only the first four appear in the English text.
        If iParameter.Length >= 4 Then
            ' With the parameters "Customer", "C1", "Between", "Text", this yields: Search
            ' condition for Customer [C1] is not valid; Operator Between in presentation format
            ' Text is not allowed.
            defaultMessage = "Search condition for " & iParameter(0) & " [" & iParameter(1) & "] is not valid; Operator " & iParameter(2) & " in presentation format " & iParameter(3) & " is not allowed."
        End If

        ' The whole parameter array is forwarded in both cases, including any elements beyond the
        ' fourth and when the generic text was chosen.
        Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "734", _
                                        defaultMessage, iParameter)
    End Function

    ''' <summary>
    ''' Builds the id 735 message in the same way as SearchConditionNotValid, but one parameter is
    ''' enough for the detailed text.
    ''' </summary>
    Public Shared Function InvalidReadMode(ByVal ParamArray iParameter As String()) As String
        ' This is the generic English text, used when no parameter is passed.
        Dim defaultMessage As String = "Current read mode is not valid; A default read mode will be taken for fetching values"
        ' Any parameters after the first are left out of the English text but still forwarded
        ' below.
        If iParameter.Length >= 1 Then
            ' The doubled quotes are Visual Basic's escape for one quote character. The parameter
            ' "X" yields: Current Read Mode "X" is not valid; A default read mode will be taken
            ' for fetching values.
            defaultMessage = "Current Read Mode """ & iParameter(0) & """ is not valid; A default read mode will be taken for fetching values."
        End If

        ' The same group name and the parameter array are passed on as in 734, only with id 735.
        Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "735", _
                                        defaultMessage, iParameter)
    End Function

    ''' <summary>
    ''' Ids 801 to 810 start the last block, made up of short action labels such as those for
    ''' clipboard and file transfer of selections.
    ''' </summary>
    Public Shared ReadOnly Property ShowOnlyAuthorizedValues As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "801", "Show Only Authorized Values")
        End Get
    End Property

    Public Shared ReadOnly Property IncludeSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "802", "Include Selections")
        End Get
    End Property

    Public Shared ReadOnly Property ExcludeSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "803", "Exclude Selections")
        End Get
    End Property

    Public Shared ReadOnly Property SaveSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "804", "Save Selections")
        End Get
    End Property

    Public Shared ReadOnly Property DownloadSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "805", "Download Selections")
        End Get
    End Property

    Public Shared ReadOnly Property UploadSelections As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "806", "Upload Selections")
        End Get
    End Property

    ''' <summary>
    ''' SetVariableOffset (807) has the same English text as SetVariableOffsetToolTip (530). The
    ''' separate id keeps the two independently translatable.
    ''' </summary>
    Public Shared ReadOnly Property SetVariableOffset As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "807", "Set Offset for Variable")
        End Get
    End Property

    ''' <summary>
    ''' Cut, Copy and Paste (808 to 810) are plain labels. Nothing in this class performs these
    ''' actions.
    ''' </summary>
    Public Shared ReadOnly Property Cut As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "808", "Cut")
        End Get
    End Property

    Public Shared ReadOnly Property Copy As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "809", "Copy")
        End Get
    End Property

    Public Shared ReadOnly Property Paste As String
        Get
            Return BExTextPool.BWTextReport("RSR_NET_SELECTOR_TEXT", "810", "Paste")
        End Get
    End Property

    ''' <summary>
    ''' The private constructor, together with NotInheritable, stops instances from being created,
    ''' so the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
