' Stand-in for the RZX0 function proxy of the outside communication assembly: each function
' hands the call to SelectorBackend, the stand-in for the remote reporting backend.
Namespace com.sap.bi.et.Communication.RZX0

    Public Class RZX0Functions
        Private ReadOnly mBackend As SelectorBackend

        Public Sub New(ByVal iBackend As SelectorBackend)
            mBackend = iBackend
        End Sub

        Public Sub rszxMessagesGet(ByVal iCount As String, ByRef etMessages As RRX_MESGTable, ByRef eSubRc As Integer)
            mBackend.MessagesGet(iCount, etMessages, eSubRc)
        End Sub

        Public Sub rszxSingleInfoObjectGet(ByVal itObjects As RSZX_INFO_OBJECTTable, ByRef etCobPro As RSZ_X_COBPROTable, ByRef etIObjCmp As RSZ_X_IOBJ_CMPTable, ByRef eSubRc As Integer)
            mBackend.SingleInfoObjectGet(itObjects, etCobPro, etIObjCmp, eSubRc)
        End Sub

        Public Sub rszxValuesGet(ByVal itParams As RSZX_IPAR_VAL_GETTable, ByVal itAttriNm As RSZX_ATTRINMTable, ByVal itSelOpt As RSZX_SELOPTTable, ByRef etParams As RSZX_EPAR_VAL_GETTable, ByRef etAtrValues As RSZX_VALUESTable, ByRef etValues As RSZX_CHAVLKEYTEXTTable, ByRef eSubRc As Integer)
            mBackend.ValuesGet(itParams, itAttriNm, itSelOpt, etParams, etAtrValues, etValues, eSubRc)
        End Sub

        Public Sub rszxHierlevelGet(ByVal itParams As RSZX_IPAR_HLVL_GETTable, ByRef etParams As RSZX_EPAR_HLVL_GETTable, ByRef etHValues As RSZX_HVALUESTable, ByRef eSubRc As Integer)
            mBackend.HierlevelGet(itParams, etParams, etHValues, eSubRc)
        End Sub

        Public Sub rszxInfo4SelectorGet(ByVal itParams As RSZX_IPAR_I4SEL_GETTable, ByRef etParams As RSZX_EPAR_I4SEL_GETTable, ByRef etAttributes As RSZX_ATTRIBUTETable, ByRef etHierarchies As RSZX_HIERARCHYTable, ByRef eSubRc As Integer)
            mBackend.Info4SelectorGet(itParams, etParams, etAttributes, etHierarchies, eSubRc)
        End Sub

        Public Sub rszxMultiMemberTextGet(ByVal itParams As RSZX_IPAR_MMTEXT_GETTable, ByRef etParams As RSZX_EPAR_MMTEXT_GETTable, ByRef ctMembers As RSZX_MEMBERTable, ByVal itDep As RSRDEPTable, ByRef eSubRc As Integer)
            mBackend.MultiMemberTextGet(itParams, etParams, ctMembers, eSubRc)
        End Sub

        Public Sub rszxMultiMemberTextGet740(ByVal itParams As RSZX_IPAR_MMTEXT_GETTable, ByRef etParams As RSZX_EPAR_MMTEXT_GETTable, ByRef ctMembers As RSZX_MEMBERTable, ByVal itDep As RSR_X_DEPTable, ByRef eSubRc As Integer)
            mBackend.MultiMemberTextGet(itParams, etParams, ctMembers, eSubRc)
        End Sub

        Public Sub rszxVariablesGet(ByVal itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, ByRef etDateVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etValueVars As RSZX_VARIABLESTable, ByRef etVersVars As RSZX_VARIABLESTable, ByRef eSubRc As Integer)
            mBackend.VariablesGet(itParams, etParams, etDateVars, etHierVars, etHNodeVars, etValueVars, etVersVars, eSubRc)
        End Sub
    End Class

End Namespace
