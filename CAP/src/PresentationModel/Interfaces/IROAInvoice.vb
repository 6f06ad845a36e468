' Invoice list and applied amount. AskBoolean and AskDecimal return nothing, so within this
' contract their answers are read from AnswerBoolean and AnswerDecimal.
Namespace PresentationModel.Interfaces
Public Interface IROAInvoice
    Property lstInvoice As List(Of Model.Domain.ROAInvoice)
    Property AmountApplied As Decimal
    Property AnswerBoolean As Boolean
    Property AnswerDecimal As Decimal
    Sub AskBoolean(ByVal question As String)
    Sub AskDecimal(ByVal question As String, Optional ByVal maxAmount As Decimal = 0)
End Interface
End Namespace
