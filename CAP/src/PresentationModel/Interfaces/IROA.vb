' ROA entry view with read-write payment, reference, balance, ARCode and customer.
Namespace PresentationModel.Interfaces
Public Interface IROA
    Property Payment() As Decimal
    Property Reference() As String
    Property Balance() As Decimal
    Property ARCode() As String
    Property Customer() As String

End Interface
End Namespace
