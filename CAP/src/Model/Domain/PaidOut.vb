Imports CAP.Model.Domain

Namespace Model.Domain
''' <summary>
''' Handles the financial aspect of store expending cash for other costs of business
''' </summary>
Public Class PaidOut

    ''' <summary>
    ''' Creates a <c>PaidOut</c> object.
    ''' </summary>
    ''' <param name="pdAmount">The cost of the product.</param>
    ''' <param name="psReference">Any reference associated with the expense.</param>
    ''' <param name="psSalesCode">The account number to assign this cost to.</param>
    Public Sub New(ByVal pdAmount As Decimal, ByVal psReference As String, ByVal psSalesCode As String, ByVal psARCode As String)
        ' Every paid-out is recorded as a one-line sale using this fixed inventory identity and SL
        ' code.
        Dim liThis As New LineItem
        liThis.SalePrice = pdAmount
        liThis.Qty = 1
        liThis.SetTax("0")
        liThis.InventoryUID = LineItem.ITMtype.PO
        liThis.SL = "~POUT"
        Dim tThis As Tender
        ' Trim turns Nothing into an empty string, so a missing or blank account code gives a cash
        ' tender. Any other code charges the amount to that account.
        If Trim(psARCode).Length > 0 Then
            tThis = New OnAccount(pdAmount, psARCode)
            tThis.Reference = psReference
        Else
            tThis = New Cash(pdAmount)
            tThis.Reference = psReference
        End If

        ' The cancel must come before the line item and tender are added to the current sale.
        Sale.Cancel("Sale Cancelled")
        Sale.CurrentSale.AddLineItemToSale(liThis)
        Sale.CurrentSale.Description = "Paid Out"
        ' The tender equals the line price, so the saved sale balances.
        Sale.CurrentSale.AddTender(tThis)
        Sale.CurrentSale.Save(True)
    End Sub
End Class
End Namespace
