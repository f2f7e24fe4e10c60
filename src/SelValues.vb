' Turns an XML string into ADO.NET data and supplies column names for it. SelDataSet parses the
' string, keeps only the first PAGE element and lets DataSet infer tables and columns from it.
' FirstItem then wraps the first table in a SelDataTable together with an info object name.
' SelDataTable and SelDataColumns build column names by joining a prefix (IOBJ_, ATTR_ or COMP_),
' a name and a suffix such as _INT or _TXTSH. SelVHParameters holds one Sel_VHParameters tree,
' whose attributes set the element names XmlSerializer uses for each field.
Imports BExCommon.GlobalHelper

''' <summary>
''' Wraps one DataSet, filled in the constructor and extendable through ReadXml.
''' </summary>
Public Class SelDataSet
    Inherits Object

#Region "Member"
Private pDataSet As DataSet
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Any failure, from an empty string to XML with no PAGE element, surfaces as a
    ''' SelSelectorException wrapping the original exception.
    ''' </summary>
    Friend Sub New(ByVal iString As String)
        MyBase.New()
        Try
            pDataSet = New DataSet

            iString = SELConvert.DeleteControlCharactersInString(iString)

            Dim cXmlDoc As New Xml.XmlDocument()
            ' With no resolver set, neither this document nor the reader below fetches external
            ' DTDs or entities.
            cXmlDoc.XmlResolver = Nothing
            cXmlDoc.LoadXml(iString)
            ' Takes the first PAGE element anywhere in the document; if there is none, Item(0)
            ' gives Nothing and reading OuterXml on the next line fails.
            Dim cXmlNode As Xml.XmlNode = cXmlDoc.GetElementsByTagName("PAGE").Item(0)
            ' Reading the node's OuterXml as an element fragment means that only the PAGE subtree
            ' becomes tables, not the rest of the document.
            Dim cXmlReader As New Xml.XmlTextReader(cXmlNode.OuterXml, Xml.XmlNodeType.Element, Nothing)
            cXmlReader.XmlResolver = Nothing
            ' InferSchema derives tables and columns from the element nesting, so column names and
            ' order follow the XML as received.
            pDataSet.ReadXml(cXmlReader, XmlReadMode.InferSchema)
        Catch e As Exception
            Throw New SelSelectorException(e)
        End Try
    End Sub


#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Only table 0 is wrapped, and the name is attached without being checked against the table.
    ''' With no tables, the function ends without a Return and yields Nothing.
    ''' </summary>
    Public Function FirstItem(ByVal iInfoObjectName As String) As SelDataTable
        If pDataSet.Tables.Count > 0 Then
            Return New SelDataTable(pDataSet.Tables.Item(0), iInfoObjectName)
        End If
    End Function

    ''' <summary>
    ''' Reads further XML into the same DataSet, so new tables or rows join those from the
    ''' constructor; the return value is the mode that DataSet actually used.
    ''' </summary>
    Public Function ReadXml(ByVal iXmlReader As Xml.XmlReader, ByVal iMode As System.Data.XmlReadMode) As System.Data.XmlReadMode
        Return pDataSet.ReadXml(iXmlReader, iMode)
    End Function
#End Region


End Class

''' <summary>
''' Pairs a DataTable with an info object name. The IOBJ_ names embed the stored name, so name X
''' gives IOBJ_X_INT or IOBJ_X_TXTLG. The ATTR_ names embed the caller's attribute name instead.
''' </summary>
Public Class SelDataTable

#Region "Members"
Private pDataTable As DataTable
    Private pInfoObjectName As String

#End Region

#Region "Constructors"

Friend Sub New(ByVal iDataTable As DataTable, ByVal iInfoObjectName As String)
        pDataTable = iDataTable
        pInfoObjectName = iInfoObjectName
    End Sub

#End Region

#Region "Public Methods"

    Public ReadOnly Property GetObjName() As String
        Get
            Return pInfoObjectName
        End Get
    End Property

#Region " Column Names "

    ''' <summary>
    ''' _NC follows the _INT suffix, so name X gives IOBJ_X_INT_NC.
    ''' </summary>
    Public ReadOnly Property IntNonConcatenatedColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_INT_NC"
        End Get
    End Property

    Public ReadOnly Property IntColumnName() As String
    Get
            Return "IOBJ_" & pInfoObjectName & "_INT"
    End Get
    End Property

    Public ReadOnly Property ExtColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_EXT"
        End Get
    End Property

    Public ReadOnly Property TextShortColumnName() As String
    Get
            Return "IOBJ_" & pInfoObjectName & "_TXTSH"
    End Get
    End Property

    Public ReadOnly Property TextMediumColumnName() As String
    Get
            Return "IOBJ_" & pInfoObjectName & "_TXTMD"
    End Get
    End Property

    Public ReadOnly Property TextLongColumnName() As String
    Get
            Return "IOBJ_" & pInfoObjectName & "_TXTLG"
    End Get
    End Property

