' Wraps any exception as a SelSelectorException, reusing its message and keeping it as the inner
' exception.
#Region "Imports"

Option Strict On
Option Explicit On

#End Region

Public Class SelSelectorException
    Inherits Exception

    Public Sub New(ByVal iInnerException As Exception)

        MyBase.New(iInnerException.Message, iInnerException)

    End Sub
End Class
