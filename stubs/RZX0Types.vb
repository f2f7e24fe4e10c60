' Stand-in for the function proxies of the outside communication assembly (namespace
' ...Communication.RZX0): row and table types of the backend's functions, and RZX0Functions,
' which hands each call to SelectorBackend, the stand-in for the remote reporting backend.
Namespace com.sap.bi.et.Communication.RZX0

    Public Class RRX_MESG
        Public ARBGB, TXTNR, MSGTY, TEXT As String
    End Class

    Public Class RRX_MESGTable
        Inherits List(Of RRX_MESG)
    End Class

    Public Class RSZX_INFO_OBJECT
        Public NAME As String
    End Class

    Public Class RSZX_INFO_OBJECTTable
        Inherits List(Of RSZX_INFO_OBJECT)
    End Class

    Public Class RSZ_X_COBPRO
        Public IOBJNM, TXTLG, IOBJTP, DATATP As String
    End Class

    Public Class RSZ_X_COBPROTable
        Inherits List(Of RSZ_X_COBPRO)
    End Class

    Public Class RSZ_X_IOBJ_CMP
        Public IOBJNM, IOBJCMP As String
    End Class

    Public Class RSZ_X_IOBJ_CMPTable
        Inherits List(Of RSZ_X_IOBJ_CMP)
    End Class

    Public Class RSZX_IPAR_VAL_GET
        Public IOBJNM, MAXROWS As String
    End Class

    Public Class RSZX_IPAR_VAL_GETTable
        Inherits List(Of RSZX_IPAR_VAL_GET)
    End Class

    Public Class RSZX_ATTRINM
        Public ATTRINM As String
    End Class

    Public Class RSZX_ATTRINMTable
        Inherits List(Of RSZX_ATTRINM)
    End Class

    Public Class RSZX_SELOPT
        Public SIGN, [OPTION], LOW, HIGH As String
    End Class

    Public Class RSZX_SELOPTTable
        Inherits List(Of RSZX_SELOPT)
    End Class

    Public Class RSZX_EPAR_VAL_GET
        Public COUNT As String
    End Class

    Public Class RSZX_EPAR_VAL_GETTable
        Inherits List(Of RSZX_EPAR_VAL_GET)
    End Class

    Public Class RSZX_CHAVLKEYTEXT
        Public CHAVL, CHAVL_EXT, TXTSH, TXTMD, TXTLG As String
    End Class

    Public Class RSZX_CHAVLKEYTEXTTable
        Inherits List(Of RSZX_CHAVLKEYTEXT)
    End Class

    Public Class RSZX_VALUES
        Public CHAVL, ATTRINM, VALUE As String
    End Class

    Public Class RSZX_VALUESTable
        Inherits List(Of RSZX_VALUES)
    End Class

    Public Class RSZX_IPAR_HLVL_GET
        Public IOBJNM, HIENM, LEVEL As String
    End Class

    Public Class RSZX_IPAR_HLVL_GETTable
        Inherits List(Of RSZX_IPAR_HLVL_GET)
    End Class

    Public Class RSZX_EPAR_HLVL_GET
        Public COUNT As String
    End Class

    Public Class RSZX_EPAR_HLVL_GETTable
        Inherits List(Of RSZX_EPAR_HLVL_GET)
    End Class

    Public Class RSZX_HVALUES
        Public NODEKEY, PARENTKEY, CHAVL, NIOBJNM, TXTLG, TLEVEL As String
    End Class

    Public Class RSZX_HVALUESTable
        Inherits List(Of RSZX_HVALUES)
    End Class

    Public Class RSZX_IPAR_I4SEL_GET
        Public IOBJNM As String
    End Class

    Public Class RSZX_IPAR_I4SEL_GETTable
        Inherits List(Of RSZX_IPAR_I4SEL_GET)
    End Class

    Public Class RSZX_EPAR_I4SEL_GET
        Public TXTLG As String
    End Class

    Public Class RSZX_EPAR_I4SEL_GETTable
        Inherits List(Of RSZX_EPAR_I4SEL_GET)
    End Class

    Public Class RSZX_ATTRIBUTE
        Public ATTRINM, TXTLG As String
    End Class

    Public Class RSZX_ATTRIBUTETable
        Inherits List(Of RSZX_ATTRIBUTE)
    End Class

    Public Class RSZX_HIERARCHY
        Public HIENM, TXTLG, VERSION, DATETO As String
    End Class

    Public Class RSZX_HIERARCHYTable
        Inherits List(Of RSZX_HIERARCHY)
    End Class

    Public Class RSZX_IPAR_MMTEXT_GET
        Public LANGU As String
    End Class

    Public Class RSZX_IPAR_MMTEXT_GETTable
        Inherits List(Of RSZX_IPAR_MMTEXT_GET)
    End Class

    Public Class RSZX_EPAR_MMTEXT_GET
        Public COUNT As String
    End Class

    Public Class RSZX_EPAR_MMTEXT_GETTable
        Inherits List(Of RSZX_EPAR_MMTEXT_GET)
    End Class

    Public Class RSZX_MEMBER
        Public IOBJNM, MEMBER_EXT, CHECK_EXISTANCE, MEMBER_INT, MEMBER_TXTLG As String
    End Class

    Public Class RSZX_MEMBERTable
        Inherits List(Of RSZX_MEMBER)
    End Class

    Public Class RSRDEP
        Public IOBJNM, MEMBER_EXT As String
    End Class

    Public Class RSRDEPTable
        Inherits List(Of RSRDEP)
    End Class

    Public Class RSR_X_DEP
        Public IOBJNM, MEMBER_EXT As String
    End Class

    Public Class RSR_X_DEPTable
        Inherits List(Of RSR_X_DEP)
    End Class

    Public Class RSZX_IPAR_VAR_GET
        Public CHANM, VALUEVARS, HNODEVARS, HIERVARS, DATEVARS, VERSVARS, INFOCUBE, SELECTOR_VERSION, VARTYP As String
    End Class

    Public Class RSZX_IPAR_VAR_GETTable
        Inherits List(Of RSZX_IPAR_VAR_GET)
    End Class

    Public Class RSZX_EPAR_VAR_GET
        Public COUNT As String
    End Class

    Public Class RSZX_EPAR_VAR_GETTable
        Inherits List(Of RSZX_EPAR_VAR_GET)
    End Class

    Public Class RSZX_VARIABLES
        Public VARUNIID, VNAM, TEXT, VPARSEL, CONTEXT_FREE, VPROCTP, FLAGR As String
    End Class

    Public Class RSZX_VARIABLESTable
        Inherits List(Of RSZX_VARIABLES)
    End Class

End Namespace
