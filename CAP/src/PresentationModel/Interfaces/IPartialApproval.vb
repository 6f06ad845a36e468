' A single call that passes one string and returns an integer choice.
Namespace PresentationModel.Interfaces
Public Interface IPartialApproval
    Function PartialPaymentChoice(ByVal str As String) As Integer
End Interface
End Namespace
