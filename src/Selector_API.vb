''' <summary>
''' Every member here is a Const, so any other assembly that uses one copies its value into its
''' own build. A changed value reaches that assembly only after it is rebuilt. The strings are
''' the names and codes exchanged with the reporting backend and are sent exactly as written,
''' spelling and case included, so renaming a member is harmless but editing a string changes
''' what goes over the wire.
''' </summary>
Public Class SelSelectorConstants

    '*******************************************************************************
    'BW - Selector Constants
    '*******************************************************************************

    'Selectors Constants
    Public Const cOnlyInfoCube As String = "ONLY_INFO_CUBE" ' Used Only for ESE Button

    'Property Parameters using during Selector Invokation
    Public Const cAttributeName As String = "ATTRIB_NAME" ' Used for VAR Properties Button
    Public Const cAttributeRole As String = "ATTRIB_ROLE" ' "

    'Persistency Parameters
    Public Const cParameterSaveSettings As String = "SAVE_USER_SETTINGS"
    Public Const cParameterGetSettings As String = "GET_USER_SETTINGS"
    Public Const cParameterGetFavourites As String = "GET_FAVOURITES"
    Public Const cParameterGetHierFavourites As String = "GET_HIER_FAVOURITES"
    Public Const cParameterValidateHierNodes As String = "VALIDATE_HIER_NODES"
    Public Const cParameterValidateFlatValues As String = "VALIDATE_FLAT_VALUES"
    Public Const cParameterValidateValueString As String = "VALIDATE_VALUE_STRING"
    Public Const cParameterValidateExtValues As String = "VALIDATE_EXTERNAL_VALUES"
    Public Const cParameterGetValueForVariables As String = "GET_VALUE_FOR_VARIABLES"
    Public Const cParameterGetValuesForTempHier As String = "GET_VALUES_FOR_TEMP_HIER"
    Public Const cParameterGetHistory As String = "GET_HISTORY"
    Public Const cParameterGetHierHistory As String = "GET_HIER_HISTORY"
    Public Const cParameterSaveFavourites As String = "SAVE_FAVOURITES"
    Public Const cParameterSaveHistory As String = "SAVE_HISTORY"
    Public Const cParameterDeleteFavourites As String = "DELETE_FAVOURITES"

    'Selector Parameters
    Public Const cParameterApplication As String = "APPLICATION"
    Public Const cParameterSelector As String = "SELECTOR"
    Public Const cParameterCmd As String = "CMD"
    Public Const cParameterCmdGetValues As String = "GET_VALUES"
    Public Const cParameterCmdFetch As String = "FETCH"
    Public Const cParameterCmdGetValueStructure As String = "GET_VALUE_STRUCTURE"
    Public Const cParameterCmdHierSearchNodes As String = "GET_HIER_SEARCH_NODES"
    Public Const cParameterCmdGetInitialNodes As String = "GET_INITIAL_NODES"
    Public Const cParameterCmdGetChildNodes As String = "GET_CHILD_NODES"
    Public Const cParameterRestNodes As String = "REST_NODE"
    Public Const cParameterCmdGetMetaData As String = "GET_META_DATA"
    Public Const cParameterCmdGetHierarchies As String = "GET_HIERARCHIES"
    Public Const cParameterCmdGetSingleObject As String = "GET_SINGLE_OBJ"
    Public Const cParameterF4Mode As String = "F4MODE"
    ''' <summary>
    ''' This sends HANDLE, the same string as cParameterHandle.
    ''' </summary>
    Public Const cParameterSessionHandle As String = "HANDLE"
    Public Const cParameterPresType As String = "PRSNT_TYPE"
    Public Const cParameterMaxRows As String = "MAX_ROWS"
    Public Const cParameterStartMode As String = "START_MODE"
    Public Const cParameterValueString As String = "VALUE_STRING"
    Public Const cParameterStartLevel As String = "START_LEVEL"
    Public Const cParameterVariableName As String = "VARNM"

    Public Const cParameterHierName As String = "HIENM"
    Public Const cParameterHierVersion As String = "HIER_VERSION"
    Public Const cParameterHierSID As String = "HIER_SID"

    Public Const cParameterHierID As String = "HIER_ID"
    Public Const cParameterHierSVER As String = "HIER_SVER"
    Public Const cParameterHierTextDate As String = "TEXT_DATE"
    Public Const cParameterHierKeyDate As String = "HIER_KEY_DATE"
    ''' <summary>
    ''' This is the same string as cParameterKeyDate, so a receiver cannot tell the two apart.
    ''' If only one of them is changed, they start sending different parameter names.
    ''' </summary>
    Public Const cParameterUseHierKeyDate As String = "KEY_DATE_GIVEN"
    Public Const cParameterParentNodeKey As String = "PARENT_NODEKEY"
    Public Const cParameterKeyDate As String = "KEY_DATE_GIVEN"


    'New Values Parameters
    Public Const cParameterFilterValueLowInt As String = "FILTER_VALUE_LOW_INT"
    Public Const cParameterFilterValueLowIntNC As String = "FILTER_VALUE_LOW_INT_NC"
    Public Const cParameterFilterValuePersId As String = "FILTER_VALUE_PERS_ID"
    Public Const cParameterFilterValueHighInt As String = "FILTER_VALUE_HIGH_INT"
    Public Const cParameterFilterValueHighIntNC As String = "FILTER_VALUE_HIGH_INT_NC"
    Public Const cParameterFromLine As String = "LINE"
    Public Const cParameterNoOfLines As String = "COUNT"
    Public Const cParameterReturnData As String = "RETURN_DATA"

    'Concatenated Value
    Public Const cParameterConcatenatedValue As String = "CONCATENATED_VALUE"
    ''' <summary>
    ''' The separator is a comma followed by a space, so joining "A" and "B" gives "A, B".
    ''' Splitting such a string on "," alone leaves a leading space on every part after the
    ''' first.
    ''' </summary>
    Public Const SELTAttrSep = ", "

    'Flat Hirarchy Parameters
    Public Const cFlatList As String = "!FLATLIST"

    'Command Types
    Public Const cCmdLongText As String = "LONG_TEXT"
    Public Const cCmdMediumText As String = "MEDIUM_TEXT"
    Public Const cCmdShortText As String = "SHORT_TEXT"
    Public Const cTextType As String = "TextType"
    ''' <summary>
    ''' This "X" is the same letter as cBoolTrue, cRequired and cAxisX. The letter means true in
    ''' a flag parameter but the X axis under cParameterAxis, so it only has meaning together
    ''' with the parameter it is sent under.
    ''' </summary>
    Public Const cCmdTrue As String = "X"

    'BatchSize
    Public Const cValuesBatchSize As Integer = 100 'Batch Size for Details In New Values

    'Defaults
    Public Const cDefaultOperator As String = "EQ" 'Default Operator while Storing in History 

    'History and Favourites Parameters
    Public Const cIncludingSign As String = "I"
    ''' <summary>
    ''' This "E" matches cSignExcluding and cIncludingSign matches cSignIncluding, so history
    ''' sign values and the general sign enum stay interchangeable only while both pairs keep
    ''' the same letters.
    ''' </summary>
    Public Const cExcludingSign As String = "E"
    Public Const cFavourites As String = "FAVOURITES"
    Public Const cHistory As String = "HISTORY"
    Public Const cHistoryType As String = "H"
    Public Const cFavouritesType As String = "F"
    Public Const cUserFavouritesType As String = "U"
    ''' <summary>
    ''' The first History/Favourites call uses 10 values, a tenth of the 100 in
    ''' cValuesBatchSize.
    ''' </summary>
    Public Const cInitialBatchSize As Integer = 10 'No. of Values to be fetched during initial call for History/Favorites

    Public Const cParameterInfoProvider As String = "INFO_PROVIDER"

    Public Const cParameterOnlyAuthValues As String = "ONLY_AUTH_VALUES"

    'Text Variable
    Public Const cNullText As String = "[No Value]"

    'external date format for variables
    Public Const cExternalDateFormat As String = "yyyy-MM-dd"

    'Data Formats
    Public Const cSelectorVersion As String = "01"

    ''' <summary>
    ''' The leading zero digit is part of each technical name. Parsing these names as numbers
    ''' would drop it.
    ''' </summary>
    Public Const cDateCharName As String = "0DATE"
    Public Const cDayCharName As String = "0CALDAY"
    Public Const cVersionCharName As String = "0HIER_VERS"

    ''' <summary>
    ''' The prefix and suffix are both a single quote, so ABC becomes 'ABC'. A quote inside the
    ''' value itself gets no special handling from these constants.
    ''' </summary>
    Public Const cSelValuePrefix As String = "'"
    Public Const cSelValueSuffix As String = "'"

    'Values to switch search from values to nodes.
    Public Const cSelMaxRowsToSwitchSearch As Integer = 1000

    'New Parameters For BICS

    'for SELDR-FEMS: Parameter to find out what number of the property (index of array) was selected
    Public Const cParameterSeldrFems As String = "SELDR_FEMS"

    'for SELDR-CHANM: Channel name in selector
    Public Const cParameterSeldrChanm As String = "SELDR_CHANM"

    'for SELDR-CHANMID: Channel ID in selector
    Public Const cParameterSeldrChanmId As String = "SELDR_CHANMID"

    'for SELDR-SID: Identification of selector (for now 'HEL_W '
    Public Const cParameterSeldrSID As String = "SELDR_SID"

    'for SELDR-SELTYP: Selector type definition (ESE, HFL)
    'This parameter must be filled from the reporting behind the selector
    Public Const cParameterSeldrSelTyp As String = "SELDR_SELTYP"

    'for SELDR-CUM_USED. Property, if cumulated values can be shown and transfered in subsequent selector call (as for example key descriptions for Infoprovider Variables
    Public Const cParameterSeldrCumUsed As String = "SELDR_CUM_USED"

    'for SELDR-NCUM USED: Property, if non-cumulated values can be shown and transfered in subsequent selector call
    Public Const cParameterSeldrNCumUsed As String = "SELDR_NCUM_USED"

    'for SELDR_FEMSN: Nameable context which must be associated to this selector (e.g. defining a block in a template)
    Public Const cParameterSeldrFemsN As String = "SELDR_FEMSN"

    'for SELDR_FDIBFL: Field definition which should be filled by this selector 
    'with ESE-Cube: #FDI#-Tagname of characteristic input field
    'in '00 ESE' we fill: 1.) if there is no key and text in case 'Only key' 2.) if there is key and text in case 'Key and text'
    'this parameter must be taken in subsequent selector calls (dependencies)
    Public Const cParameterSeldrFDibFl As String = "SELDR_FDIBFL"

    'for SELDR_CONSTSEL: constant definitions for a selector (e.g. hierarchy name IS fixed with ‘HIENM=ABC’ is defined.
    'thus means that the value for this property is transfered back to the selector (additional to the regular VALUE_TABLE)
    'This value is taken to the selector
    'This value CAN BE CHANGED by the selector (e.g. in hierarchy variables the user is enabled to select a different hierarchy via selector)
    Public Const cParameterSeldrConstSel As String = "SELDR_CONSTSEL"

    'for SELDR_STRUC: description of a property within 1..n structures
    '(determines in a kind of bracket structure the belonging to Y-structures.)
    'with ESE-cube: 1-n structures refer to characteristics in units (eacht unit can hold n characteristics (text separated by space)
    'e.g. '(ABC DEF) (DEF HGI)'
    'only transfered to selector
    Public Const cParameterSeldrStruc As String = "SELDR_STRUC"

    'for SELDR_LOCK: Fixed values of the properties (values which cannot be changed in the selector
    'only transfered to selector
    Public Const cParameterSeldrLock As String = "SELDR_LOCK"

    'New Nodedr Parameters
    Public Const cParameterSeldrEqSID As String = "SELDR_EQSID"
    Public Const cParameterSeldrNodedrHieSID As String = "SELDR_NODEDR_HIESID"
    Public Const cParameterSeldrNodedrSver As String = "SELDR_NODEDR_SVER"
    Public Const cParameterSeldrNodedrResolve As String = "SELDR_NODEDR_RESOLVE"
    Public Const cParameterSeldrNodedrHieUnique As String = "SELDR_NODEDR_HIEUNIQUE"
    Public Const cParameterSeldrNodedrBufl As String = "SELDR_NODEDR_BUFL"
    Public Const cParameterSeldrNodedrMaxlevel As String = "SELDR_NODEDR_MAXLEVEL"
    Public Const cParameterSeldrNodedrReturnLC As String = "SELDR_NODEDR_RETURNL_C"
    Public Const cParameterSeldrNodedrExcl As String = "SELDR_NODEDR_EXCL"
    Public Const cParameterSeldrNodedrSnid As String = "SELDR_NODEDR_SNID"
    Public Const cParameterSeldrNodedrNodeLevel As String = "SELDR_NODEDR_NODELEVEL"
    Public Const cParameterSeldrNodedrSID As String = "SELDR_NODEDR_SID"
    Public Const cParameterSeldrNodedrReturnLevel As String = "SELDR_NODEDR_RETURNLEVEL"
    Public Const cParameterSeldrNodedrFlag As String = "SELDR_NODEDR_FLAG"


    'New Range Parameters
    Public Const cParameterSeldrRangeKeyFl1 As String = "SELDR_RANGE_KEYFL1"
    Public Const cParameterSeldrRangeSign As String = "SELDR_RANGE_SIGN"
    Public Const cParameterSeldrRangeOpt As String = "SELDR_RANGE_OPT"
    Public Const cParameterSeldrRangeLow As String = "SELDR_RANGE_LOW"
    Public Const cParameterSeldrRangeHigh As String = "SELDR_RANGE_HIGH"
    Public Const cParameterSeldrRangeSIDLow As String = "SELDR_RANGE_SIDLOW"
    Public Const cParameterSeldrRangeSIDHigh As String = "SELDR_RANGE_SIDHIGH"
    Public Const cParameterSeldrRangeLowFlag As String = "SELDR_RANGE_LOWFLAG"
    Public Const cParameterSeldrRangeHighFlag As String = "SELDR_RANGE_HIGHFLAG"
    Public Const cParameterSeldrRangeKeyFl As String = "SELDR_RANGE_KEYFL"


    'New Tabledr Parameters
    Public Const cParameterSeldrTabldrTablnm As String = "SELDR_TABLDR_TABLNM"
    Public Const cParameterSeldrTabldrField As String = "SELDR_TABLDR_TABFIELD"
    Public Const cParameterSeldrTabldrKeyFl As String = "SELDR_TABLDR_KEYFL"

    'Variables
    Public Const cParameterVarCurrentMember As String = "VAR_CURRENT_MEMEBER"

    'Constans for VALUES TABLE BICS
    Public Const cItem As String = "item"
    Public Const cKey As String = "Key"
    Public Const cParentKey As String = "Parent Key"
    Public Const cInternalValue As String = "InternalValue"
    Public Const cDisplayText As String = "DisplayText"
    Public Const cOperator As String = "Operator"
    Public Const cSign As String = "Sign"
    Public Const cValue As String = "Value"
    Public Const cLowValue As String = "LowValue"
    Public Const cHighValue As String = "HighValue"

    Public Const cNodeIObjName As String = "NodeIObjName"
    Public Const cTechName As String = "TechName"

    Public Const cPage As String = "PAGE"
    Public Const cRS_HIERNODE As String = "RSMD_RS_S_HIERNODE"
    'for searching nodes API
    Public Const cHierSearchResults As String = "S_HIER_SEARCH_RESULTS"

    'Constants for returned variables in combobox
    Public Const cInfoObjectName As String = "InfoObject Name"
    Public Const cNodeType As String = "Node Type"
    Public Const cNodeId As String = "Node Id"
    Public Const cParentNodeId As String = "Parent Node Id"
    Public Const cIsParentNode As String = "Is Parent Node"

    '*******************************************************************************
    '
    'Selector properties.
    '
    '*******************************************************************************
    Public Const cClassHierPersonalValue As String = "SelHierPersonalValues"
    Public Const cClassPersonalValue As String = "SelPersonalValues"
    Public Const cClassHierValues As String = "SelHierValues"

    '*******************************************************************************
    '
    'Integration Parameters.
    '
    '*******************************************************************************

    ' api commands common:......................................................etc
    Public Const cParameterSystemId As String = "SYSTEM_ID"
    Public Const cParameterQueryId As String = "GENUNIID"
    Public Const cParameterConnectionName As String = "CONNECTION_NAME"
    Public Const cParameterDataProviderName As String = "DATA_PROVIDER"
    Public Const cParameterDataProviderForRead As String = "READ_DATA_PROVIDER"
    Public Const cParameterSuppressResult As String = "RESULT_SUPPRESSION"
    Public Const cParameterItemName As String = "ITEM_NAME"

    ' api commands tableau, workbook, queryinfo etc...........................................etc
    Public Const cParameterInfoCube As String = "INFOCUBE"
    Public Const cParameterHandle As String = "HANDLE"

    'api commands dialog....................................................................etc
    Public Const cParameterDialogState As String = "DIALOG_STATE"
    ''' <summary>
    ''' The string is sent as written; a different spelling would be a different parameter name.
    ''' </summary>
    Public Const cParameterReciever As String = "RECIEVER"
    Public Const cParameterDebug As String = "DEBUG"

    'menu command constants
    Public Const cParameterQuery As String = "QUERY"
    Public Const cParameterPageNo As String = "PAGENO"
    Public Const cParameterVariableScreen As String = "VARIABLE_SCREEN"

    ' api commands template, value, variables, attribute, hierarchy......................etc
    Public Const cParameterAxis As String = "AXIS"
    Public Const cParameterIObjnm As String = "IOBJNM"
    Public Const cParameterValFormat As String = "VAL_FORMAT"
    Public Const cParameterActive As String = "ACTIVE"
    Public Const cParameterAttribute As String = "ATTRIBUTE"
    ''' <summary>
    ''' This is Friend, so only this assembly can see it. cParameterSortObject carries the same
    ''' ATTRINM string publicly, so a change here must be matched there if both are meant to
    ''' stay one name.
    ''' </summary>
    Friend Const cParameterAttributeName As String = "ATTRINM"
    Public Const cParameterHierarchyDate As String = "HIERARCHY_DATE"
    Public Const cParameterFilterSign As String = "FILTER_SIGN"
    Public Const cParameterFilterOption As String = "FILTER_OPTION"
    Public Const cParameterFilterValueLowExt As String = "FILTER_VALUE_LOW_EXT"
    Public Const cParameterFilterValueLowExtNC As String = "FILTER_VALUE_LOW_EXT_NC"
    Public Const cParameterFilterValueHighExt As String = "FILTER_VALUE_HIGH_EXT"
    Public Const cParameterFilterValueHighExtNC As String = "FILTER_VALUE_HIGH_EXT_NC"

    'search Node API parameters
    Public Const cParameterSearchValue As String = "SEARCH_VALUE"
    Public Const cParameterSearchInText As String = "SEARCH_IN_TEXT"
    Public Const cParameterSearchInKey As String = "SEARCH_IN_KEY"
    Public Const cParameterSearchMaxLevel As String = "SEARCH_MAX_LEVEL"
    Public Const cParameterSearchReturnTree As String = "SEARCH_RETURN_TREE"

    Public Const cParameterFilterValueFormat As String = "FILTER_VALUE_PRES_FORMAT"


    ' New Infocube Browser API parameters
    Public Const cParameterFilterIObjnm As String = "FILTER_IOBJNM"
    Public Const cParameterFilterNodeIObjnm As String = "FILTER_NODE_IOBJNM"

    ' api commands personal query...............................................etc
    Public Const cParameterPersValParsel As String = "PERS_PARSEL"
    Public Const cParameterPersValLowFlag As String = "PERS_LOW_FLAG"
    Public Const cParameterPersValHighFlag As String = "PERS_HIGH_FLAG"
    Public Const cParameterPersValSetId As String = "PERS_SET_ID"
    Public Const cParameterPersValSetText As String = "PERS_SET_TEXT"
    Public Const cParameterPersValType As String = "VALUE_SET_TYPE"
    Public Const cParameterParentIobjnm As String = "PARENT_IOBJNM"

    ' api commands presentation..................................................etc
    Public Const cParameterRenAssembly As String = "RENDER_ASSEMBLY"
    Public Const cParameterRenClass As String = "RENDER_CLASS"
    Public Const cParameterRederGrid As String = "RENDER_GRID"
    Public Const cParameterRederNav As String = "RENDER_NAV"
    Public Const cParameterRange As String = "RANGE"
    Public Const cParameterWorkSheet As String = "SHEET"
    Public Const cParameterDataColumn As String = "DATA_COLUMN"
    Public Const cParameterDataRow As String = "DATA_ROW"
    Public Const cParameterDataSet As String = "DATA_SET"
    Public Const cParameterDesignShape As String = "DESIGN_SHAPE"

    Public Const cParameterDrillLevel As String = "LEVEL"

    Public Const cParameterFilterCollaps As String = "FILTER_COLLAPS"

    Public Const cParameterWHND As String = "WHND"
    Public Const cParameterWorkbook As String = "WORKBOOK"

    Public Const cParameterFormat As String = "FORMAT"

    Public Const cParameterNavigation As String = "NAVIGATION"
    Public Const cParameterFormula As String = "FORMULA"
    Public Const cParameterPageDef As String = "PAGE_DEFINITION"
    Public Const cParameterPresentation As String = "PRESENTATION"
    Public Const cParameterProtection As String = "PROTECTION"
    Public Const cParameterInput As String = "INPUT"
    Public Const cParameterSortType As String = "SORT_TYPE"
    ''' <summary>
    ''' This has the same value as cParameterAttributeName.
    ''' </summary>
    Public Const cParameterSortObject As String = "ATTRINM"
    Public Const cParameterSortDir As String = "SORT_DIRECTION"

    ' new change in position: """"|LEFT""-position refers to OBJECT and ""RIGHT"Axisobject"
    Public Const cParameterPosition As String = "POSITION"
    Public Const cParameterDrillState As String = "DRILL_STATE"

    ' structure_member1 makes only sense in combination with cparameterAxis which specifies the axis (str1, str2, xXy)
    Public Const cParameterStructureMember1 As String = "STRUCTURE_MEMBER_1"
    Public Const cParameterStructureMember2 As String = "STRUCTURE_MEMBER_2"
    Public Const cParameterValue As String = "VALUE"

    'place holder for function name
    Public Const cParameterFunctionName As String = "FUNCTIONNAME"

    Public Const cParameterButtonText As String = "BUTTONTEXT"

    'user defined data area
    Public Const cParameterDataArea As String = "DATA_AREA"

    '****************************************************************************************************
    '************ BICS Changes **************************************************************************
    '****************************************************************************************************

    ' Commands
    Public Const cCMDDrillToLevel As String = "DRILL_TO_LEVEL"
    Public Const cCMDInit As String = "INIT"
    Public Const cCMDSetItem As String = "SET_ITEM"
    Public Const cCMDRemoveItem As String = "REMOVE_ITEM"
    Public Const cCMDSetConnection As String = "SET_CONNECTION"
    Public Const cCMDRemoveConnection As String = "REMOVE_CONNECTION"
    Public Const cCMDSetDataProvider As String = "SET_DATA_PROVIDER"
    Public Const cCMDRemoveDataProvider As String = "REMOVE_DATA_PROVIDER"
    Public Const cCMDSort As String = "SORT"
    Public Const cCMDGetTemplate As String = "GET_TEMPLATE"
    Public Const cCMDExpand As String = "EXPAND"
    Public Const cCMDCollapse As String = "COLLAPSE"
    Public Const cCMDOpenQuery As String = "OPEN_QUERY"
    Public Const cCMDOpenWorkbook As String = "OPEN_WORKBOOK"
    Public Const cCMDSaveNewWorkbook As String = "SAVE_NEW_WORKBOOK"
    Public Const cCMDWorkbookID As String = "WORKBOOK_ID"
    Public Const cCMDSaveExistingWorkbook As String = "SAVE_EXISTING_WORKBOOK"
    Public Const cCMDInvokeSelector As String = "INVOKE_SELECTOR"
    Public Const cCMDRemoveFilter As String = "REMOVE_FILTER"
    Public Const cCMDSetAttribute As String = "SET_ATTRIBUTE"
    Public Const cCMDSetHierarchyState As String = "SET_HIERARCHY_STATE"
    Public Const cCMDSetHierarchy As String = "SET_HIERARCHY"
    Public Const cCMDSetSuppression As String = "SET_SUPPRESSION"
    Public Const cCMDSetFilter As String = "SET_FILTER"
    Public Const cCMDSetPresentation As String = "SET_PRESENTATION"
    Public Const cCMDSetProperties As String = "SET_PROPERTIES"
    Public Const cCMDSwitchAxes As String = "SWITCH_AXES"
    Public Const cCMDExchange As String = "EXCHANGE"
    Public Const cCMDBack As String = "BACK"
    Public Const cCMDProcessVariableScreen As String = "PROCESS_VARIABLE_SCREEN"
    '****************************************************************************************************
    '************ BICS Changes Ends Here ***************************************************************
    '****************************************************************************************************


    Public Const cCMDReset As String = "RESET"
    Public Const cCMDResetDataProvider As String = "RESET_DATA_PROVIDER"
    Public Const cCMDForward As String = "FORWARD"
    Public Const cCMDSetDrillState As String = "SET_DRILL_STATE"
    Public Const cCMDValueSubmit As String = "VALUE_SUBMIT"
    Public Const cCMDValueCheck As String = "VALUE_CHECK"

    ' axis
    Public Const cAxisX As String = "X"
    Public Const cAxisY As String = "Y"
    ''' <summary>
    ''' This value is a single space. Trimming it, or treating blank as empty, would make this
    ''' axis look unset and lose it.
    ''' </summary>
    Public Const cAxisS As String = " "  ' structure axis

    ' sortType
    ' a_sortType1
    Public Const cSortTypeKey As String = "K"
    Public Const cSortTypeText As String = "T"
    Public Const cSortTypeValue As String = "V"
    Public Const cSortTypeSelection As String = "S"
    ''' <summary>
    ''' "H" here is the same letter as cHistoryType, but the two belong to different parameters.
    ''' </summary>
    Public Const cSortTypeHierarchy As String = "H"

    ' sortDirection
    Public Const cSortDirAscending As String = "A"
    Public Const cSortDirDescending As String = "D"

    ' presentation
    Public Const cPresentationText As String = "TEXT"
    Public Const cPresentationKey As String = "KEY"
    ''' <summary>
    ''' The string, not the member name, is what gets sent. This member sends KEY_TEXT, while
    ''' cPresentationKeyText sends TEXT_KEY.
    ''' </summary>
    Public Const cPresentationTextKey As String = "KEY_TEXT"
    Public Const cPresentationKeyText As String = "TEXT_KEY"
    Public Const cPresentationNone As String = "NONE"

    ' parameter receiver
    Public Const cRecieverDataProviders As String = "DATA_PROVIDERS"
    Public Const cRecieverDataProvider As String = "DATA_PROVIDER"
    Public Const cRecieverConnections As String = "CONNECTIONS"
    Public Const cRecieverConnection As String = "CONNECTION"
    Public Const cRecieverItems As String = "ITEMS"
    Public Const cReceiverOpenQuery As String = "HELPWINDOW_OPENQUERY"
    Public Const cReceiverContextMenu As String = "HELPWINDOW_CONTEXTMENU"
    Public Const cReceiverSelector As String = "HELPWINDOW_SELECTOR"
    Public Const cReceiverVariableScreen As String = "HELPWINDOW_VARIABLESCREEN"

    ' boolean
    Public Const cBoolTrue As String = "X"
    Public Const cBoolFalse As String = ""

    ' menuID
    Public Const cMenuBack As String = "033"
    ''' <summary>
    ''' Menu codes are kept as strings. As numbers, the leading zero of codes like "033" would
    ''' be lost, and codes such as "L02" or "DOCCREATE" could not be held at all.
    ''' </summary>
    Public Const cMenuBackToStart As String = "034"
    Public Const cMenuBookmark As String = "309"
    Public Const cMenuBookmarkWithData As String = "315"
    Public Const cMenuCalculateResult As String = "L02"
    Public Const cMenuCalculateValue As String = "L03"
    Public Const cMenuCharacteristicProperties As String = "503"
    Public Const cMenuCumulateValue As String = "L04"
    Public Const cMenuCurrencyConversion As String = "035"
    Public Const cMenuDocumentCreate As String = "DOCCREATE"
    Public Const cMenuDisplayDocument As String = "DOCDISPLAY"
    Public Const cMenuDrillDown As String = "052"
    Public Const cMenuDrillUpGIS As String = "DrillupGIS"
    ''' <summary>
    ''' This is the same code as cVisMenuEnhanced, so "308" alone does not say whether a menu
    ''' entry or a visibility setting is meant.
    ''' </summary>
    Public Const cMenuEnhanced As String = "308"
    Public Const cMenuExchangeObjects As String = "053"
    Public Const cMenuExport As String = "500"
    Public Const cMenuFilter As String = "141"
    Public Const cMenuFilterChart As String = "FilterChart"
    Public Const cMenuFilterDrillDown As String = "140"
    Public Const cMenuFilterOnAxis As String = "310"
    Public Const cMenuFilterOnAxisChart As String = "FilterAxisChart"
    Public Const cMenuForward As String = "278"
    Public Const cMenuHierarchyDrill As String = "216"
    ' new
    Public Const cMenuHierarchyNodeExpand As String = "293"
    Public Const cMenuHierarchyNodeCollapse As String = "294"
    Public Const cMenuHierarchyStateActivate As String = "L24"

    'HierNodeDrill is the new VAlue for GetExecuteCommand  which should be given for Hierarchy Node drill.
    Public Const cMenuHierarchyNodeDrill As String = "HIERNODEDRILL"
    'hierarchyState is the new VAlue for GetExecuteCommand  which should be given for Hierarchy Node drill.
    Public Const cMenuHierarchyState As String = "HIERSTATE"

    Public Const cMenuHierarchyStateDeactivate As String = "L25"
    Public Const cMenuQueryProperties As String = "504"
    Public Const cMenuRemoveDrillDown As String = "191"
    Public Const cMenuRemoveFilter As String = "273"

    Public Const cMenuRRI As String = "RRI"
    Public Const cMenuSimple As String = "307"
    Public Const cMenuSelectFilter As String = "L30"
    Public Const cMenuSort As String = "185"
    Public Const cMenuSwitchAxis As String = "312"
    ''' <summary>
    ''' This is the same code as cMenuCharacteristicProperties. A lookup from the code "503"
    ''' back to a member cannot tell which of the two was meant.
    ''' </summary>
    Public Const cMenuValueProperties As String = "503"

    'For explicit versions of Drill Down Along Rows / Columns.
    Public Const cMenuDrillDownRow As String = "L28"
    Public Const cMenuDrillDownCol As String = "L29"

    Public Const cMenuSortUp As String = "059"
    Public Const cMenuSortUpKey As String = "186"
    Public Const cMenuSortUpText As String = "188"

    Public Const cMenuSortDown As String = "060"
    Public Const cMenuSortDownKey As String = "187"
    Public Const cMenuSortDownText As String = "189"

    Public Const cMenuF4 As String = "F4"

    ' navkeyfdef
    Public Const cNavKeyfDef As String = "C13"

    ' <dialogState>
    Public Const cDialogStateCanceled As String = "CANCELED"
    Public Const cDialogStateOkay As String = "OKAY"

    ' <resultSuppression>
    Public Const cResultSuppressionAlways As String = "ALWAYS"
    Public Const cResultSuppressionNever As String = "NEVER"
    Public Const cResultSuppressionConditional As String = "CONDITIONAL"

    ' <visible>
    Public Const cVisMenuInvisible As String = "097"
    Public Const cVisMenuAlways As String = "096"
    Public Const cVisMenuEnhanced As String = "308"

    ' <position>
    Public Const cPosMenuTop As String = "275"
    Public Const cPosMenuBottom As String = "276"

    ' new added for selection screen
    Public Const cParameterSubCmd As String = "SUBCMD"

    ' command PROCESS_VARIABLES
    Public Const cProcessVariables As String = "PROCESS_VARIABLES"

    ' command VALUE_SUBMIT
    Public Const cVariableSubmit As String = "VAR_SUBMIT"

    ' command VALUE_CHECK
    Public Const cVariableCheck As String = "VAR_CHECK"

    Public Const cVarId As String = "VAR_ID"
    Public Const cVarSign As String = "VAR_SIGN"
    Public Const cValueLowExt As String = "VALUE_LOW_EXT"
    Public Const cValueHighExt As String = "VALUE_HIGH_EXT"
    Public Const cValueExt As String = "VALUE_EXT"

    ' command_return
    Public Const cParameterReqNo As String = "REQUEST_NO"

    ''' <summary>
    ''' VARID without an underscore is a separate name from cVarId (VAR_ID); the two are not
    ''' interchangeable.
    ''' </summary>
    Public Const cVarIDNoUS As String = "VARID"

    Public Const cVarPers As String = "VAR_PERS_VAR"
    Public Const cVarDelPers As String = "VAR_DEL_VAR"
    Public Const cVarPersName As String = "PERS_VAR_NAME"

    ''' <summary>
    ''' This is the same string as cParameterFilterValueLowExt, so both members send one
    ''' parameter name.
    ''' </summary>
    Public Const cFilterValLowExt As String = "FILTER_VALUE_LOW_EXT"

    ' variable table
    Public Const cVarLines As String = "VAR_LINES"

    ' required
    Public Const cRequired As String = "X"

    ' variable types
    Public Const cCharacteristicValueVariable As String = "1"
    ''' <summary>
    ''' Variable types are the digit strings "1" to "5", not integers.
    ''' </summary>
    Public Const cHierarchyNodeVariable As String = "2"
    Public Const cTextVariable As String = "3"
    Public Const cFormulaVariable As String = "4"
    Public Const cHierarchyVariable As String = "5"

    '*******************************************************************************
    '
    'API Enums
    '
    '*******************************************************************************

    'tparamselector
    Public Const cParSelSinglevalue As String = "P"
    Public Const cParSelSelOpt As String = "S"
    Public Const cParSelMultipleSingle As String = "M"
    Public Const cParSelInterval As String = "I"
    Public Const cParSelTable As String = "T"
    Public Const cParSelQuery As String = "Q"

    'tentrytype
    Public Const cEntTypMandatory As String = "1"
    ''' <summary>
    ''' Entry types are the digit strings "0", "1" and "2", not integers.
    ''' </summary>
    Public Const cEntTypOptional As String = "0"
    Public Const cEntTypMandatoryIniNotAllowed As String = "2"

    'tsinglefigure
    Public Const cSingFigBlank As String = " "
    Public Const cSingFigExtKey As String = "E"
    Public Const cSingFigIntKey As String = "I"
    Public Const cSingFigShortText As String = "S"
    Public Const cSingFigLongText As String = "L"
    Public Const cSingFigMediumText As String = "M"
    Public Const cSingFigAttribute As String = "A"

    'tsign
    Public Const cSignExcluding As String = "E"
    ''' <summary>
    ''' Single letters repeat across these enums. For example, "I" is also cParSelInterval,
    ''' cValFormatInternal and cIncludingSign, and "S" is also cParSelSelOpt, cValFormatSID and
    ''' cSortTypeSelection. A value must always be read together with its parameter name.
    ''' </summary>
    Public Const cSignIncluding As String = "I"

    'tvalformat
    Public Const cValFormatExternal As String = "E"
    Public Const cValFormatInternal As String = "I"
    Public Const cValFormatSID As String = "S"

    'toperator
    Public Const cOperatorEqual As String = "EQ"
    Public Const cOperatorNotEqual As String = "NE"
    Public Const cOperatorGreater As String = "GT"
    Public Const cOperatorLesser As String = "LT"
    Public Const cOperatorLesserOrEqual As String = "LE"
    Public Const cOperatorGreaterOrEqual As String = "GE"
    Public Const cOperatorBetween As String = "BT"
    Public Const cOperatorNotBetween As String = "NB"
    Public Const cOperatorContainsPattern As String = "CP"

    'tparamselector
    Public Const cParameterFilterIObjnmForP As String = "FILTER_IOBJNM_P"
    Public Const cParameterFilterLowP As String = "LOW_VALUE_P"

