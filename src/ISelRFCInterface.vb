''' <summary>
''' Call contract with two operations. SAPNetInterfaceGet sends an input string and returns an
''' output string and raw bytes through ByRef parameters; its info object name defaults to "Dummy"
''' and its method name to its own name. SAPVariablesGet exchanges parameter tables, fills five
''' variable tables and returns eSubRc, controlled by iInitTables.
''' </summary>
Public Interface ISelRFCInterface
    Sub SAPNetInterfaceGet(ByVal iInput As String, ByRef eOutPut As String, ByRef eRaw As Byte(), Optional ByVal iInfoObjName As String = "Dummy", Optional ByVal iMethodname As String = "SAPNetInterfaceGet")
    Sub SAPVariablesGet(ByRef itParams As com.sap.bi.et.Communication.RZX0.RSZX_IPAR_VAR_GETTable, ByRef etParams As com.sap.bi.et.Communication.RZX0.RSZX_EPAR_VAR_GETTable, ByRef etValueVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etHNodeVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etHierVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etVersVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef etDateVars As com.sap.bi.et.Communication.RZX0.RSZX_VARIABLESTable, ByRef eSubRc As Integer, ByVal iInitTables As Boolean)
End Interface
