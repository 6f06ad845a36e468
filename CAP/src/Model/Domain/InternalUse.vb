' Turns the current sale into an internal-use transaction by zeroing every item's price while
' totalling their cost. It also keeps a companion sale, InternalUseSale, that collects returned
' items which do not go back to stock. ReturnItemNotToStock creates that companion on first use as
' a copy of the current sale with cleared totals, taxes and tenders, then appends zero-value
' copies of returned lines. RemoveReturnItemNotToStock drops companion lines by SL, and Save
' persists the companion's header and then its lines in order. Save dereferences InternalUseSale
' directly, so ReturnItemNotToStock must have created it first.
Imports CAP.PresentationModel
Namespace Model.Domain
Public Class InternalUse
    ''' <summary>
    ''' Each line is fully discounted, flagged "SP" and repriced to 0, while cost times quantity is
    ''' summed; lines costing 3.50 x 2 and 1.00 x 1 give CostsTotal 8.00, which goes into the first
    ''' tender's reference.
    ''' </summary>
    Public Sub New(pReference As String)
        Dim CostsTotal As Decimal = 0.0
        Dim CurrentSale = Sale.CurrentSale
        For Each Item In currentSale.getModelLineItems
            Item.DiscountType = 10
            Item.DiscountAmount = Item.LineTotal
            Item.Description = ""
            Item.Exception = "SP"
            CostsTotal += (Item.Cost * Item.Qty)
            Sale.ChangeLineItemPrice(Item.LineNum, 0D)
        Next

        ' With no line items the header, tender, discount and tax are left untouched.
        If currentSale.getModelLineItems.Count > 0 Then
            currentSale.HoldReference = "Internal Use:" & pReference
            currentSale.lstTender(0).Authorization = "1"
            currentSale.lstTender(0).Reference = "Internal Use " & CostsTotal
            currentSale.Discount = 0
            currentSale.sTax = 0
        End If

    End Sub

    Public Shared Sub ReturnItemNotToStock(ByRef pLineItem As LineItem, ByRef auth As Integer)
        ' The companion is built once per current sale and reused on later calls; it starts with
        ' five empty taxes and six empty tenders, and tender 0 carries the authorization.
        If Sale.CurrentSale.InternalUseSale Is Nothing Then
            Sale.CurrentSale.InternalUseSale = Sale.Copy(Sale.CurrentSale)
            Sale.CurrentSale.InternalUseSale.SubTotal = 0
            Sale.CurrentSale.InternalUseSale.Discount = 0
            Sale.CurrentSale.InternalUseSale.sTax = 0
            Sale.CurrentSale.InternalUseSale.lstTaxes = New List(Of Tax)
            Sale.CurrentSale.InternalUseSale.lstTaxes.Add(New Tax())
            Sale.CurrentSale.InternalUseSale.lstTaxes.Add(New Tax())
            Sale.CurrentSale.InternalUseSale.lstTaxes.Add(New Tax())
            Sale.CurrentSale.InternalUseSale.lstTaxes.Add(New Tax())
            Sale.CurrentSale.InternalUseSale.lstTaxes.Add(New Tax())
            Sale.CurrentSale.InternalUseSale.lstTender = New List(Of Tender)
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender.Add(New Tender())
            Sale.CurrentSale.InternalUseSale.lstTender(0).Authorization = CStr(auth)
            Sale.CurrentSale.InternalUseSale.HoldReference = "Internal Use:" & auth
            Sale.CurrentSale.InternalUseSale.ResetGetLstLineItem()
        End If
        ' The copy keeps the item's identity but has zero quantity, line total and tax rate, with
        ' the exception set to "l" followed by the auth code.
        Dim p_oLI As LineItem = LineItem.Copy(pLineItem)
        p_oLI.Qty = 0
        p_oLI.LineTotal = 0
        p_oLI.TaxRate = 0
        p_oLI.Exception = "l" & auth
        Sale.CurrentSale.InternalUseSale.AddLineItemToSale(p_oLI)
        ' Recomputed on every call from the negated current total, so a total of -12.50 gives a
        ' reference ending in 12.50.
        Sale.CurrentSale.InternalUseSale.lstTender(0).Reference = "Internal Use " & (Sale.CurrentSale.Total * (-1))
        Sale.CurrentSale.InternalUseSale.SubTotal = 0
        Sale.CurrentSale.InternalUseSale.sTax = 0
    End Sub

    Public Shared Sub RemoveReturnItemNotToStock(ByRef pLineItem As LineItem)
        ' Lines with SL "~NONSTK" are ignored; otherwise every companion line sharing the SL is
        ' removed, and the list becomes Nothing when none remain.
        If pLineItem.SL = "~NONSTK" Then
            Exit Sub
        End If
        If Sale.CurrentSale.InternalUseSale Is Nothing Then
            Exit Sub
        End If
        Dim CurrentLineItems = New List(Of LineItem)
        Dim p_oSale = Sale.CurrentSale
        If p_oSale.InternalUseSale.getModelLineItems IsNot Nothing Then
            For Each Item As LineItem In p_oSale.InternalUseSale.getModelLineItems
                If Item.SL <> pLineItem.SL Then
                    CurrentLineItems.Add(Item)
                End If
            Next
        End If
        If CurrentLineItems.Count > 0 Then
            p_oSale.InternalUseSale.getModelLineItems = CurrentLineItems
        Else
            p_oSale.InternalUseSale.getModelLineItems = Nothing
        End If
    End Sub
    Public Shared Sub Save()
        Sale.CurrentSale.InternalUseSale.SimpleSave()
        Dim sequence As Integer
        ' The header is saved first; each line is then saved with the header's SalesID and Invoice
        ' and a sequence number starting at 0.
        For Each p_oLineItem In Sale.CurrentSale.InternalUseSale.getModelLineItems
            With Sale.CurrentSale.InternalUseSale
                p_oLineItem.Save(.SalesID, .Invoice, sequence, True)
            End With
            sequence += 1
        Next
    End Sub

End Class
End Namespace
