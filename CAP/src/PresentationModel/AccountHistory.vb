' Holds one account history row for display, with every value, amounts and date included, kept as
' text.
Namespace PresentationModel
Public Class AccountHistory
    Public Property sDate() As String
    Public Property Invoice() As String
    Public Property Charges() As String
    Public Property PaymentType() As String
    Public Property Payment() As String
    Public Property Balance() As String
End Class
End Namespace