#Region " Attributes "

    ''' <summary>
    ''' As the default property, table("Y") returns the column name ATTR_Y_INT, not a cell value.
    ''' </summary>
    Default Public ReadOnly Property AttrIntColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_INT"
        End Get
    End Property

    Public ReadOnly Property AttrIntNonConcatenatedColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_INT_NC"
        End Get
    End Property

    Public ReadOnly Property AttrExtColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_EXT"
        End Get
    End Property

    Public ReadOnly Property AttrTextShortColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTSH"
        End Get
    End Property

    Public ReadOnly Property AttrTextMediumColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTMD"
        End Get
    End Property

    Public ReadOnly Property AttrTextLongColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTLG"
        End Get
    End Property

#End Region

#End Region

#End Region

#Region "Properties"

    ''' <summary>
    ''' Returns the wrapped table itself, so renames or edits made through it act on the table
    ''' inside the DataSet.
    ''' </summary>
    Public ReadOnly Property DataTable() As DataTable
        Get
            Return pDataTable
        End Get
    End Property

#End Region

#Region "Public methods"

    ''' <summary>
    ''' Renames the columns by position. Column i takes the value stored under the integer key i +
    ''' 1, so the dictionary must use keys 1 to Count. A failed rename is passed on to the caller.
    ''' </summary>
    Public Sub ImportColumnNames(ByVal iColumnNames As System.Collections.IDictionary)
        ' The table needs at least as many columns as the dictionary has entries. Renames run in
        ' order, so giving column 0 a name still held by column 1 fails with
        ' DuplicateNameException before column 1 is renamed. Example: {1: A, 2: B} renames columns
        ' 0 and 1 to A and B.
        For i As Integer = 0 To iColumnNames.Count - 1
            Try
                pDataTable.Columns.Item(i).ColumnName = CStr(iColumnNames(i + 1))
            Catch eEx As Exception
                Throw
            End Try
        Next
    End Sub

#End Region

End Class

''' <summary>
''' Builds the same IOBJ_ and ATTR_ names as SelDataTable without needing a table, plus an _EXT_NC
''' form and the COMP_ names. The properties the two classes share yield identical strings, so a
''' change to one pattern belongs in both.
''' </summary>
Public Class SelDataColumns

#Region "Members"
Private pInfoObjectName As String
#End Region

#Region "Constructor"

    Friend Sub New(ByVal iInfoObjectName As String)
        pInfoObjectName = iInfoObjectName
    End Sub

#End Region

#Region "public properties"


    Public ReadOnly Property GetObjName() As String
        Get
            Return pInfoObjectName
        End Get
    End Property

#Region " Column Names "

    Public ReadOnly Property IntNonConcatenatedColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_INT_NC"
        End Get
    End Property

    Public ReadOnly Property IntColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_INT"
        End Get
    End Property

    Public ReadOnly Property ExtColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_EXT"
        End Get
    End Property

    ''' <summary>
    ''' Only this class offers the _EXT_NC form; X gives IOBJ_X_EXT_NC.
    ''' </summary>
    Public ReadOnly Property ExtNonConcatenatedColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_EXT_NC"
        End Get
    End Property

    Public ReadOnly Property TextShortColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_TXTSH"
        End Get
    End Property

    Public ReadOnly Property TextMediumColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_TXTMD"
        End Get
    End Property

    Public ReadOnly Property TextLongColumnName() As String
        Get
            Return "IOBJ_" & pInfoObjectName & "_TXTLG"
        End Get
    End Property

#Region " Attributes "

    ''' <summary>
    ''' As the default property, cols("Y") gives ATTR_Y_INT.
    ''' </summary>
    Default Public ReadOnly Property AttrIntColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_INT"
        End Get
    End Property

    Public ReadOnly Property AttrIntNonConcatenatedColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_INT_NC"
        End Get
    End Property

    Public ReadOnly Property AttrExtColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_EXT"
        End Get
    End Property

    Public ReadOnly Property AttrTextShortColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTSH"
        End Get
    End Property

    Public ReadOnly Property AttrTextMediumColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTMD"
        End Get
    End Property

    Public ReadOnly Property AttrTextLongColumnName(ByVal iAttributeName As String) As String
        Get
            Return "ATTR_" & iAttributeName & "_TXTLG"
        End Get
    End Property

