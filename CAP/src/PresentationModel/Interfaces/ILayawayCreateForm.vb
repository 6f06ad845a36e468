' Layaway creation form setters: a title, one create button definition, and caption texts for sale
' total, fee, deposit, minimum payment, payment, reference and pull.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface ILayawayCreateForm

    WriteOnly Property Title() As String

    WriteOnly Property CreateLayaway() As ButtonFactory
    WriteOnly Property TotalSale() As String
    WriteOnly Property LayawayFee() As String
    WriteOnly Property Deposite() As String
    WriteOnly Property MinPayment() As String
    WriteOnly Property Payment() As String
    WriteOnly Property Reference() As String
    WriteOnly Property PullLayaway() As String


End Interface
End Namespace
