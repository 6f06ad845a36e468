' A single call that takes three strings and returns an integer choice.
Namespace PresentationModel.Interfaces
Public Interface ICreditDebitOrGift
    Function CreditChoice(ByVal str1 As String, ByVal str2 As String, ByVal str3 As String) As Integer
End Interface
End Namespace
