' Applies automatic pricing to a sale's line items and to single items before they are added.
' SaleDiscounts skips discounting for a client with a price level, then resets quantity and
' mix-and-match prices for the affected inventory item. It runs the QtyPrice and MixAndMatch
' passes, and after each one consolidateLineItems merges equal lines and renumbers them.
' LineItemDiscounts prices one item, using the client's price level or the best promotional price.
' consolidateLineItems also moves Sale.CurrentSale.CurrentLine to the consolidated line for the
' affected item.
Imports CAP.Model.Domain

Namespace Model.Domain
    Public Class Discounts
        ''' <summary>
        ''' Replaced, not edited, by consolidateLineItems and by the pricing passes, so callers must
        ''' use the list SaleDiscounts returns.
        ''' </summary>
        Private Property lstLineItems As List(Of LineItem)
        Private Property pClient As Customer

#Region "Constructors"

        Sub New(ByVal value As List(Of LineItem), ByVal Client As Customer)
            lstLineItems = value
            pClient = Client
        End Sub

        ''' <summary>
        ''' Leaves the line list unset, so an instance built this way suits only LineItemDiscounts,
        ''' which never reads the list.
        ''' </summary>
        Sub New(ByVal Client As Customer)
            pClient = Client
        End Sub

#End Region

        Public Function SaleDiscounts(ByVal SL As String, ByVal PriceFactor As Char, ByRef Message As String, Optional ByVal piLineNum As Integer = -1) As List(Of LineItem)

            Dim lblnClientHasPriceLevel As Boolean
            ' Taken only from a caller-supplied line number. When the line is found by SL instead,
            ' it stays -1, and consolidateLineItems then leaves the current line alone.
            Dim lintID As Integer = -1
            If piLineNum >= 0 Then
                lintID = lstLineItems(piLineNum).InventoryUID
            End If

            If pClient IsNot Nothing Then
                lblnClientHasPriceLevel = If(Trim(pClient.PriceLevel) <> "", True, False)
            Else
                lblnClientHasPriceLevel = False
            End If

            ' A client with a non-blank price level gets the list back untouched;
            ' LineItemDiscounts prices that client through PriceLevel instead.
            If lblnClientHasPriceLevel Then
                Return lstLineItems
            Else
                If SL <> "~NONSTK" Then
                    If piLineNum = -1 Then
                        ' Every match overwrites piLineNum, so when several lines share the SL the
                        ' last one wins.
                        For Each pLineItem As LineItem In lstLineItems
                            If pLineItem.SL = SL Then piLineNum = pLineItem.LineNum
                        Next
                    End If

                    If piLineNum = -1 Then Return lstLineItems
                    If lstLineItems(piLineNum).AllowDiscounts = "N" Then Return lstLineItems

                    ' With Disc0PriceItem set, a zero-total line is discounted only when its
                    ' DiscountPercent is 1; otherwise every line passes.
                    If Not CAP.Configuration.StoreSettings.getInstance().Disc0PriceItem Or lstLineItems(piLineNum).LineTotal <> 0D Or lstLineItems(piLineNum).DiscountPercent = 1 Then

                        ' Lines already priced by quantity or mix-and-match go back to list price
                        ' first, together with every line of the same inventory item, so the
                        ' passes below start from undiscounted prices.
                        If lstLineItems(piLineNum).DiscountType = LineItem.DiscountTypeEnum.MM Or lstLineItems(piLineNum).DiscountType = LineItem.DiscountTypeEnum.Qty Then
                            lstLineItems(piLineNum).restoreListPrice()
                            For Each lineItem As LineItem In lstLineItems
                                If lineItem.InventoryUID = lstLineItems(piLineNum).InventoryUID Then
                                    If lineItem.DiscountType = LineItem.DiscountTypeEnum.MM Or lineItem.DiscountType = LineItem.DiscountTypeEnum.Qty Then
                                        lineItem.restoreListPrice()
                                    End If
                                End If
                            Next
                        End If

                        ' Quantity pricing runs before mix-and-match, and the list is consolidated
                        ' after each pass, so MixPrice sees merged, renumbered lines.
                        Dim QtyPriceDiscounts As New QtyPrice(lstLineItems)
                        lstLineItems = QtyPriceDiscounts.BestPrice(lintID)
                        consolidateLineItems(lintID)

                        Dim MixMatchDiscounts As New MixAndMatch(lstLineItems)
                        lstLineItems = MixMatchDiscounts.MixPrice(PriceFactor, Message)
                        consolidateLineItems(lintID)
                    End If
                End If
            End If
            Return lstLineItems
        End Function

        ''' <summary>
        ''' Example with no price level: ListPrice 10, promo BestPrice 8 and incoming DiscountAmount
        ''' 1 give 2 &gt; 1, so DiscountAmount becomes 2 and DiscountType 1. An incoming 3 would be
        ''' kept, but LineTotal is set to 8 either way.
        ''' </summary>
        Public Sub LineItemDiscounts(ByRef pItem As Item, ByRef DiscountAmount As Decimal, ByRef DiscountType As Integer, ByVal ListPrice As Decimal, ByRef LineTotal As Decimal)
            Dim lblnClientHasPriceLevel As Boolean
            If pClient IsNot Nothing Then
                lblnClientHasPriceLevel = If(Trim(pClient.PriceLevel) <> "", True, False)
            Else
                lblnClientHasPriceLevel = False
            End If

            If lblnClientHasPriceLevel Then
                Dim pPriceLevel As New PriceLevel(pClient.PriceLevel)
                DiscountAmount = pPriceLevel.PriceLevelDiscount(pItem)
                ' A price-level discount replaces any incoming amount outright and leaves
                ' LineTotal unchanged.
                DiscountType = 4
            Else
                If pItem.AllowDiscounts <> "N" Then
                    If Not CAP.Configuration.StoreSettings.getInstance().Disc0PriceItem Or ListPrice <> 0D Then
                        ' The promotion is priced from the item's own ListPrice, while the
                        ' discount compares against the ListPrice argument.
                        Dim lPromoPrice As New PromoPrices(pItem.ListPrice, DBInventory.sSLPack(pItem.SL), pItem.DeptCode, Now)
                        If (ListPrice - lPromoPrice.BestPrice) > DiscountAmount Then
                            DiscountAmount = ListPrice - lPromoPrice.BestPrice
                            DiscountType = 1 'TransAutoDiscount
                        End If
                        LineTotal = lPromoPrice.BestPrice
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Merges lines that compare equal by adding their quantities and drops lines that net to
        ''' zero. The rest keep their original relative order and are renumbered from 0.
        ''' </summary>
        Private Sub consolidateLineItems(Optional ByVal ID As Object = -1)
            Dim lstTemp As New List(Of LineItem)
            Dim lstTemp1 As New List(Of LineItem)
            Dim lstRemove As New List(Of LineItem)
            Dim lintLineNum As Integer = 0

            Dim lintLastLine As Integer
            Dim lblnPositive As Boolean

            ' An empty list jumps to the end and is replaced by a new empty list.
            If lstLineItems.Count = 0 Then GoTo ExitConsolidateLine
            Dim lintOrder As Integer = 0
            For Each lLineItem As LineItem In lstLineItems
                ' Order records each line's original position so the order survives the merge and
                ' the final sort.
                lLineItem.Order = lintOrder
                lintOrder += 1
            Next
            ' The reference line is the sale's current line when that index is in range, otherwise
            ' the last line; its quantity sign decides which merged line becomes current.
            If Sale.CurrentSale.CurrentLine >= 0 And Sale.CurrentSale.CurrentLine < lstLineItems.Count Then
                lintLastLine = Sale.CurrentSale.CurrentLine
            Else
                lintLastLine = lstLineItems.Count - 1
            End If

            If lstLineItems(lintLastLine).Qty >= 0 Then
                lblnPositive = True
            Else
                lblnPositive = False
            End If

            For Each litem As LineItem In lstLineItems
                litem.LineNum = 0
            Next

            ' List.Contains uses Equals, so the first line of each equal group goes to lstTemp1
            ' and later ones to lstTemp.
            For Each litem As LineItem In lstLineItems
                If lstTemp1.Contains(litem) Then
                    lstTemp.Add(litem)
                Else
                    lstTemp1.Add(litem)
                End If

            Next

            ' Example: three equal lines with quantities 2, 3 and -1 leave the first with 4; with
            ' 2 and -2 the first nets to 0 and is removed below.
            For Each lItem As LineItem In lstTemp1
                For Each itm As LineItem In lstTemp
                    If itm.Equals(lItem) Then
                        lItem.Qty += itm.Qty
                    End If
                Next
            Next

            For Each itm As LineItem In lstTemp1
                If itm.Qty = 0 Then lstRemove.Add(itm)
            Next

            For Each itm As LineItem In lstRemove
                lstTemp1.Remove(itm)
            Next

            ' Sorting on the unique Order values restores the original sequence before LineNum is
            ' reassigned.
            lstTemp1.Sort(Function(x As LineItem, y As LineItem) x.Order.CompareTo(y.Order))
            For Each litem As LineItem In lstTemp1
                litem.LineNum = lintLineNum
                lintLineNum += 1
                ' Among lines of the given inventory item, the current line moves to one whose
                ' quantity has the same sign as the reference line; the last such line wins.
                If ID <> -1 Then
                    If litem.InventoryUID = ID Then
                        If lblnPositive Then
                            If litem.Qty >= 0 Then Sale.CurrentSale.CurrentLine = litem.LineNum
                        Else
                            If litem.Qty < 0 Then Sale.CurrentSale.CurrentLine = litem.LineNum
                        End If
                    End If
                End If
            Next

ExitConsolidateLine:
            lstLineItems = lstTemp1

        End Sub

    End Class
End Namespace
