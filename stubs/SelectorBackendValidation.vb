' Stand-in for the remote reporting backend: answers variables, values for variables and validation of input.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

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
