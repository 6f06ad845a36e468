' Customer lookup view. The presenter writes the customer list and four button definitions, and
' reads back the selected customer.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface ICustomerLookup
    WriteOnly Property lstCustomers As List(Of Customer)
    ReadOnly Property SelectedCustomer As Customer

    WriteOnly Property Details() As ButtonFactory
    WriteOnly Property Up() As ButtonFactory
    WriteOnly Property Down() As ButtonFactory
    WriteOnly Property Add() As ButtonFactory

End Interface
End Namespace
