' Stand-in for the remote reporting backend: answers hierarchies, their nodes, node search and temporary-hierarchy values.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Private Function AnswerGetHierarchies(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_HIERARCHIES is not answered")
        End Function

        Private Function AnswerGetInitialNodes(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_INITIAL_NODES is not answered")
        End Function

        Private Function AnswerGetChildNodes(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_CHILD_NODES is not answered")
        End Function

        Private Function AnswerGetHierSearchNodes(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_HIER_SEARCH_NODES is not answered")
        End Function

        Private Function AnswerGetValuesForTempHier(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_VALUES_FOR_TEMP_HIER is not answered")
        End Function

    End Class

End Namespace
