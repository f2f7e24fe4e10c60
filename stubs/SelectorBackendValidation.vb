' Stand-in for the remote reporting backend: answers variables, values for variables and validation of input.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Imports com.sap.bi.et.Communication.RZX0

Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Public Sub VariablesGet(ByVal itParams As RSZX_IPAR_VAR_GETTable, ByRef etParams As RSZX_EPAR_VAR_GETTable, ByRef etDateVars As RSZX_VARIABLESTable, ByRef etHierVars As RSZX_VARIABLESTable, ByRef etHNodeVars As RSZX_VARIABLESTable, ByRef etValueVars As RSZX_VARIABLESTable, ByRef etVersVars As RSZX_VARIABLESTable, ByRef eSubRc As Integer)
        End Sub
        Private Function AnswerGetValueForVariables(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_VALUE_FOR_VARIABLES is not answered")
        End Function

        Private Function AnswerValidateValueString(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command VALIDATE_VALUE_STRING is not answered")
        End Function

        Private Function AnswerValidateHierNodes(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command VALIDATE_HIER_NODES is not answered")
        End Function

        Private Function AnswerValidateFlatValues(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command VALIDATE_FLAT_VALUES is not answered")
        End Function

    End Class

End Namespace
