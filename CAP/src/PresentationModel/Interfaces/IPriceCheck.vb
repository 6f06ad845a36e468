' Price check view. It has a read-write item and ID, an add button definition, and write-only
' promo and quantity price rows. It also takes caption texts for item, QOH, description and price.
Imports CAP.Model.Domain
Imports CAP.Model.Presentation

Namespace PresentationModel.Interfaces
Public Interface IPriceCheck
    Property pItem As Model.Domain.Item
    Property ID As String
    WriteOnly Property Add() As ButtonFactory

    WriteOnly Property lstPromo() As List(Of PromoPriceDetail)
    WriteOnly Property lstQuanPrice() As List(Of QtyPriceDetails)

    WriteOnly Property LabelItem() As String

    WriteOnly Property LabelQOH() As String

    WriteOnly Property LabelDescription() As String
    WriteOnly Property LabelPrice() As String

End Interface
End Namespace
