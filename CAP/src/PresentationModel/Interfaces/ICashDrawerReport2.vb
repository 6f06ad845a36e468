' Report view taking lists of amount and description label texts, lists of visibility flags for
' them, a title and a print button definition.
Namespace PresentationModel.Interfaces
Public Interface ICashDrawerReport2
    Property lstlabelAmount As List(Of String)
    Property lstlabelDescription As List(Of String)
    Property lstlabelAmountVisible1 As List(Of Boolean)
    Property lstlabelDescriptionVisible1 As List(Of Boolean)
    WriteOnly Property Title As String
    WriteOnly Property PrintButton As CAP.Model.Domain.ButtonFactory
End Interface
End Namespace
