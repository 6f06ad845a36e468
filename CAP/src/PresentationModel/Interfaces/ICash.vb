' Cash tender view contract with one read-write decimal amount.
Namespace PresentationModel.Interfaces
Public Interface ICash
    Property Amount As Decimal
End Interface
End Namespace
