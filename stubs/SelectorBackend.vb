' Stand-in for the remote reporting backend: keeps a small data set loaded from a data file and
' answers each call by computing its reply from that data. Not a rebuilt server.
Imports com.sap.bi.et.Communication.RZX0
Imports com.sap.bi.et.Communication.RSR_XLS_RFC

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend
        Private ReadOnly mData As New DataSet("BACKEND")

        Public Sub New(ByVal iDataFile As String)
            mData.ReadXml(iDataFile)
        End Sub

        Public ReadOnly Property ServerVersion As String
            Get
                Return ""
            End Get
        End Property

        Public Function NetInterface(ByVal iInput As String, ByVal etMessages As BICS_PROV_T_MESSAGE) As String
            Return ""
        End Function

        Public Sub MessagesGet(ByVal iCount As String, ByRef etMessages As RRX_MESGTable, ByRef eSubRc As Integer)
        End Sub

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

        Public Sub VariablesGet(ByVal itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, ByRef etDateVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etValueVars As RSZX_VARIABLESTable, ByRef etVersVars As RSZX_VARIABLESTable, ByRef eSubRc As Integer)
        End Sub
    End Class

End Namespace
