' Wraps an IError and passes each ShowError call, with its error text, resolution text and level,
' to that object's Show.
Imports CAP.PresentationModel

Public Class ErrorHandler
    Private Property mError() As IError

    Public Sub New(ByRef pIError As IError)
        mError = pIError
    End Sub

    Public Sub ShowError(ByVal psErrorText As String, ByVal psResolutionText As String, ByVal psErrorLevel As ErrorType)
        mError.Show(psErrorText, psResolutionText, psErrorLevel)
    End Sub
End Class
