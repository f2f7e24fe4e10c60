' Wraps backend remote function calls for a selector: each public method checks that the
' CommunicationFactory connection is up, forwards its tables to the matching RZX0 or RSR_XLS_RFC
' call, and reads back a return code or a message table. FillErrorObjectFromR3 turns a nonzero
' return code below 100 into a message box, taking the last message the backend reports and
' choosing the box style from its type letter. The member-text methods build one-row request
' tables, copy the caller's dependency rows into a new local table, and copy the first returned
' member into the ByRef outputs. SAPNetInterfaceGet logs the call, rewrites the XML encoding
' declaration of the reply, and shows backend messages; on an RFC exception it may log off and
' rethrow. SAPVariablesGet and SAPNetInterfaceGet are instance members implementing
' ISelRFCInterface, and the other public methods are shared.
Imports com.sap.bi.et.Communication

Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExMsg
Imports com.sap.bi.et.Communication.RZX0

''' <summary>
''' Summary of SelRfcInterface.
''' </summary>
Public Class SelRfcInterface
    Implements ISelRFCInterface
    ''' <summary>
    ''' Source name written into every log entry made by SAPNetInterfaceGet.
    ''' </summary>
    Private Const cClassName As String = "SelRfcInterface"
    Private Const RBcColMsgRowNo As String = "ZEILE"
    Private Const RBcColMsgType As String = "MSGTY"
    Private Const RBcColMsgContent As String = "TEXT"
    Private Const RBcColMsgClass As String = "ARBGB"
    Private Const RBcColMsgNumber As String = "TXTNR"
    ''' <summary>
    ''' Single-letter message types compared with MSGTY in FillErrorObjectFromR3: error and abort
    ''' set eIsAllowed to False, while warning, success and info set it to True.
    ''' </summary>
    Private Const RBcMsgError As String = "E"
    Private Const RBcMsgWarning As String = "W"
    Private Const RBcMsgAbort As String = "A"
    Private Const RBcMsgInfo As String = "I"
    Private Const RBcMsgSuccess As String = "S"

    ''' <summary>
    ''' Shows one message box for a failed backend call. eErrorObject is always reset to Nothing,
    ''' iErrorTitle becomes the box caption, and eIsAllowed reports whether the message type lets
    ''' the caller go on.
    ''' </summary>
    Private Shared Sub FillErrorObjectFromR3(ByRef eIsAllowed As Boolean, Optional ByVal iSubrc As Integer = 0, Optional ByRef eErrorObject As Object = Nothing, Optional ByVal iErrorTitle As String = "")
        Dim lErrTable As RZX0.RRX_MESGTable
        Dim lErrorText, lErrorType As String
        Dim lErr As Integer

        ' A return code of 100 or more returns at once, with no box and with eIsAllowed left as it
        ' was passed.
        If iSubrc >= 100 Then
            Exit Sub
        End If
        ' Messages are only fetched when the connection reports a server version. Otherwise lErr
        ' stays 0 and lErrTable stays Nothing, so the generic text below is used.
        If CommunicationFactory.SAPConnection.ServerVersion <> "" Then
            CommunicationFactory.RZX0.rszxMessagesGet("1", lErrTable, lErr)
        End If
        If lErr = 0 AndAlso lErrTable IsNot Nothing AndAlso lErrTable.Count <> 0 Then
            If lErrTable.Count > 0 Then
                ' Only the last row counts: if three messages come back, row index 2 supplies the
                ' type and the text.
                With lErrTable.Item(lErrTable.Count - 1)
                    Dim lErrClass As String = .ARBGB
                    Dim lErrNr As String = .TXTNR
                    lErrorType = .MSGTY
                    lErrorText &= .TEXT
                End With
            End If
        End If
        ' Len of a Nothing string is 0, so an empty or missing type falls back to an error with a
        ' fixed text.
        If Len(lErrorType) <= 0 Then
            lErrorType = RBcMsgError
            lErrorText = "Operation failed! No detailed error information from backend available"
        End If

        eErrorObject = Nothing
        ' A type letter outside the five constants shows no box and leaves eIsAllowed unchanged.
        Select Case lErrorType
            Case RBcMsgAbort
                MsgBox(lErrorText, MsgBoxStyle.Critical, iErrorTitle)
                eIsAllowed = False
            Case RBcMsgError
                MsgBox(lErrorText, MsgBoxStyle.Exclamation, iErrorTitle)
                eIsAllowed = False
            Case RBcMsgWarning, RBcMsgSuccess, RBcMsgInfo
                eIsAllowed = True
                MsgBox(lErrorText, MsgBoxStyle.Information, iErrorTitle)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Reads one info object by name and returns its long text, its component tables and the
    ''' backend return code.
    ''' </summary>
    Public Shared Sub SAPSingleInfoObjectGet(ByVal iObjName As String, ByVal iObjVers As String, _
                                             ByRef eTextLong As String, ByRef etCobPro As RZX0.RSZ_X_COBPROTable, _
                                             ByRef etIObjCmp As RZX0.RSZ_X_IOBJ_CMPTable, ByRef eSubRc As Integer)

        Dim lInput As New RZX0.RSZX_INFO_OBJECT
        Dim lIObjects As New RZX0.RSZX_INFO_OBJECTTable
        Dim lIsAllowed As Boolean

        lInput.NAME = iObjName
        lIObjects.Add(lInput)
        ' When there is no connection, eSubRc keeps the caller's value, so a nonzero value passed
        ' in still leads to the error box below.
        If CommunicationFactory.Connected Then
            CommunicationFactory.RZX0.rszxSingleInfoObjectGet(lIObjects, etCobPro, etIObjCmp, eSubRc)
            ' The long text comes from the first COBPRO row and is read only after a zero return
            ' code.
            If eSubRc = 0 Then eTextLong = etCobPro.Item(0).TXTLG
        End If
        If eSubRc <> 0 Then
            ' The allowed flag filled here is not passed back to the caller.
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_SINGLEIOBJ_GET", "Reading data for info object"))
        End If
    End Sub
    ''' <summary>
    ''' Fetches characteristic values. Note that the call takes etAtrValues before etValues, the
    ''' reverse of this method's parameter order, so keep that mapping when editing.
    ''' </summary>
    Public Shared Sub SAPValuesGet(ByVal itParams As RZX0.RSZX_IPAR_VAL_GETTable, ByRef itAttriNm As RZX0.RSZX_ATTRINMTable, ByRef itSelOpt As RZX0.RSZX_SELOPTTable, _
                                   ByRef etParams As RZX0.RSZX_EPAR_VAL_GETTable, ByRef etValues As RZX0.RSZX_CHAVLKEYTEXTTable, ByRef etAtrValues As RZX0.RSZX_VALUESTable, _
                                   ByRef eSubRc As Integer, ByVal iInitTables As Boolean)
        Dim lIsAllowed As Boolean

        If CommunicationFactory.Connected Then
            CommunicationFactory.RZX0.rszxValuesGet(itParams, itAttriNm, itSelOpt, etParams, etAtrValues, etValues, eSubRc)
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_VALGET", "Reading Characteristic Values"))
        End If
    End Sub

    Public Shared Sub SAPHierLevelGet(ByRef itParams As RZX0.RSZX_IPAR_HLVL_GETTable, ByRef etParams As RZX0.RSZX_EPAR_HLVL_GETTable, _
                                      ByRef etHValues As RZX0.RSZX_HVALUESTable, ByRef eSubRc As Integer, ByVal iInitTables As Boolean)
        Dim lIsAllowed As Boolean

        If CommunicationFactory.Connected Then
            ' When iInitTables is True the hierarchy call is skipped. eSubRc then keeps its
            ' incoming value and can still raise the error box.
            If iInitTables = False Then
                CommunicationFactory.RZX0.rszxHierlevelGet(itParams, etParams, etHValues, eSubRc)
            End If
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_HLVLGET", "Reading Hierarchy Level"))
        End If
    End Sub
    ''' <summary>
    ''' Reads the attributes and hierarchies offered for the selector in one call and reports
    ''' failures through FillErrorObjectFromR3.
    ''' </summary>
    Public Shared Sub SAPInfo4SelectorGet(ByRef itParams As RZX0.RSZX_IPAR_I4SEL_GETTable, ByRef etParams As RZX0.RSZX_EPAR_I4SEL_GETTable, _
                                          ByRef etAttributes As RZX0.RSZX_ATTRIBUTETable, ByRef etHierarchies As RZX0.RSZX_HIERARCHYTable, _
                                          ByRef eSubRc As Integer, ByVal iInitTables As Boolean)
        Dim lIsAllowed As Boolean

        If CommunicationFactory.Connected Then
            CommunicationFactory.RZX0.rszxInfo4SelectorGet(itParams, etParams, etAttributes, etHierarchies, eSubRc)
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_I4SELGET", "Reading hierarchies and attributes"))
        End If
    End Sub
    ''' <summary>
    ''' Converts one external member value. cMemberExt is both input and output, and this method
    ''' shows no error box, so the caller must check eSubRc.
    ''' </summary>
    Public Shared Sub SAPMemberTextGet(ByVal iCheckExistance As Boolean, ByVal iIObjNm As String, ByVal iLangu As String, ByRef cMemberExt As String, ByRef eTxtlg As String, _
                                       ByRef eMemberInt As String, ByRef ctDep As RZX0.RSRDEPTable, ByRef eSubRc As Integer)
        Dim lIParams As New RZX0.RSZX_IPAR_MMTEXT_GETTable, lEParams As New RZX0.RSZX_EPAR_MMTEXT_GETTable
        Dim ltMembers As New RZX0.RSZX_MEMBERTable, lIPar As New RZX0.RSZX_IPAR_MMTEXT_GET
        Dim lMember As New RZX0.RSZX_MEMBER, ltDep As New RZX0.RSRDEPTable, lDep As RZX0.RSRDEP

        'supported by interface version 1.1
        If CommunicationFactory.Connected Then
            lIParams = New RZX0.RSZX_IPAR_MMTEXT_GETTable
            lEParams = New RZX0.RSZX_EPAR_MMTEXT_GETTable
            ' The request is only built when eSubRc comes in as 0. A nonzero incoming value skips
            ' the call and leaves every output unchanged.
            If eSubRc = 0 Then
                lIPar.LANGU = iLangu
                lIParams.Add(lIPar)
                lMember.IOBJNM = iIObjNm
                lMember.MEMBER_EXT = cMemberExt
                ' The backend receives "X" to request an existence check and an empty string
                ' otherwise.
                lMember.CHECK_EXISTANCE = IIf(iCheckExistance, "X", "")
                ltMembers.Add(lMember)
                ' ctDep itself is never passed to the call; its rows are added to the local ltDep.
                ' A Nothing ctDep sends an empty dependency table.
                If ctDep Is Nothing = False Then
                    For Each lDep In ctDep
                        ltDep.Add(lDep)
                    Next
                End If

                CommunicationFactory.RZX0.rszxMultiMemberTextGet(lIParams, lEParams, ltMembers, ltDep, eSubRc)
                'OCS: 00001908
                If eSubRc = 0 AndAlso ltMembers.Item(0) Is Nothing = False Then
                    ' All three outputs are read from the first member row, the one row that was
                    ' sent.
                    cMemberExt = ltMembers.Item(0).MEMBER_EXT
                    eMemberInt = ltMembers.Item(0).MEMBER_INT
                    eTxtlg = ltMembers.Item(0).MEMBER_TXTLG
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wrapper for RSR_X_MEMBER_TEXT_GET.
    ''' </summary>
    Public Shared Sub SAPMemberTextGet740(ByVal iCheckExistance As Boolean, _
                                          ByVal iIObjNm As String, _
                                          ByVal iLangu As String, _
                                          ByRef cMemberExt As String, _
                                          ByRef eTxtlg As String, _
                                          ByRef eMemberInt As String, _
                                          ByRef ctDep As RZX0.RSR_X_DEPTable, _
                                          ByRef eSubRc As Integer)
        ' Follows the same flow as SAPMemberTextGet but uses RSR_X_DEP dependency rows and the 740
        ' call. The incoming eSubRc must be 0 here as well, or nothing is sent.
        Dim lIParams As New RZX0.RSZX_IPAR_MMTEXT_GETTable
        Dim lEParams As New RZX0.RSZX_EPAR_MMTEXT_GETTable
        Dim ltMembers As New RZX0.RSZX_MEMBERTable
        Dim lIPar As New RZX0.RSZX_IPAR_MMTEXT_GET
        Dim lMember As New RZX0.RSZX_MEMBER
        Dim ltDep As New RZX0.RSR_X_DEPTable
        Dim lDep As RZX0.RSR_X_DEP

        If CommunicationFactory.Connected Then
            lIParams = New RZX0.RSZX_IPAR_MMTEXT_GETTable
            lEParams = New RZX0.RSZX_EPAR_MMTEXT_GETTable
            If eSubRc = 0 Then
                lIPar.LANGU = iLangu
                lIParams.Add(lIPar)
                lMember.IOBJNM = iIObjNm
                lMember.MEMBER_EXT = cMemberExt
                lMember.CHECK_EXISTANCE = IIf(iCheckExistance, "X", "")
                ltMembers.Add(lMember)
                If ctDep Is Nothing = False Then
                    For Each lDep In ctDep
                        ltDep.Add(lDep)
                    Next
                End If

                CommunicationFactory.RZX0.rszxMultiMemberTextGet740(lIParams, lEParams, ltMembers, ltDep, eSubRc)
                ' The outputs are only overwritten on a zero return code and a present first row.
                ' Otherwise the caller's cMemberExt survives unchanged.
                If eSubRc = 0 AndAlso ltMembers.Item(0) Is Nothing = False Then
                    cMemberExt = ltMembers.Item(0).MEMBER_EXT
                    eMemberInt = ltMembers.Item(0).MEMBER_INT
                    eTxtlg = ltMembers.Item(0).MEMBER_TXTLG
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts many members in one call from tables the caller has already filled. Results come
    ''' back in ctMembers, and a nonzero code raises a message box.
    ''' </summary>
    Public Shared Sub SAPMultiMemberTextGet(ByVal itParams As RZX0.RSZX_IPAR_MMTEXT_GETTable, ByVal etParams As RZX0.RSZX_EPAR_MMTEXT_GETTable, ByVal ctDep As RZX0.RSRDEPTable, ByRef ctMembers As RZX0.RSZX_MEMBERTable, ByRef eSubRc As Integer, ByVal iInitTables As Boolean)
        Dim lIsAllowed As Boolean

        If CommunicationFactory.Connected Then
            CommunicationFactory.RZX0.rszxMultiMemberTextGet(itParams, etParams, ctMembers, ctDep, eSubRc)
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_MMTEXTGET", "Converting values"))
        End If
    End Sub

    ''' <summary>
    ''' The 740 counterpart of SAPMultiMemberTextGet, taking RSR_X_DEP dependency rows, with the
    ''' same error handling and title.
    ''' </summary>
    Public Shared Sub SAPMultiMemberTextGet740(ByVal itParams As RZX0.RSZX_IPAR_MMTEXT_GETTable, _
                                               ByVal etParams As RZX0.RSZX_EPAR_MMTEXT_GETTable, _
                                               ByVal ctDep As RZX0.RSR_X_DEPTable, _
                                               ByRef ctMembers As RZX0.RSZX_MEMBERTable, _
                                               ByRef eSubRc As Integer, _
                                               ByVal iInitTables As Boolean)
        Dim lIsAllowed As Boolean

        If CommunicationFactory.Connected Then
            CommunicationFactory.RZX0.rszxMultiMemberTextGet740(itParams, etParams, ctMembers, ctDep, eSubRc)
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_MMTEXTGET", "Converting values"))
        End If
    End Sub


    Public Sub SAPVariablesGet(ByRef itParams As RZX0.RSZX_IPAR_VAR_GETTable, ByRef etParams As RZX0.RSZX_EPAR_VAR_GETTable, _
                               ByRef etValueVars As RZX0.RSZX_VARIABLESTable, ByRef etHNodeVars As RZX0.RSZX_VARIABLESTable, _
                               ByRef etHierVars As RZX0.RSZX_VARIABLESTable, ByRef etVersVars As RZX0.RSZX_VARIABLESTable, _
                               ByRef etDateVars As RZX0.RSZX_VARIABLESTable, ByRef eSubRc As Integer, _
                               ByVal iInitTables As Boolean) Implements ISelRFCInterface.SAPVariablesGet
        Dim lIsAllowed As Boolean
        If CommunicationFactory.Connected Then
            ' The call expects the variable tables in the order date, hierarchy, hierarchy node,
            ' value, version, which differs from this method's parameter order.
            CommunicationFactory.RZX0.rszxVariablesGet(itParams, etParams, etDateVars, etHierVars, etHNodeVars, etValueVars, etVersVars, eSubRc)
        End If
        If eSubRc <> 0 Then
            FillErrorObjectFromR3(lIsAllowed, eSubRc, Nothing, BExTextPool.R3Text("ID_SW_TITLE_VARGET", "Reading Variables"))
        End If
    End Sub


    ''' <summary>
    ''' Sends a raw string request and returns the text reply and its bytes. iMethodName only labels
    ''' the log entries.
    ''' </summary>
    Public Sub SAPNetInterfaceGet(ByVal iInput As String, ByRef eOutPut As String, ByRef eRaw() As Byte, Optional ByVal iInfoObjName As String = "Dummy", Optional ByVal iMethodName As String = "SAPNetInterfaceGet") Implements ISelRFCInterface.SAPNetInterfaceGet

        ' The message table is created before the call, so it exists for the checks after the Try
        ' block even when the call throws.
        Dim lMessages As New RSR_XLS_RFC.BICS_PROV_T_MESSAGE
        Dim resultMessages As BExMessages
        Dim commException As BExRfcException
        Dim bicsProvtMessage As BExMessages
        Dim isAllowed As Boolean

        Try
            If CommunicationFactory.Connected Then
                SELErrorHandler.LogInfo(cClassName, "SAPNetInterfaceGet::" + iMethodName, "Back-end call started")

                CommunicationFactory.RSR_XLS_RFC.RSR_NET_INTERFACE(iInput, eOutPut, eRaw, lMessages, Nothing)
                ' The reply is passed through BExFileServices so its XML declares UTF-8 encoding
                ' before anyone reads it.
                eOutPut = BExFileServices.ForceUTF8EncodingDeclarationinXML(eOutPut)

                SELErrorHandler.LogInfo(cClassName, "SAPNetInterfaceGet::" + iMethodName, "Back-end call successfully done")

            End If
        Catch ex As BExRfcException
            commException = ex
            ' On an RFC exception, the returned messages are shown first. CloseConnectionIfNeeded
            ' then either logs off and rethrows, or execution falls through to the message scan
            ' below.
            bicsProvtMessage = New BExMessages(lMessages, True)
            isAllowed = False
            BExMsg.BExMessageGlobal.BExMsgBox(bicsProvtMessage, SELTexts.OccurredErrors, "", Nothing, False, "", isAllowed)
            CloseConnectionIfNeeded(bicsProvtMessage, commException)
        Catch ex As Exception
            SELErrorHandler.LogError(cClassName, "SAPNetInterfaceGet::" + iMethodName, "The exception is  : " + ex.StackTrace)
            ' Any other exception is logged with its stack trace and rethrown, so the message scan
            ' below does not run.
            Throw ex
        End Try

        ' The message list is shown again once for each message numbered 863 in domain BRAIN. Two
        ' such messages produce two boxes.
        resultMessages = New BExMessages(lMessages, True)
        For Each lMessage As BExMsg.IBExMessage In resultMessages
            If lMessage.Number = "863" And lMessage.DomainID = "BRAIN" Then
                isAllowed = False
                BExMsg.BExMessageGlobal.BExMsgBox(resultMessages, SELTexts.OccurredErrors, "", Nothing, False, "", isAllowed)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Logs off and rethrows the given RFC exception at the first message of type XMessage or
    ''' Abort. The rethrow ends the loop, and an empty or Nothing list does nothing.
    ''' </summary>
    Private Sub CloseConnectionIfNeeded(iMessages As BExMessages, lException As BExRfcException)
        If iMessages Is Nothing = False AndAlso iMessages.Count >= 1 Then
            For Each lMessage As BExMsg.IBExMessage In iMessages
                If lMessage.Type Is BExMsg.BExMessageType.XMessage _
                OrElse lMessage.Type Is BExMsg.BExMessageType.Abort Then
                    CommunicationFactory.LogOff()
                    'throwing ex to details  the commands in the exception handler message.
                    Throw lException
                End If
            Next
        End If
    End Sub
End Class