#End Region

#Region " Compounds "

    ''' <summary>
    ''' COMP_ names use only the given name, so CompIntColumnName("Y") gives COMP_Y_INT.
    ''' </summary>
    Public ReadOnly Property CompIntColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_INT"
        End Get
    End Property

    Public ReadOnly Property CompIntNonConcatenatedColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_INT_NC"
        End Get
    End Property

    Public ReadOnly Property CompExtColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_EXT"
        End Get
    End Property

    Public ReadOnly Property CompTextShortColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_TXTSH"
        End Get
    End Property

    Public ReadOnly Property CompTextMediumColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_TXTMD"
        End Get
    End Property

    Public ReadOnly Property CompTextLongColumnName(ByVal iAttributeName As String) As String
        Get
            Return "COMP_" & iAttributeName & "_TXTLG"
        End Get
    End Property

#End Region

#End Region

    ''' <summary>
    ''' A fixed string, the same for every instance whatever pInfoObjectName holds.
    ''' </summary>
    Public ReadOnly Property NodeInfoObjName() As String
        Get
            Return "NodeIObjName"
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Adds nothing to DataView beyond a Friend constructor, so instances are created only inside this
''' assembly but are used like any DataView.
''' </summary>
Public Class SelDataView
    Inherits DataView

#Region "Member Variables"
#End Region

#Region "Constructors"

    Friend Sub New(ByVal iDataTable As DataTable)
        MyBase.New(iDataTable)
    End Sub

#End Region

#Region "Properties"
#End Region

#Region "Methods"
#End Region

#Region "Event Handlers"
#End Region

#Region "Helper methods"
#End Region

#Region "Inner classes"
#End Region

End Class

''' <summary>
''' Holds a Sel_VHParameters value given at construction and hands it out through the Friend
''' VHParameters property.
''' </summary>
Public Class SelVHParameters


    Public Sub New(ByVal iSelVHParameters As Sel_VHParameters)
        pSelVHParameters = iSelVHParameters
    End Sub

#Region "Members"
    ''' <summary>
    ''' The F4 parameters
    ''' </summary>
    ''' <remarks></remarks>
    Private pSelVHParameters As Sel_VHParameters

#End Region


