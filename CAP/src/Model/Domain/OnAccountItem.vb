' Adds an untaxed received-on-account line of the given amount to the current sale, credits the
' sale's customer with that amount and sets the description to "ROA", so a customer must already
' be set.
Imports CAP.PresentationModel
Namespace Model.Domain
Public Class OnAccountItem
    Public Shared Sub AddToSale(ByVal pdAmount As Decimal, psReference As String)
        Dim p_oLI As New LineItem
        Dim p_oSale = Sale.CurrentSale
        p_oLI.SalePrice = pdAmount
        p_oLI.Qty = 1
        p_oLI.InventoryUID = LineItem.ITMtype.RoA
        p_oLI.SL = "~ROA     "
        p_oLI.Description = "Received on Account"
        p_oLI.Reference = psReference
        p_oLI.TaxCode = "0"c
        p_oSale.AddLineItemToSale(p_oLI)
        p_oSale.Customer.ReceiveOnAccount(pdAmount)
        p_oSale.Description = "ROA"
    End Sub
End Class
End Namespace
