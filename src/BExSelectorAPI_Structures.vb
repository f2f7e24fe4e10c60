Option Explicit On
Option Strict On
''' <summary>
''' Stores the information about allowed text types of an InfoObject.
''' </summary>
Public Structure SelAllowedTextTypes
    ''' <summary>
    ''' FillTextTypes sets only LongText, MediumText and ShortText; MixedText is not touched
    ''' there and stays False.
    ''' </summary>
    Public LongText As Boolean
    Public MediumText As Boolean
    Public ShortText As Boolean
    Public MixedText As Boolean
End Structure
''' <summary>
''' Flags for personalization filter conditions.
''' </summary>
Public Structure SelPersFilterCondition
    ''' <summary>
    ''' Dim in a Structure declares a Public field. A default instance holds Nil, Nil and
    ''' Including.
    ''' </summary>
    Dim ValueFlag As SELTPersValFlag
    Dim ParameterSelection As SELTParameterSelection
    Dim Sign As SELTSignType
End Structure

#Region "DeSer Structures"
''' <summary>
''' Fields without an XML attribute are read from elements named exactly like the field (ATRINM,
''' PRSNT). Matching is case-sensitive, and renaming a field changes the element the serializer
''' expects.
''' </summary>
Public Structure SelSelectorDeSer_AttrSettings
    Dim ATRINM As String
    Dim PRSNT As String
End Structure
Public Structure SelSelectorDeSer_BasicMetaDataTable
    ''' <summary>
    ''' XmlElement on an array maps repeated sibling elements with no wrapper. The
    ''' XmlArray/XmlArrayItem pairs elsewhere instead expect one wrapper element around the
    ''' items.
    ''' </summary>
    <Xml.Serialization.XmlElement("RSMD_RS_SX_METADATA")>
    Dim MetaData() As BExSelectorDeSer_MetaData
End Structure
Public Structure SelSelectorDeSer_HierMetaData
    <Xml.Serialization.XmlArray("T_HIERARCHIES")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_S_HIER_DETAIL")>
    Dim HierDetail() As BExSelectorDeSer_HierDetail
End Structure
''' <summary>
''' Same item type and item element as SelSelectorDeSer_HierSearchResults. Only the wrapper
''' element, T_HIER_NODES or T_HIER_SEARCH_RESULTS, tells the two lists apart.
''' </summary>
Public Structure SelSelectorDeSer_HierNodeData
    <Xml.Serialization.XmlArray("T_HIER_NODES")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_S_HIERNODE")>
    Dim HierNodeDetail() As BExSelectorDeSer_HierNodeDetail
End Structure
Public Structure SelSelectorDeSer_HierPersValueSet
    Dim LOW_INT As String
    Dim LOW_EXT As String
    Dim HIGH_INT As String
    Dim HIGH_EXT As String
    Dim SIGN As String
    Dim OPT As String
    Dim NODE_IOBJNM As String
    Dim PERS_ID As String
    Dim NOT_UNIQUE As String
    Dim TXTLG As String
End Structure
Public Structure SelSelectorDeSer_HierSearchResults
    <Xml.Serialization.XmlArray("T_HIER_SEARCH_RESULTS")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_S_HIERNODE")>
    Dim HierNodeDetail() As BExSelectorDeSer_HierNodeDetail
End Structure
Public Structure SelSelectorDeSer_MetaDataTables
    <Xml.Serialization.XmlArray("T_META_DATA")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_SX_METADATA")>
    Dim MetaData() As BExSelectorDeSer_MetaData
    <Xml.Serialization.XmlArray("T_READ_MODES")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_S_READ_MODE")>
    Dim ReadMode() As BExSelectorDeSer_ReadMode
    <Xml.Serialization.XmlElement("T_OTHER_METADATA")>
    Dim OtherMetaData As BExSelectorDeSer_OtherMetaData


End Structure
''' <summary>
''' Data that needs to be routed to the view for one selector. Any serialized data that the model generates should have a strong connection to this structure, e.g. it
''' should be limited to the info that is sent to this structure.
''' </summary>
''' <remarks>This structure makes the content and format of data that can be sent to a view explicit. It also allows the model and the view to know exactly what
''' a view is supposed to render. All values and hierarchy nodes are grouped in collections in order to be compatible with all selector service and/or renderers. 
''' </remarks>
<Xml.Serialization.XmlRoot("PAGE")>
Public Structure SelSelectorDeSer_Page
    ''' <summary>
    ''' The root element must be PAGE. An array field stays Nothing when its wrapper element is
    ''' absent. The structure-typed fields are value types, so an absent element leaves them
    ''' with default members rather than Nothing.
    ''' </summary>
    <Xml.Serialization.XmlArray("T_SHLPRETURN")>
    <Xml.Serialization.XmlArrayItem("RSR_SX_SHLPRETURN")>
    Dim Values() As SelSelectorDeSer_Values
    <Xml.Serialization.XmlArray("T_DYNDATA_STRUCTURE")>
    <Xml.Serialization.XmlArrayItem("RSMD_RS_SH_IOBJNM_POS")>
    Dim ValuesStructArray() As SelSelectorDeSer_ValuesStruct
    <Xml.Serialization.XmlElement("S_USER_SETTINGS")>
    Dim UserSettings As SelSelectorDeSer_UserSettings
    <Xml.Serialization.XmlElement("S_PERS_VALUES")>
    Dim PersonalizedValues As SelSelectorDeSer_PersValues
    <Xml.Serialization.XmlElement("S_META_DATA")>
    Dim MetaDataTables As SelSelectorDeSer_MetaDataTables
    <Xml.Serialization.XmlElement("S_HIER_META_DATA")>
    Dim HierarchyMetaData As SelSelectorDeSer_HierMetaData
    <Xml.Serialization.XmlElement("S_HIER_NODES")>
    Dim HierarchyNodes As SelSelectorDeSer_HierNodeData
    <Xml.Serialization.XmlElement("S_HIER_SEARCH_RESULTS")>
    Dim HierarchySearchResultNodes As SelSelectorDeSer_HierSearchResults
End Structure
Public Structure SelSelectorDeSer_PersValueSet
    Dim VALUESET_TYPE As String
    Dim LOW_INT As String
    Dim LOW_INT_NC As String
    Dim HIGH_INT As String
    Dim HIGH_INT_NC As String
    Dim LOW_FLAG As String
    Dim HIGH_FLAG As String
    Dim SIGN As String
    Dim OPT As String
    Dim HIENM As String
    Dim HIEVERSION As String
    Dim HIEDATETO As String
    Dim NODE_IOBJNM As String
    Dim PERS_ID As String
    Dim VALUESET_ID As String
    Dim VALUESET_TEXT As String
    Dim TOOL_TYPE As String
    Dim LOW_EXT As String
    Dim LOW_EXT_NC As String
    Dim HIGH_EXT As String
    Dim HIGH_EXT_NC As String
    ''' <summary>
    ''' LOW_TEXT and HIGH_TEXT are nested elements holding TXTSH, TXTMD and TXTLG; being
    ''' structures, they are never Nothing.
    ''' </summary>
    Dim LOW_TEXT As SelSelectorDeSer_PersValueText
    Dim HIGH_TEXT As SelSelectorDeSer_PersValueText
End Structure
Public Structure SelSelectorDeSer_PersValueText
    Dim TXTSH As String
    Dim TXTMD As String
    Dim TXTLG As String
End Structure
Public Structure SelSelectorDeSer_PersValues
    Dim IOBJNM As String
    Dim VALUESETNM As String
    Dim HIENM As String
    <Xml.Serialization.XmlArray("T_PERS_VALUES")>
    <Xml.Serialization.XmlArrayItem("RSD_SX_PERS_VALUE")>
    Dim PersValues() As SelSelectorDeSer_PersValueSet
    ''' <summary>
    ''' Same item element and type as PersValues; the wrapper T_NON_TXT_VALUES decides which
    ''' list an entry lands in.
    ''' </summary>
    <Xml.Serialization.XmlArray("T_NON_TXT_VALUES")>
    <Xml.Serialization.XmlArrayItem("RSD_SX_PERS_VALUE")>
    Dim NonTextPersValues() As SelSelectorDeSer_PersValueSet

End Structure
Public Structure SelSelectorDeSer_ReadModeTable
    <Xml.Serialization.XmlElement("RSMD_RS_S_READ_MODE")>
    Dim ReadMode() As BExSelectorDeSer_ReadMode
End Structure
Public Structure SelSelectorDeSer_TValue
    Dim OBJNM As String
    Dim CHAVLEXT As String
End Structure

Public Structure SelSelectorDeSer_UserSettings
    Dim IOBJNM As String
    Dim HIENM As String
    Dim F4MODE As String
    ''' <summary>
    ''' Numeric-looking settings such as MAX_ROWS and START_LEVEL are kept as strings, so
    ''' deserialization does not check them.
    ''' </summary>
    Dim MAX_ROWS As String
    Dim START_LEVEL As String
    Dim START_MODE As String
    <Xml.Serialization.XmlArray("T_ATRLIST")>
    <Xml.Serialization.XmlArrayItem("RSVHS_S_ATRLIST")>
    Dim AttrSettings() As SelSelectorDeSer_AttrSettings
End Structure
''' <summary>
''' This structure contains the serialized values of the value help service.
''' </summary>
Public Structure SelSelectorDeSer_Values
    Dim CHAVL As String
    <Xml.Serialization.XmlArray("T_VALUE")>
    <Xml.Serialization.XmlArrayItem("RSR_SX_VALUE")>
    Dim TValues() As SelSelectorDeSer_TValue
End Structure

#End Region

#Region "Empty structures"
''' <summary>
''' This structure shows which data will be present in the template of the view.
''' </summary>
Public Structure SelSelectorDeSer_ValuesStruct
    Dim IOBJNM As String
    Dim ROLE As String
    Dim PRSNT As String
    ''' <summary>
    ''' POSITION is Int32: element text that is not a valid integer makes deserialization fail,
    ''' unlike the string fields.
    ''' </summary>
    Dim POSITION As Int32
End Structure

#End Region
