' Account details view that receives three button definitions for search and printing, plus an
' invoice hint text.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface ICustomerAccountDetails
    WriteOnly Property Search() As ButtonFactory

    WriteOnly Property PrintGrid() As ButtonFactory

    WriteOnly Property PrintStatement() As ButtonFactory

    WriteOnly Property InvoiceHint() As String

End Interface
End Namespace