#Region "VHParameters Structure"
    ''' <summary>
    ''' Serialized with F4_PARAMETERS as the root element. Fields without attributes use their own
    ''' names as element names, so IOBJNM becomes &lt;IOBJNM&gt;. Hierarchies is read as
    ''' &lt;VAR_TX_HIERARCHY&gt; holding one &lt;RRX_XLS_DIM&gt; per element.
    ''' </summary>
    <Xml.Serialization.XmlRoot("F4_PARAMETERS")> _
    Structure Sel_VHParameters
        <Xml.Serialization.XmlElement("VAR_ID")> Public VAR_ID As Sel_VarId
        Public IOBJNM As String
        Public F4_TYPE As String
        Public F4_MODE As String
        Public PRSNT1 As String
        Public INFOPROV As String
        Public KEY_DATE As String
        <Xml.Serialization.XmlArray("VAR_TX_HIERARCHY"), Xml.Serialization.XmlArrayItem("RRX_XLS_DIM")> Public Hierarchies() As Sel_Hierarchy
        <Xml.Serialization.XmlArray("VAR_TX_SELDR"), Xml.Serialization.XmlArrayItem("RSDD_SX_SELDR")> Public SelDr() As Sel_SelDr
    End Structure
#End Region

#Region "Variable ID structure"
    Structure Sel_VarId
        Public VNAM As String
        Public HANDLE As String
    End Structure
#End Region

#Region "Hierarchy structure"
    Structure Sel_Hierarchy
        Public HIENM As String
        Public HIENMFLAG As String
        Public VERSION As String
        Public VERSIONFLAG As String
        Public DATETO As String
        Public DATETOFLAG As String
        ''' <summary>
        ''' Integer fields must hold whole numbers in the XML, or XmlSerializer fails to read the
        ''' document.
        ''' </summary>
        Public HIESID As Integer
        Public SVER As String
    End Structure
#End Region

#Region "Select direction structure"
    Structure Sel_SelDr
        Public FEMS As String
        Public CHANM As String
        Public CHANMID As Integer
        Public SID As Integer
        Public SELTYP As String
        Public CUM_USED As String
        Public NCUM_USED As String
        Public FEMSN As String
        Public FDIBFL As String
        Public CONSTSEL As String
        Public STRUC As String
        Public LOCK As String
        ''' <summary>
        ''' EQSID wraps one RRSI_TS_EQSID element per Sel_Sids.
        ''' </summary>
        <Xml.Serialization.XmlArray("EQSID"), Xml.Serialization.XmlArrayItem("RRSI_TS_EQSID")> Public EqSids() As Sel_Sids
        ''' <summary>
        ''' NODEDR names both this element and the array inside Sel_NodeDescription, so node entries
        ''' nest as &lt;NODEDR&gt;&lt;NODEDR&gt;&lt;RSDD_TS_NODEDR&gt;.
        ''' </summary>
        <Xml.Serialization.XmlElement("NODEDR")> Public NODEDR As Sel_NodeDescription
        ''' <summary>
        ''' RANGE nests the same way: &lt;RANGE&gt;&lt;RANGE&gt;&lt;RRRANGESID&gt;.
        ''' </summary>
        <Xml.Serialization.XmlElement("RANGE")> Public RANGE As Sel_Range
        <Xml.Serialization.XmlArray("TABLDR"), Xml.Serialization.XmlArrayItem("RSDD_T_TABLDR")> Public TableDr() As Sel_TablDr
    End Structure
#End Region

#Region "Sids strucure"
    Structure Sel_Sids
        Public RSSID As Integer
    End Structure
#End Region

#Region "Table description structure"
    Structure Sel_TablDr
        Public TABLNM As String
        Public TABFIELD As String
        Public KEYFL As String
    End Structure
#End Region

#Region "Node description structure"
    Structure Sel_NodeDescription
        Public HIESID As Integer
        Public SVER As String
        Public RESOLVE As String
        Public HIEUNIQUE As String
        Public BUFL As String
        Public MAXLEVEL As Integer
        Public RETURNL_C As Integer
        Public EXCL As String
        <Xml.Serialization.XmlArray("NODEDR"), Xml.Serialization.XmlArrayItem("RSDD_TS_NODEDR")> Public NodeDrs() As Sel_NodeDr
    End Structure
#End Region

#Region "Node direction structure"
    Structure Sel_NodeDr
        Public SNID As Integer
        Public NODELEVEL As Integer
        Public SID As Integer
        Public RETURNLEVEL As Integer
        Public HIESID As Integer
        Public SVER As Integer
        Public FLAG As String
    End Structure
#End Region

#Region "Range structure"
    Structure Sel_Range
        Public KEYFL1 As String
        <Xml.Serialization.XmlArray("RANGE"), Xml.Serialization.XmlArrayItem("RRRANGESID")> Public Range() As Sel_RangeSID
    End Structure
#End Region

#Region "Range SID structure"
    Structure Sel_RangeSID
        Public SIGN As String
        Public OPT As String
        Public LOW As String
        Public HIGH As String
        Public SIDLOW As Integer
        Public SIDHIGH As Integer
        Public LOWFLAG As String
        Public HIGHFLAG As String
        Public KEYFL As String
    End Structure
#End Region


    ''' <summary>
    ''' Sel_VHParameters is a structure, so each read returns a copy and changing its fields leaves
    ''' the stored value as it was. The arrays inside the copy, however, are shared with the stored
    ''' value.
    ''' </summary>
    Friend ReadOnly Property VHParameters() As Sel_VHParameters
        Get
            Return pSelVHParameters
        End Get
    End Property

End Class
