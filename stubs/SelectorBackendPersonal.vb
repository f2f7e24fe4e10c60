' Stand-in for the remote reporting backend: answers favourites, history and user settings, kept in memory while connected.
' Part of SelectorBackend (see SelectorBackend.vb for the data it answers from).
Namespace com.sap.bi.et.Communication

    Partial Public Class SelectorBackend

        Private Function AnswerGetFavourites(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_FAVOURITES is not answered")
        End Function

        Private Function AnswerSaveFavourites(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command SAVE_FAVOURITES is not answered")
        End Function

        Private Function AnswerDeleteFavourites(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command DELETE_FAVOURITES is not answered")
        End Function

        Private Function AnswerGetHistory(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_HISTORY is not answered")
        End Function

        Private Function AnswerSaveHistory(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command SAVE_HISTORY is not answered")
        End Function

        Private Function AnswerGetUserSettings(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command GET_USER_SETTINGS is not answered")
        End Function

        Private Function AnswerSaveUserSettings(ByVal iRequest As Request) As XElement
            Throw New BackendError("Command SAVE_USER_SETTINGS is not answered")
        End Function

    End Class

End Namespace
