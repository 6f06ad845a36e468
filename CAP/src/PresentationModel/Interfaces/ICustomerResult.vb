' Outcome values returned by ICustomer.Show: saved, canceled or deleted.
Namespace PresentationModel.Interfaces
Public Enum ICustomerResult
    Saved
    Canceled
    Deleted
End Enum

End Namespace
