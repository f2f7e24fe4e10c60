' Stand-in for the remote reporting backend: answers the RZX0 functions for info objects, values, hierarchy levels, attributes and hierarchies, and member texts.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Imports com.sap.bi.et.Communication.RZX0

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        ''' <summary>The properties (text, type, data type) and compounding of each named characteristic.</summary>
        Public Sub SingleInfoObjectGet(ByVal itObjects As RSZX_INFO_OBJECTTable, ByRef etCobPro As RSZ_X_COBPROTable, ByRef etIObjCmp As RSZ_X_IOBJ_CMPTable, ByRef eSubRc As Integer)
            Dim ltCobPro As New RSZ_X_COBPROTable, ltIObjCmp As New RSZ_X_IOBJ_CMPTable
            RunFunction(Sub()
                            For Each lObject As RSZX_INFO_OBJECT In itObjects
                                Dim lRow As DataRow = Characteristic(lObject.NAME)
                                ltCobPro.Add(New RSZ_X_COBPRO With {.IOBJNM = lObject.NAME, .TXTLG = Field(lRow, "TEXT"), .IOBJTP = Field(lRow, "IOBJTP"), .DATATP = Field(lRow, "DATATP")})
                                For Each lCompound As String In List(lRow, "COMPOUNDS")
                                    ltIObjCmp.Add(New RSZ_X_IOBJ_CMP With {.IOBJNM = lObject.NAME, .IOBJCMP = lCompound})
                                Next
                            Next
                        End Sub, eSubRc)
            etCobPro = ltCobPro
            etIObjCmp = ltIObjCmp
        End Sub

        ''' <summary>
        ''' The values of a characteristic that the selection options keep (on the internal key),
        ''' at most MAXROWS (0: all), with the values of the asked attributes; COUNT is the number
        ''' of values kept before the limit.
        ''' </summary>
        Public Sub ValuesGet(ByVal itParams As RSZX_IPAR_VAL_GETTable, ByVal itAttriNm As RSZX_ATTRINMTable, ByVal itSelOpt As RSZX_SELOPTTable, ByRef etParams As RSZX_EPAR_VAL_GETTable, ByRef etAtrValues As RSZX_VALUESTable, ByRef etValues As RSZX_CHAVLKEYTEXTTable, ByRef eSubRc As Integer)
            Dim ltParams As New RSZX_EPAR_VAL_GETTable, ltAtrValues As New RSZX_VALUESTable, ltValues As New RSZX_CHAVLKEYTEXTTable
            RunFunction(Sub()
                            Dim lName As String = itParams(0).IOBJNM
                            Characteristic(lName)
                            Dim lMaxRows As Integer = CInt(Val(itParams(0).MAXROWS))
                            Dim lKept As DataRow() = Rows("VALUE", "IOBJNM", lName).Where(Function(r) Selected(Field(r, "KEY"), itSelOpt)).ToArray()
                            ltParams.Add(New RSZX_EPAR_VAL_GET With {.COUNT = CStr(lKept.Length)})
                            For Each lRow As DataRow In lKept.Take(If(lMaxRows > 0, lMaxRows, lKept.Length))
                                Dim lKey As String = Field(lRow, "KEY")
                                ltValues.Add(New RSZX_CHAVLKEYTEXT With {.CHAVL = lKey, .CHAVL_EXT = Field(lRow, "EXT"), .TXTSH = Field(lRow, "TXTSH"), .TXTMD = Field(lRow, "TXTMD"), .TXTLG = Field(lRow, "TXTLG")})
                                For Each lAttribute As RSZX_ATTRINM In If(itAttriNm, New RSZX_ATTRINMTable)
                                    For Each lValue As DataRow In Rows("ATTRVALUE", "IOBJNM", lName, "KEY", lKey, "ATTRINM", lAttribute.ATTRINM)
                                        ltAtrValues.Add(New RSZX_VALUES With {.CHAVL = lKey, .ATTRINM = lAttribute.ATTRINM, .VALUE = Field(lValue, "VALUE")})
                                    Next
                                Next
                            Next
                        End Sub, eSubRc)
            etParams = ltParams
            etAtrValues = ltAtrValues
            etValues = ltValues
        End Sub

        ''' <summary>True when a key is kept by the selection options: by one including row (or none given) and by no excluding row.</summary>
        Private Shared Function Selected(ByVal iKey As String, ByVal itSelOpt As RSZX_SELOPTTable) As Boolean
            If itSelOpt Is Nothing OrElse itSelOpt.Count = 0 Then Return True
            Dim lIncluding As RSZX_SELOPT() = itSelOpt.Where(Function(o) o.SIGN <> "E").ToArray()
            Return (lIncluding.Length = 0 OrElse lIncluding.Any(Function(o) Matches(iKey, o))) AndAlso
                   Not itSelOpt.Any(Function(o) o.SIGN = "E" AndAlso Matches(iKey, o))
        End Function

        Private Shared Function Matches(ByVal iKey As String, ByVal iOption As RSZX_SELOPT) As Boolean
            Return Matches(iKey, iOption.OPTION, iOption.LOW, iOption.HIGH)
        End Function

        ''' <summary>The nodes of a hierarchy of the characteristic down to LEVEL (the root is level 1; 0: all levels).</summary>
        Public Sub HierlevelGet(ByVal itParams As RSZX_IPAR_HLVL_GETTable, ByRef etParams As RSZX_EPAR_HLVL_GETTable, ByRef etHValues As RSZX_HVALUESTable, ByRef eSubRc As Integer)
            Dim ltParams As New RSZX_EPAR_HLVL_GETTable, ltHValues As New RSZX_HVALUESTable
            RunFunction(Sub()
                            Dim lParams As RSZX_IPAR_HLVL_GET = itParams(0)
                            If Rows("HIERARCHY", "IOBJNM", lParams.IOBJNM, "HIENM", lParams.HIENM).Length = 0 Then Throw New BackendError("Hierarchy " & lParams.HIENM & " of " & lParams.IOBJNM & " does not exist")
                            Dim lMaxLevel As Integer = CInt(Val(lParams.LEVEL))
                            AddLevel(lParams.HIENM, "", 1, lMaxLevel, ltHValues)
                            ltParams.Add(New RSZX_EPAR_HLVL_GET With {.COUNT = CStr(ltHValues.Count)})
                        End Sub, eSubRc)
            etParams = ltParams
            etHValues = ltHValues
        End Sub

        Private Sub AddLevel(ByVal iHierarchy As String, ByVal iParent As String, ByVal iLevel As Integer, ByVal iMaxLevel As Integer, ByVal ctHValues As RSZX_HVALUESTable)
            If iMaxLevel > 0 AndAlso iLevel > iMaxLevel Then Return
            For Each lNode As DataRow In Rows("NODE", "HIENM", iHierarchy, "RELATKEY", iParent)
                ctHValues.Add(New RSZX_HVALUES With {.NODEKEY = Field(lNode, "NODEKEY"), .PARENTKEY = iParent, .CHAVL = Field(lNode, "CHAVL"), .NIOBJNM = Field(lNode, "NIOBJNM"), .TXTLG = Field(lNode, "TXTLG"), .TLEVEL = CStr(iLevel)})
                AddLevel(iHierarchy, Field(lNode, "NODEKEY"), iLevel + 1, iMaxLevel, ctHValues)
            Next
        End Sub

        ''' <summary>The text of a characteristic, its attributes (with their texts) and its hierarchies.</summary>
        Public Sub Info4SelectorGet(ByVal itParams As RSZX_IPAR_I4SEL_GETTable, ByRef etParams As RSZX_EPAR_I4SEL_GETTable, ByRef etAttributes As RSZX_ATTRIBUTETable, ByRef etHierarchies As RSZX_HIERARCHYTable, ByRef eSubRc As Integer)
            Dim ltParams As New RSZX_EPAR_I4SEL_GETTable, ltAttributes As New RSZX_ATTRIBUTETable, ltHierarchies As New RSZX_HIERARCHYTable
            RunFunction(Sub()
                            Dim lRow As DataRow = Characteristic(itParams(0).IOBJNM)
                            ltParams.Add(New RSZX_EPAR_I4SEL_GET With {.TXTLG = Field(lRow, "TEXT")})
                            For Each lAttribute As String In List(lRow, "ATTRIBUTES")
                                ltAttributes.Add(New RSZX_ATTRIBUTE With {.ATTRINM = lAttribute, .TXTLG = Field(Characteristic(lAttribute), "TEXT")})
                            Next
                            For Each lHierarchy As DataRow In Rows("HIERARCHY", "IOBJNM", itParams(0).IOBJNM)
                                ltHierarchies.Add(New RSZX_HIERARCHY With {.HIENM = Field(lHierarchy, "HIENM"), .TXTLG = Field(lHierarchy, "TXTLG"), .VERSION = Field(lHierarchy, "VERSION"), .DATETO = Field(lHierarchy, "DATETO")})
                            Next
                        End Sub, eSubRc)
            etParams = ltParams
            etAttributes = ltAttributes
            etHierarchies = ltHierarchies
        End Sub

        ''' <summary>
        ''' Fills each member row in place: internal key and long text of its external value. An
        ''' unknown value fails the call when CHECK_EXISTANCE is X, else keeps the external value
        ''' as internal key and gets no text. COUNT is the number of values found.
        ''' </summary>
        Public Sub MultiMemberTextGet(ByVal itParams As RSZX_IPAR_MMTEXT_GETTable, ByRef etParams As RSZX_EPAR_MMTEXT_GETTable, ByRef ctMembers As RSZX_MEMBERTable, ByRef eSubRc As Integer)
            Dim ltParams As New RSZX_EPAR_MMTEXT_GETTable, ltMembers As RSZX_MEMBERTable = ctMembers
            RunFunction(Sub()
                            Dim lFound As Integer
                            For Each lMember As RSZX_MEMBER In ltMembers
                                Characteristic(lMember.IOBJNM)
                                Dim lValues As DataRow() = Rows("VALUE", "IOBJNM", lMember.IOBJNM, "EXT", lMember.MEMBER_EXT)
                                If lValues.Length > 0 Then
                                    lMember.MEMBER_INT = Field(lValues(0), "KEY")
                                    lMember.MEMBER_TXTLG = Field(lValues(0), "TXTLG")
                                    lFound += 1
                                ElseIf lMember.CHECK_EXISTANCE = "X" Then
                                    Throw New BackendError("Value " & lMember.MEMBER_EXT & " of " & lMember.IOBJNM & " does not exist")
                                Else
                                    lMember.MEMBER_INT = lMember.MEMBER_EXT
                                    lMember.MEMBER_TXTLG = ""
                                End If
                            Next
                            ltParams.Add(New RSZX_EPAR_MMTEXT_GET With {.COUNT = CStr(lFound)})
                        End Sub, eSubRc)
            etParams = ltParams
        End Sub

    End Class

End Namespace
