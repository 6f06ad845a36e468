' Change-password view. The presenter reads the sales code and the current, new and confirmation
' passwords, and writes back a message, four captions and a title.
Namespace PresentationModel.Interfaces
Public Interface IChangePassword

    ReadOnly Property SalesCode() As String

    ReadOnly Property CurrentPassword() As String

    ReadOnly Property NewPassword() As String

    ReadOnly Property ConfirmPassword() As String

    WriteOnly Property Message() As String

    WriteOnly Property lblSalesCode() As String
    WriteOnly Property lbCurrentPW() As String
    WriteOnly Property lblNewPW() As String
    WriteOnly Property lblConfirmPW() As String
    WriteOnly Property Title As String
End Interface


End Namespace
