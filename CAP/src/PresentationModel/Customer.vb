' Copies a domain customer's fields into a flat display object when it is built, so later changes
' to the domain customer do not show here; the domain's Street becomes Address.
Namespace PresentationModel
Public Class Customer

  Public Property Business As String
  Public Property ARCode As String
  Public Property Phone As String
  Public Property LastName As String
  Public Property FirstName As String
  Public Property Address As String
  Public Property City As String
  Public Property State As String
  Public Property Zip As String

  Public Sub New(pdCustomer As Model.Domain.Customer)
    With pdCustomer
      ARCode = .ARCode
      Business = .Business
      Phone = .Phone
      LastName = .LastName
      FirstName = .FirstName
      Address = .Street
      City = .City
      State = .State
      Zip = .Zip
    End With
  End Sub

End Class
End Namespace
