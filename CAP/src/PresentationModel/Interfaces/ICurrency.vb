' Currency tender view with read-write Balanace, Currency and Reference values.
Namespace PresentationModel.Interfaces
Public Interface ICurrency
    Property Balanace As Decimal
    Property Currency As Decimal
    Property Reference As String
End Interface
End Namespace
