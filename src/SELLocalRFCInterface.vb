' Serves ISelRFCInterface calls from XML cache files on local disk. Each info object name has its
' own file holding a root element for that name, one child element per method name, and an
' "OutPut" child whose text is the stored result. SaveOutPut creates the file when needed and
' writes that text, and GetOutPut reads it back. SAPNetInterfaceGet returns the stored text
' unchanged, while SAPVariablesGet parses it as a DataSet and builds the variable tables from it.
Imports System.IO
Imports System.Xml


Public Class SELLocalRFCInterface
    Implements ISelRFCInterface

    ''' <summary>
    ''' Each cache path is this prefix, then the name, then ".xml", so the name "0MATERIAL" maps to
    ''' C:\SelectorCache\Cache_0MATERIAL.xml.
    ''' </summary>
    Private pFilePathPrefix As String = "C:\SelectorCache\Cache_"
    ''' <summary>
    ''' CreateXmlFile writes the literal "Cache_" plus the name as the root, so this value must stay
    ''' equal to it or SaveOutPut will not find the root element.
    ''' </summary>
    Private pDocumentNodePrefix As String = "Cache_"
    Private pRFCInterface As New SelRfcInterface

    Private Sub SaveOutPut(ByVal iInput As String, ByVal iOutPut As String, ByRef iRaw As Byte(), ByVal iInfoObjName As String, ByVal iMethodName As String)
        Try
            ' The file must exist before it is loaded; an existing file is left as it is.
            CreateXmlFile(iInfoObjName, iMethodName)
            Dim xmlDoc As New XmlDocument
            Using readXmlFile As New XmlTextReader(pFilePathPrefix & iInfoObjName & ".xml")
                readXmlFile.DtdProcessing = DtdProcessing.Prohibit
                xmlDoc.Load(readXmlFile)
            End Using
            Dim methodNode As XmlNode
            Dim infoObjNode As XmlNode
            Dim outPutNode As XmlNode
            ' If the root element has a different name, Item(0) gives Nothing and AppendChild
            ' below throws.
            infoObjNode = xmlDoc.GetElementsByTagName(pDocumentNodePrefix & iInfoObjName).Item(0)
            ' GetElementsByTagName searches the whole document, so the first element with this
            ' name anywhere is used, not only a child of the root.
            If xmlDoc.GetElementsByTagName(iMethodName).Count < 1 Then
                methodNode = xmlDoc.CreateNode(XmlNodeType.Element, iMethodName, "")
                infoObjNode.AppendChild(methodNode)
            Else
                methodNode = xmlDoc.GetElementsByTagName(iMethodName).Item(0)
            End If
            ' Reusing an existing OutPut node means a second save replaces the earlier text
            ' instead of adding a second node.
            outPutNode = GetNodebyName(methodNode, "OutPut")
            If outPutNode Is Nothing Then
                outPutNode = xmlDoc.CreateNode(XmlNodeType.Element, "OutPut", "")
                methodNode.AppendChild(outPutNode)
            End If
            ' InnerText escapes markup, so an XML string is stored as plain text and comes back
            ' unchanged through InnerText in GetOutPut.
            outPutNode.InnerText = iOutPut
            ' The whole file is overwritten with the serialized document on a single line.
            Using writeXmlFile As New StreamWriter(pFilePathPrefix & iInfoObjName & ".xml")
                writeXmlFile.WriteLine(xmlDoc.OuterXml)
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children are searched; the first match wins, and Nothing means there is no
    ''' match.
    ''' </summary>
    Private Function GetNodebyName(ByVal iParent As XmlNode, ByVal iName As String) As XmlNode
        For Each node As XmlNode In iParent.ChildNodes
            If node.Name = iName Then
                Return node
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the result text of one method from the name's cache file. eOutPut is left unchanged
    ''' when the method element or its OutPut child is absent. If the file does not exist, the load
    ''' fails and the exception reaches the caller.
    ''' </summary>
    Private Sub GetOutPut(ByVal iInput As String, ByRef eOutPut As String, ByRef eRaw As Byte(), ByVal iInfoObjName As String, ByVal iMethodName As String)
        Dim methodNode As XmlNode = Nothing
        Try
            Dim xmlDoc As New XmlDocument
            Using readXmlFile As New XmlTextReader(pFilePathPrefix & iInfoObjName & ".xml")
                readXmlFile.DtdProcessing = DtdProcessing.Prohibit
                xmlDoc.Load(readXmlFile)
            End Using

            If xmlDoc.GetElementsByTagName(iMethodName).Count >= 1 Then
                methodNode = xmlDoc.GetElementsByTagName(iMethodName).Item(0)
            End If
            Dim outPutNode As XmlNode = Nothing
            If methodNode IsNot Nothing Then outPutNode = GetNodebyName(methodNode, "OutPut")
            If Not outPutNode Is Nothing Then
                eOutPut = outPutNode.InnerText
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Private Sub CreateXmlFile(ByVal iInfoObjName As String, ByVal iMethodName As String)
        If Not (System.IO.File.Exists(pFilePathPrefix & iInfoObjName & ".xml")) Then
            Dim xmlWriter As New XmlTextWriter(pFilePathPrefix & iInfoObjName & ".xml", Nothing)
            xmlWriter.Indentation = 4
            xmlWriter.WriteStartDocument()
            xmlWriter.WriteComment("This Is A Cache document")
            xmlWriter.WriteStartElement("Cache_" & iInfoObjName)

            xmlWriter.WriteStartElement(iMethodName)
            xmlWriter.WriteEndElement()

            xmlWriter.WriteEndElement()
            xmlWriter.WriteEndDocument()
            xmlWriter.Flush()
            xmlWriter.Close()
        End If
    End Sub

    ''' <summary>
    ''' Returns the cached text for the name and method pair whatever iInput holds, so different
    ''' inputs for the same pair give the same output.
    ''' </summary>
    Public Sub SAPNetInterfaceGet(ByVal iInput As String, ByRef eOutPut As String, ByRef eRaw As Byte(), Optional ByVal iInfoObjName As String = "Dummy", Optional ByVal iMethodname As String = "SAPNetInterfaceGet") Implements ISelRFCInterface.SAPNetInterfaceGet
        GetOutPut(iInput, eOutPut, eRaw, iInfoObjName, iMethodname)
    End Sub

    Public Sub SAPVariablesGet(ByRef itParams As com.sap.bi.et.Communication.RZX0.RSZX_IPAR_VAR_GETTable, ByRef etParams As com.sap.bi.et.Communication.RZX0.RSZX_EPAR_VAR_GETTable, ByRef etValueVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etHNodeVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etHierVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etVersVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etDateVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef eSubRc As Integer, ByVal iInitTables As Boolean) Implements ISelRFCInterface.SAPVariablesGet
        ' The cache file of the characteristic keeps under "SAPVariablesGet" a data set with one
        ' table a variable kind (VALUEVARS, HNODEVARS, HIERVARS, VERSVARS, DATEVARS), columns as
        ' the RSZX_VARIABLES fields; a kind is read when itParams asks for it.
        Dim lOutPut As String = ""
        Dim lCache As New DataSet
        ' The first row's CHANM picks the cache file, so itParams must hold at least one row.
        GetOutPut(Nothing, lOutPut, Nothing, itParams.Item(0).CHANM, "SAPVariablesGet")
        ' With no stored text the DataSet has no tables, and every variable table below comes back
        ' empty.
        If lOutPut <> "" Then lCache.ReadXml(New StringReader(lOutPut))
        etParams = New com.sap.bi.et.Communication.RZX0.RSZX_EPAR_VAR_GETTable
        etValueVars = GetVariables(lCache, "VALUEVARS", itParams.Item(0).VALUEVARS)
        etHNodeVars = GetVariables(lCache, "HNODEVARS", itParams.Item(0).HNODEVARS)
        etHierVars = GetVariables(lCache, "HIERVARS", itParams.Item(0).HIERVARS)
        etVersVars = GetVariables(lCache, "VERSVARS", itParams.Item(0).VERSVARS)
        etDateVars = GetVariables(lCache, "DATEVARS", itParams.Item(0).DATEVARS)
        ' Always reports success, even when nothing was found in the cache.
        eSubRc = 0
    End Sub

    ''' <summary>
    ''' Builds one variable table from the cached table of the kind named by iKind. The rows are
    ''' read only when iAsked is "X" and that table exists; otherwise the result is an empty table.
    ''' </summary>
    Private Function GetVariables(ByVal iCache As DataSet, ByVal iKind As String, ByVal iAsked As String) As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable
        Dim lVariables As New com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable
        If iAsked <> "X" OrElse Not iCache.Tables.Contains(iKind) Then Return lVariables
        For Each lRow As DataRow In iCache.Tables(iKind).Rows
            ' A missing column reads as an empty string, and a DBNull value also becomes an empty
            ' string through ToString, so partial cache tables still load.
            Dim lField As Func(Of String, String) = Function(iName) If(lRow.Table.Columns.Contains(iName), lRow(iName).ToString, "")
            lVariables.Add(New com.sap.bi.et.Communication.RZX0.RSZX_VARIABLES With {.VARUNIID = lField("VARUNIID"), .VNAM = lField("VNAM"), .TEXT = lField("TEXT"), _
                .VPARSEL = lField("VPARSEL"), .CONTEXT_FREE = lField("CONTEXT_FREE"), .VPROCTP = lField("VPROCTP"), .FLAGR = lField("FLAGR")})
        Next
        Return lVariables
    End Function

End Class
