' Stand-in for the remote reporting backend: answers the RZX0 functions for info objects, values, hierarchy levels, attributes and hierarchies, and member texts.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Imports com.sap.bi.et.Communication.RZX0

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Public Sub SingleInfoObjectGet(ByVal itObjects As RSZX_INFO_OBJECTTable, ByRef etCobPro As RSZ_X_COBPROTable, ByRef etIObjCmp As RSZ_X_IOBJ_CMPTable, ByRef eSubRc As Integer)
        End Sub

        Public Sub ValuesGet(ByVal itParams As RSZX_IPAR_VAL_GETTable, ByVal itAttriNm As RSZX_ATTRINMTable, ByVal itSelOpt As RSZX_SELOPTTable, ByRef etParams As RSZX_EPAR_VAL_GETTable, ByRef etAtrValues As RSZX_VALUESTable, ByRef etValues As RSZX_CHAVLKEYTEXTTable, ByRef eSubRc As Integer)
        End Sub

        Public Sub HierlevelGet(ByVal itParams As RSZX_IPAR_HLVL_GETTable, ByRef etParams As RSZX_EPAR_HLVL_GETTable, ByRef etHValues As RSZX_HVALUESTable, ByRef eSubRc As Integer)
        End Sub

        Public Sub Info4SelectorGet(ByVal itParams As RSZX_IPAR_I4SEL_GETTable, ByRef etParams As RSZX_EPAR_I4SEL_GETTable, ByRef etAttributes As RSZX_ATTRIBUTETable, ByRef etHierarchies As RSZX_HIERARCHYTable, ByRef eSubRc As Integer)
        End Sub

        Public Sub MultiMemberTextGet(ByVal itParams As RSZX_IPAR_MMTEXT_GETTable, ByRef etParams As RSZX_EPAR_MMTEXT_GETTable, ByRef ctMembers As RSZX_MEMBERTable, ByRef eSubRc As Integer)
        End Sub

    End Class

End Namespace
