' Applies quantity-price records to the line items of a sale for one inventory item. BestPrice
' loads the item's records through LoadQtyPrice. For each record it first totals the quantity on
' lines whose pre-tax sale price is above the record's unit price, and it acts only when that
' total reaches the record's Qty. Types U and C put a discount on each matching line, type A moves
' units in bundles onto a new line, and type F adds a line of free units to the current sale. The
' list given to the constructor is changed in place and returned.
Imports CAP.Configuration
Namespace Model.Domain
Public Class QtyPrice
    Private Property lstLineItems() As Generic.List(Of LineItem)
    Sub New(ByVal value As Generic.List(Of LineItem))
        lstLineItems = value
    End Sub
    ''' <summary>
    ''' Applies the quantity prices of the given inventory item to the line items.
    ''' </summary>
    ''' <param name="InvUID"></param>
    ''' <returns>The line items</returns>
    ''' <remarks></remarks>
    Public Function BestPrice(ByVal InvUID As String) As Generic.List(Of LineItem)
        Dim qtyPriceList As New Generic.List(Of DBQtyPrice)
        ' An empty list skips loading entirely and comes back unchanged.
        If lstLineItems.Count > 0 Then
            Dim _qtyPriceList As Generic.List(Of DBQtyPrice) = LoadQtyPrice(CInt(InvUID))
            For Each qtyPricesObj As DBQtyPrice In _qtyPriceList
                qtyPriceList.Add(qtyPricesObj)
            Next
            If qtyPriceList.Count > 0 Then

                For Each qtyPriceRec As DBQtyPrice In qtyPriceList
                    Dim chkQty As Decimal = 0
                    'Get chkQty
                    For Each lineItm As LineItem In lstLineItems
                        If lineItm.InventoryUID = CDbl(InvUID) And lineItm.Qty > 0 Then
                            Dim SalePrice As Decimal
                            ' With tax included in prices, the per-unit tax is taken off first:
                            ' SalePrice 12, LineTax 6 and Qty 3 give 10 to compare.
                            If StoreSettings.getInstance.Country.TaxInPrice Then
                                SalePrice = lineItm.SalePrice - (lineItm.LineTax / lineItm.Qty)
                            Else
                                SalePrice = lineItm.SalePrice
                            End If
                            ' For type U the record's Price is already per unit. For A, C and F it
                            ' is the price of Qty units and is divided by Qty, so Price 10 with
                            ' Qty 4 compares 2.5.
                            If qtyPriceRec.Type = "U" Then
                                If qtyPriceRec.Price < SalePrice Then
                                    chkQty = chkQty + lineItm.Qty
                                End If
                            ElseIf qtyPriceRec.Type = "A" Then
                                If (qtyPriceRec.Price / qtyPriceRec.Qty) < SalePrice Then
                                    chkQty = chkQty + lineItm.Qty
                                End If
                            ElseIf qtyPriceRec.Type = "C" Then
                                If (qtyPriceRec.Price / qtyPriceRec.Qty) < SalePrice Then
                                    chkQty = chkQty + lineItm.Qty
                                End If
                            ElseIf qtyPriceRec.Type = "F" Then
                                If (qtyPriceRec.Price / qtyPriceRec.Qty) < SalePrice Then
                                    chkQty = chkQty + lineItm.Qty
                                End If
                            End If
                        End If
                    Next
                    ' For example, record Qty 3 and two qualifying lines of 2 units give chkQty 4,
                    ' so the record applies.
                    If chkQty >= qtyPriceRec.Qty Then

                        'Select best Qty
                        If qtyPriceRec.Type = "U" Then
                            ' Every line of the item, whatever its quantity, has a blank TaxCode
                            ' replaced by "0". Lines priced above the record get ListPrice minus
                            ' Price as a discount, so 10 and 8 give 2. This check uses SalePrice
                            ' without removing tax.
                            For Each Litem As LineItem In lstLineItems
                                If Litem.InventoryUID = CDbl(InvUID) Then
                                    If Trim(Litem.TaxCode) = "" Then
                                        Litem.TaxCode = "0"c
                                    End If
                                    If qtyPriceRec.Price < Litem.SalePrice Then
                                        Litem.DiscountAmount = Litem.ListPrice - qtyPriceRec.Price
                                        Litem.DiscountType = LineItem.DiscountTypeEnum.Qty
                                    End If
                                End If
                            Next
                        ElseIf qtyPriceRec.Type = "A" Then
                            ' Convert.ToInt32 rounds fractional quantities to the nearest whole
                            ' number, ties to even. ItemsNeeded counts qualifying units not yet
                            ' moved, and RequiredQty counts units still missing from the current
                            ' bundle.
                            Dim ItemsNeeded As Integer = System.Convert.ToInt32(chkQty)
                            Dim RequiredQty As Integer = System.Convert.ToInt32(qtyPriceRec.Qty)
                            ' Collects the moved units. Its DiscountAmount comes from whichever
                            ' qualifying line is processed last.
                            Dim NewLineItem As New LineItem(qtyPriceRec.SL, Nothing)
                            NewLineItem.Qty = 0
                            NewLineItem.DiscountType = LineItem.DiscountTypeEnum.Qty
                            Dim RemoveLineItem As New Generic.List(Of LineItem)
                            For Each Litem As LineItem In lstLineItems
                                If Litem.InventoryUID = CDbl(InvUID) And Litem.Qty > 0 Then
                                    NewLineItem.DiscountAmount = Litem.ListPrice - (qtyPriceRec.Price / qtyPriceRec.Qty)
                                    If (qtyPriceRec.Price / qtyPriceRec.Qty) < Litem.SalePrice Then
                                        ' Whole bundles go first: a line of 7 with Qty 3 gives up
                                        ' 6 units and keeps 1.
                                        Do While Litem.Qty / qtyPriceRec.Qty >= 1
                                            Litem.Qty = Litem.Qty - qtyPriceRec.Qty
                                            ItemsNeeded = System.Convert.ToInt32(ItemsNeeded - qtyPriceRec.Qty)
                                            NewLineItem.Qty = NewLineItem.Qty + qtyPriceRec.Qty
                                            If Litem.Qty = 0 Then Exit Do
                                        Loop
                                        ' While enough units remain for another bundle, a partial
                                        ' line is emptied into the new line and the shortfall is
                                        ' kept in RequiredQty. A later line that can cover it
                                        ' gives up just those units, returns to list price and
                                        ' resets RequiredQty. With lines of 2 and 2 and Qty 3, the
                                        ' first line is emptied, the second gives 1 and keeps 1,
                                        ' and the new line holds 3.
                                        If ItemsNeeded >= qtyPriceRec.Qty Then
                                            NewLineItem.Qty = NewLineItem.Qty + Litem.Qty
                                            ItemsNeeded = System.Convert.ToInt32(ItemsNeeded - Litem.Qty)
                                            RequiredQty = System.Convert.ToInt32(RequiredQty - Litem.Qty)
                                            Litem.Qty = 0
                                        End If
                                        If Litem.Qty >= RequiredQty Then
                                            NewLineItem.Qty = NewLineItem.Qty + RequiredQty
                                            Litem.Qty = Litem.Qty - RequiredQty

                                            ItemsNeeded = ItemsNeeded - RequiredQty
                                            RequiredQty = System.Convert.ToInt32(qtyPriceRec.Qty)
                                            restoreListPrice(Litem)
                                        End If
                                        ' Emptied lines are removed only after the loop, because
                                        ' removing from lstLineItems while For Each runs over it
                                        ' would throw.
                                        If Litem.Qty = 0 Then
                                            RemoveLineItem.Add(Litem)
                                        End If
                                    End If
                                End If
                            Next
                            For Each Litem As LineItem In RemoveLineItem
                                lstLineItems.Remove(Litem)
                            Next
                            ' The new line is kept only if it holds at least one full bundle.
                            If NewLineItem.Qty >= qtyPriceRec.Qty Then
                                lstLineItems.Add(NewLineItem)
                            End If
                        ElseIf qtyPriceRec.Type = "C" Then
                            For Each Litem As LineItem In lstLineItems
                                If Litem.InventoryUID = CDbl(InvUID) Then

                                    ' The record price with this line's tax, so it can be compared
                                    ' with SalePrice. The record itself is left as it is.
                                    Dim taxedPrice = Item.AddTaxRate(Litem.TaxCode, qtyPriceRec.Price)

                                    ' Both sides include tax here, so the taxed bundle price per
                                    ' unit is compared with SalePrice as it stands.
                                    If taxedPrice / qtyPriceRec.Qty < Litem.SalePrice Then
                                        Litem.DiscountAmount = Litem.ListPrice - (taxedPrice / qtyPriceRec.Qty)
                                        Litem.Description = Litem.Description
                                        Litem.DiscountType = LineItem.DiscountTypeEnum.Qty

                                    End If
                                End If
                            Next 'Litem

                        ElseIf qtyPriceRec.Type = "F" Then
                            Dim chkQty2 As Integer = 0
                            Dim FreeChkQty As Integer = 0
                            Dim ListPrice As Decimal = 0
                            Dim FDisIndex As Integer = -1
                            Dim FIIndex As Integer = -1
                            For Each Litem As LineItem In lstLineItems
                                ' Matches on the record's InvUID and counts every quantity, not
                                ' only the units that passed the threshold. FDisIndex ends as the
                                ' LineNum of the last matching line with a nonzero SalePrice.
                                If Litem.InventoryUID = qtyPriceRec.InvUID Then
                                    chkQty2 = System.Convert.ToInt32(chkQty2 + Litem.Qty)
                                    ListPrice = Litem.ListPrice
                                    If Litem.SalePrice = 0 Then
                                        FreeChkQty = FreeChkQty + 1
                                        FIIndex = Litem.LineNum
                                    Else
                                        FDisIndex = Litem.LineNum
                                    End If
                                End If
                            Next
                            If chkQty2 >= qtyPriceRec.Qty Then
                                ' An existing line at SalePrice 0 counts as an earlier free line,
                                ' so no second one is added.
                                If FreeChkQty < 1 Then
                                    Dim FreeItem As New LineItem(qtyPriceRec.SL, Nothing)
                                    FreeItem.DiscountAmount = ListPrice
                                    FreeItem.DiscountType = LineItem.DiscountTypeEnum.Qty
                                    ' For example, 6 units with Qty 2 gives 3 free units, and 7
                                    ' units too: only whole bundles count.
                                    FreeItem.Qty = CInt(Int(chkQty2 / qtyPriceRec.Qty))
                                    ' The free line goes into the current sale's list, not
                                    ' lstLineItems. It takes that list's count before the add as
                                    ' its LineNum, so a sale of 5 lines gives it 5.
                                    FreeItem.LineNum = Sale.CurrentSale.getModelLineItems.Count
                                    Sale.CurrentSale.getModelLineItems.Add(FreeItem)
                                    ' FDisIndex, a LineNum, is used as a position in lstLineItems.
                                    ' The priced line loses as many units as were made free.
                                    lstLineItems(FDisIndex).Qty = lstLineItems(FDisIndex).Qty - FreeItem.Qty
                                    lstLineItems(FDisIndex).DiscountType = LineItem.DiscountTypeEnum.Qty
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return lstLineItems
    End Function

    ''' <summary>
    ''' Clears every discount field and returns SalePrice to ListPrice. Type A uses it on a line
    ''' whose units completed a bundle.
    ''' </summary>
    Private Sub restoreListPrice(ByRef lItem As LineItem)
        lItem.DiscountType = LineItem.DiscountTypeEnum.notDefined
        lItem.DiscountAmount = 0
        lItem.DiscountPercent = 0.0
        lItem.SalePrice = lItem.ListPrice
    End Sub
    ''' <summary>
    ''' Each overload starts with a Where condition on InvUID and adds And conditions on QTY, then
    ''' QPTYPE, narrowing the records returned.
    ''' </summary>
    Public Shared Function LoadQtyPrice(ByVal InvUID As Integer) As Generic.List(Of DBQtyPrice)
        Dim condition As DBCondition
        Dim conditions As New Generic.List(Of DBCondition)
        condition = New DBCondition("InvUID", "=", CStr(InvUID), "Where")
        conditions.Add(condition)
        Return DBQtyPrice.LoadList(conditions)
    End Function
    Public Shared Function LoadQtyPrice(ByVal InvUID As Integer, ByVal Qty As Integer) As Generic.List(Of DBQtyPrice)
        Dim condition As DBCondition
        Dim conditions As New Generic.List(Of DBCondition)
        condition = New DBCondition("InvUID", "=", CStr(InvUID), "Where")
        conditions.Add(condition)
        condition = New DBCondition("QTY", "=", CStr(Qty), "And")
        conditions.Add(condition)
        Return DBQtyPrice.LoadList(conditions)
    End Function
    Public Shared Function LoadQtyPrice(ByVal InvUID As Integer, ByVal Qty As Integer, ByRef Type As String) As Generic.List(Of DBQtyPrice)
        Dim condition As DBCondition
        Dim conditions As New Generic.List(Of DBCondition)
        condition = New DBCondition("InvUID", "=", CStr(InvUID), "Where")
        conditions.Add(condition)
        condition = New DBCondition("QTY", "=", CStr(Qty), "And")
        conditions.Add(condition)
        condition = New DBCondition("QPTYPE", "=", Type, "And")
        conditions.Add(condition)
        Return DBQtyPrice.LoadList(conditions)
    End Function

End Class
End Namespace
