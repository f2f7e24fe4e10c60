' Defines value-type records that System.Xml.Serialization fills from XML. Each public field maps
' to an element of the same name, case-sensitively, unless an XmlElement or XmlArray attribute
' gives another name. MetaData nests seven SupportedFormat records, and SupportedFormat holds a
' string array, so one MetaData element reads a whole nested subtree. Nearly every field keeps the
' raw element text as a string, so callers must interpret flags and dates themselves.
Imports System.Xml.Serialization

Public Structure BExSelectorDeSer_HierDetail
    Public HIESID As String
    Public SVER As String
    Public HIEID As String
    Public HIENM As String
    Public HIETYPE As String
    Public VERSION As String
    Public DATETO As String
    Public DATEFROM As String
    Public LOGSYS As String
    Public HIENDTFL As String
    Public TXTLG As String
    ''' <summary>
    ''' STARTLEVEL is the only numeric field in these records, so its element text must parse as an
    ''' integer or deserialization fails; the string fields accept any text.
    ''' </summary>
    Public STARTLEVEL As Integer
End Structure

Public Structure BExSelectorDeSer_HierNodeDetail
    Public NODEKEY As String
    Public RELATKEY As String
    Public CHAVL As String
    Public CHAVL_EXT As String
    Public TXTLG As String
    Public NIOBJNM As String
    Public NTYPEID As String
    Public IS_NODE As String
End Structure

Public Structure BExSelectorDeSer_MetaData
    Public IOBJNM As String
    Public IOBJ_TEXT As String
    Public ROLE As String
    Public IS_TIME_DEP As String
    Public IS_COMPOUND As String
    ''' <summary>
    ''' The seven SupportedFormat members are read from the element names in their attributes, so
    ''' renaming a field leaves the XML mapping unchanged, but editing an attribute name breaks it.
    ''' </summary>
    <XmlElement("SX_INT_FORMAT")>
    Public InternalFormat As BExSelectorDeSer_SupportedFormat
    <XmlElement("SX_EXT_FORMAT")>
    Public ExternalFormat As BExSelectorDeSer_SupportedFormat
    <XmlElement("SX_INT_NC_FORMAT")>
    Public InternalNCFormat As BExSelectorDeSer_SupportedFormat
    <XmlElement("SX_EXT_NC_FORMAT")>
    Public ExternalNCFormat As BExSelectorDeSer_SupportedFormat
    Public TXT_LANGU_DEP As String
    Public TXT_TIME_DEP As String
    <XmlElement("SX_TXTSH_EXISTS")>
    Public ShortText As BExSelectorDeSer_SupportedFormat
    <XmlElement("SX_TXTMD_EXISTS")>
    Public MediumText As BExSelectorDeSer_SupportedFormat
    <XmlElement("SX_TXTLG_EXISTS")>
    Public LongText As BExSelectorDeSer_SupportedFormat
    Public CONV_EXISTS As String
    Public VALUEHELP_ALLOWED As String
    Public SUPPORTS_TREX As String
    Public AUTHORIZED As String
End Structure

Public Structure BExSelectorDeSer_OtherMetaData
    Public INFOPROV As String
    Public IOBJNM As String
    Public IOBJTP As String
    Public CHABASNM As String
    Public CMPSTA As String
    Public ATTRIBFL As String
    Public HIETABFL As String
    Public HIEVERFL As String
    Public HIETJOINFL As String
    Public HIENMTFL As String
    Public HIENDTFL As String
    Public LOWERCASE As String
    Public DATATP As String
    Public CHACONST As String
    Public F4DEFAULT As String
    Public F4QUERYEXEC As String
    Public CHAPRSNT As String
End Structure

Public Structure BExSelectorDeSer_ReadMode
    Public READ_MODE As String
    Public TEXT As String
End Structure

Public Structure BExSelectorDeSer_SupportedFormat
    ''' <summary>
    ''' The array is read from a T_SUPPORTED_SELOPTS wrapper element, and each RALDB_OPTI child
    ''' inside it becomes one string entry.
    ''' </summary>
    <XmlArray("T_SUPPORTED_SELOPTS"), XmlArrayItem("RALDB_OPTI")>
    Public SupportedSelOpts() As String
    Public SUPPORTS_SORTING As String
    Public SUPPORTS_RETURN As String
    Public SUPPORTS_SELECTION As String
End Structure
