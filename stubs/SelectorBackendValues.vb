' Stand-in for the remote reporting backend: answers meta data, value structure, values and fetch.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Private Function AnswerGetMetaData(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_META_DATA is not answered")
        End Function

        Private Function AnswerGetValueStructure(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_VALUE_STRUCTURE is not answered")
        End Function

        Private Function AnswerGetValues(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_VALUES is not answered")
        End Function

        Private Function AnswerFetch(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command FETCH is not answered")
        End Function

    End Class

End Namespace