End Class


'*******************************************************************************
'
'This Class stores the data which Selector Screen Sends through selectorResponse command
'
'*******************************************************************************
Friend Class SelSign
    '*******************************************************************************
    '
    'Name of Display Text to show in UI
    '
    '*******************************************************************************
    Private pDisplayText As String

    ''' <summary>
    ''' This is a Friend class, so only code in this assembly can create it. DisplayText stays
    ''' Nothing until it is set.
    ''' </summary>
    Public Sub New()

    End Sub

    ' *** DISPLAY TEXT *** 
    Public Property DisplayText() As String
        Get
            Return pDisplayText
        End Get
        Set(ByVal Value As String)
            pDisplayText = Value
        End Set
    End Property
End Class

'*******************************************************************************
'
'This Class holds the data which Selector Screen Sends through selectorResponse command 
'and the change selform and attrib change selection Command
'
'*******************************************************************************
Public Class SelTextObject

    '*******************************************************************************
    '
    'Name of The properties with data type, which stores short, medium and long
    ' texts
    '
    '*******************************************************************************

    Private pShortText As String
    Private pMediumText As String
    Private pLongText As String

    Private pSupportedTexts As System.Collections.IList = New ArrayList
    ''' <summary>
    ''' The Exist flags are kept apart from the texts. Setting a text does not set its flag, and
    ''' setting a flag does not supply a text, so a caller that needs them to agree must set
    ''' both.
    ''' </summary>
    Private pShortTextExist As Boolean
    Private pMediumTextExist As Boolean
    Private pLongTextExist As Boolean

    ''' <summary>
    ''' The texts start as Nothing and the Exist flags as False.
    ''' </summary>
    Public Sub New()

    End Sub

    '*******************************************************************************
    '
    'Property to Get and Set The Short text
    '
    '*******************************************************************************
    Public Property ShortText() As String
        Get
            Return pShortText
        End Get
        Set(ByVal Value As String)
            pShortText = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Property to Get and Set The Medium text
    '
    '*******************************************************************************
    Public Property MediumText() As String
        Get
            Return pMediumText
        End Get
        Set(ByVal Value As String)
            pMediumText = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Property to Get and Set The long text
    '
    '*******************************************************************************
    Public Property LongText() As String
        Get
            Return pLongText
        End Get
        Set(ByVal Value As String)
            pLongText = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Property to Get and Set whether Short text is exist
    '
    '*******************************************************************************
    Public Property ShortTextExist() As Boolean
        Get
            Return pShortTextExist
        End Get
        Set(ByVal Value As Boolean)
            pShortTextExist = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Property to Get and Set whether medium text is exist
    '
    '*******************************************************************************
    Public Property MediumTextExist() As Boolean
        Get
            Return pMediumTextExist
        End Get
        Set(ByVal Value As Boolean)
            pMediumTextExist = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Property to Get and Set whether Long text is exist
    '
    '*******************************************************************************
    Public Property LongTextExist() As Boolean
        Get
            Return pLongTextExist
        End Get
        Set(ByVal Value As Boolean)
            pLongTextExist = Value
        End Set
    End Property

    '*******************************************************************************
    '
    'Method to return the longest text available
    '
    '*******************************************************************************
    Friend Function GetLongestAvailableText() As String
        ' This picks by priority, not by measured length. Trim turns an unset text (Nothing)
        ' into an empty string, so an unset LongText is passed over without an exception. A
        ' LongText made only of spaces is also passed over.
        If Trim(LongText).Length > 0 Then
            ' LongText wins whenever it has any non-space character, even when a lower text is
            ' longer. With LongText "A" and MediumText "ABCDEF" the result is "A". The chosen
            ' text is returned untrimmed, so "  Sales " comes back with its spaces.
            Return LongText
        ElseIf Trim(MediumText).Length > 0 Then
            ' Reached only when LongText is Nothing, empty or blank.
            Return MediumText
        Else
            ' ShortText is returned without any check, so the result can be Nothing or blank
            ' when none of the three texts holds a character. The Exist flags are never
            ' consulted in this choice.
            Return ShortText
        End If
    End Function
End Class
