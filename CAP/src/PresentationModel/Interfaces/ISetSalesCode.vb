' A read-only sales code entry and a SetAll Boolean, both read by the presenter.
Namespace PresentationModel.Interfaces
Public Interface ISetSalesCode
    ReadOnly Property SalesCode As String
    ReadOnly Property SetAll() As Boolean
End Interface
End Namespace
