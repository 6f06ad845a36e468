Namespace Model.Domain
''' <summary>
''' Works on the list passed to the constructor and changes it and its LineItem objects in place, so
''' the caller's list sees the added and removed lines until lstLineItems is reassigned to a new
''' list.
''' </summary>
Public Class MixAndMatch
    Private Property lstLineItems As List(Of LineItem)

    ''' <summary>
    ''' The list is stored by reference, not copied.
    ''' </summary>
    Public Sub New(ByVal value As List(Of LineItem))
        Me.lstLineItems = value
    End Sub

    ''' <summary>
    ''' Looks up the mix group by Code and runs every level of it over the lines. If no group is
    ''' found, the lines are still sorted, merged and renumbered. Message only ever has text
    ''' appended to it.
    ''' </summary>
    Public Function MixPrice(Code As String, ByRef Message As String) As List(Of LineItem)
        Dim lsDBMixGroupLevels As List(Of DBMixGroupLevels)
        Dim lstQueryCon As List(Of DBCondition) = New List(Of DBCondition)
        Dim mixgroup As DBMixGroups
        Dim condition = New DBCondition("Code", "=", Code, "Where")
        Dim flag As Boolean
        lstQueryCon.Add(condition)
        mixgroup = DBMixGroups.Load(lstQueryCon)
        If mixgroup IsNot Nothing Then
            ' This return skips the final sort and consolidateLineItems, so lines come back
            ' exactly as passed in.
            If mixgroup.Label = "Empty" Then
                Return lstLineItems
            End If
            ' Equal start and end dates mean the group has no date window and is always active.
            ' Otherwise Now must fall strictly between the two dates.
            If mixgroup.startdate = mixgroup.enddate Then
                flag = True
            ElseIf mixgroup.enddate > Now And mixgroup.startdate < Now Then
                flag = True
            Else
                flag = False
            End If
            If flag Then
                ' The label is added as soon as the group is active, even if no level's quantity
                ' is then reached.
                Message = Message + " Mix and Match - " + mixgroup.Label
                lstQueryCon.Clear()
                condition = New DBCondition("MixGroupUID", "=", mixgroup.MixGroupUID, "Where")
                lstQueryCon.Add(condition)
                lsDBMixGroupLevels = DBMixGroupLevels.LoadList(lstQueryCon)
                ' Levels run in the order LoadList returns them. Each level sees the lines as
                ' earlier levels left them, and buyqty and nextlevelitem start afresh for each
                ' one.
                For Each item As DBMixGroupLevels In lsDBMixGroupLevels
                    Dim listemprule As Char, buyqty As Decimal
                    buyqty = 0
                    ' nextlevelitem is how many more units the current, partly filled discount
                    ' group still needs. It goes down as lines add units and is reset to QtyLevel
                    ' once a group is complete.
                    Dim nextlevelitem As Decimal = New Decimal(item.QtyLevel)
                    Dim discyes = New List(Of LineItem)
                    Dim buy = New List(Of LineItem)
                    Dim finalbuy = New List(Of LineItem)

                    ' DiscountLevel -100 means free items. Below 100 it is a percentage. From 100
                    ' upward it is a price for QtyLevel units, read as DiscountLevel / 100.
                    If item.DiscountLevel = (-100) Then
                        listemprule = "O"
                    ElseIf item.DiscountLevel < 100 Then
                        listemprule = "P"
                    Else
                        listemprule = "D"
                    End If


                    ' A Spare of "I" discounts the qualifying lines directly instead of splitting
                    ' them into separate discount lines.
                    If Not (Trim(mixgroup.Spare) = "I") Then
                        If listemprule = "P" Then
                            ' partial discount percent
                            ' we will be buying some products on special price and some others on list price
                            Dim excdisc As Double = item.DiscountLevel

                            For Each line As LineItem In lstLineItems
                                If (line.PriceFactor = mixgroup.Code And line.DiscountPercent < item.DiscountLevel) And Not line.AllowDiscounts = "N" Then
                                    buyqty += line.Qty
                                End If
                            Next

                            If buyqty >= item.QtyLevel Then
                                ' does treshold for this qty level has been reached
                                lstLineItems.Sort(Function(x, y) x.MixLevelPercent(excdisc).CompareTo(y.MixLevelPercent(excdisc)))
                                ' we sort the array starting with products with the biggest discount percentage

                                lstLineItems.Reverse()
                                ' we reverse the array so that products with the biggest discount percentage are at the end of the array

                                For Each line As LineItem In lstLineItems
                                    If ((line.DiscountPercent * 100) = item.DiscountLevel) Then
                                        buyqty -= line.Qty
                                    End If
                                Next
                                ' we discard all products in the array with a given discount percentage that exceeds the expected discount level
                                ' we gather the max amount of items to buy
                                For Each line As LineItem In lstLineItems
                                    If (line.PriceFactor = mixgroup.Code And buyqty / nextlevelitem >= 1 And line.DiscountPercent < item.DiscountLevel) And Not line.AllowDiscounts = "N" And Not ((line.DiscountPercent * 100) = item.DiscountLevel) Then
                                        'every product inside the mix and match code and where qty>=qtylevel and that doesn't have discount or at least with a percentage inferior to the expected level can be bought at the given price
                                        Dim DiscountLinedisc = New LineItem(line.SL, Nothing)
                                        ' DiscountLevel is a whole percentage here. For example,
                                        ' ListPrice 10 and level 25 give a DiscountAmount of 2.5
                                        ' per unit.
                                        DiscountLinedisc.DiscountAmount = (line.ListPrice * item.DiscountLevel) / 100
                                        DiscountLinedisc.DiscountType = LineItem.DiscountTypeEnum.MM
                                        DiscountLinedisc.Qty = 0
                                        DiscountLinedisc.LineNum = line.LineNum
                                        ' Moves whole multiples of QtyLevel first. For example,
                                        ' Qty 7 with QtyLevel 3 moves 6 units and leaves 1 on the
                                        ' line.
                                        While (line.Qty / item.QtyLevel >= 1)
                                            line.Qty -= item.QtyLevel
                                            buyqty -= item.QtyLevel
                                            DiscountLinedisc.Qty += item.QtyLevel

                                            If line.Qty = 0 Then
                                                Exit While
                                            End If
                                        End While

                                        ' If the pool still holds a full level after the whole
                                        ' groups are taken, this line's remainder also goes to the
                                        ' discount line. It then counts toward the open group
                                        ' through nextlevelitem.
                                        If buyqty >= item.QtyLevel Then
                                            'even after the division of the qty level with the first discount line, we still have enough quantity left to make at least one discount line
                                            DiscountLinedisc.Qty += line.Qty
                                            buyqty -= line.Qty
                                            nextlevelitem -= line.Qty
                                            line.Qty = 0
                                        End If

                                        ' Takes only the units that complete the open group, and
                                        ' then starts a new group of QtyLevel.
                                        If line.Qty >= nextlevelitem Then
                                            DiscountLinedisc.Qty += nextlevelitem
                                            line.Qty -= nextlevelitem
                                            buyqty -= nextlevelitem
                                            nextlevelitem = item.QtyLevel
                                        ElseIf buyqty >= nextlevelitem Then
                                            ' the quantities within a discount line normally include quantities from different items, each item is then
                                            'presented on a separate order line, the next line is dealing with fractions of quantity that might be left
                                            ' and that need to be added up to the discount line or create a new order line

                                            ' we need here to check if these additional quantity are enough to create a new discount line or if they need to be
                                            ' gathered into the current discount line
                                            DiscountLinedisc.Qty += line.Qty
                                            nextlevelitem -= line.Qty
                                            buyqty -= line.Qty
                                            line.Qty = 0
                                        End If

                                        If DiscountLinedisc.Qty > 0 Then
                                            buy.Add(DiscountLinedisc)
                                        End If

                                        ' Emptied lines are collected and removed after the loop,
                                        ' because removing from lstLineItems inside its For Each
                                        ' throws InvalidOperationException.
                                        If line.Qty = 0 Then
                                            'every line that becomes null in quantity will be passed out of the orderline set
                                            discyes.Add(line)
                                        End If

                                    End If
                                Next
                            End If
                        ElseIf listemprule = "D" Then
                            'discount amount
                            for each line As LineItem In lstLineItems
                                ' DiscountLevel / 100 is the price for QtyLevel units, spread per
                                ' unit. For example, level 500 with QtyLevel 2 gives 2.5 a unit.
                                ' At ListPrice 4 that is a DiscountAmount of 1.5. Only lines
                                ' discounted by less than this qualify.
                                If (line.PriceFactor = mixgroup.Code And Convert.ToDouble(line.DiscountAmount) < (Convert.ToDouble(line.ListPrice) - (item.DiscountLevel / 100) / item.QtyLevel)) And Not line.AllowDiscounts = "N" Then
                                    buyqty += line.Qty
                                End If
                            Next

                            ' This sort runs even when the threshold below is not reached, so line
                            ' order changes in every case.
                            lstLineItems.Sort(Function(x, y) x.DiscountAmount.CompareTo(y.DiscountAmount))
                            ' sorting the array from the smallest to the biggest discount amount
                            ' the array should be recomposed so that all the items inside the array are meeting the criteria

                            If buyqty >= item.QtyLevel Then
                                for each line As LineItem In lstLineItems
                                    if (line.PriceFactor = mixgroup.Code And buyqty / nextlevelitem >= 1 And Convert.ToDouble(line.DiscountAmount) < Convert.ToDouble(line.ListPrice) - (item.DiscountLevel / 100) / item.QtyLevel) And Not line.AllowDiscounts = "N" Then
                                        'every product inside the mix and match code and where qty>=qtylevel and that doesn't have discount or at least with a percentage inferior to the expected level can be bought at the given price
                                        Dim discountLinedisc = new LineItem(line.SL,nothing)
                                        discountLinedisc.DiscountAmount = Convert.ToDouble(line.ListPrice) - ((item.DiscountLevel / 100) / item.QtyLevel)
                                        discountLinedisc.DiscountType = LineItem.DiscountTypeEnum.MM
                                        discountLinedisc.Qty = 0
                                        discountLinedisc.LineNum = line.LineNum
                                        While (line.Qty / item.QtyLevel >= 1)
                                            line.Qty -= item.QtyLevel
                                            buyqty -= item.QtyLevel
                                            discountLinedisc.Qty += item.QtyLevel

                                            If line.Qty = 0 Then
                                                Exit While
                                            End If
                                        End While

                                        If buyqty >= item.QtyLevel Then
                                            'even after the division of the qty level with the first discount line, we still have enough quantity left to make at least one discount line
                                            discountLinedisc.Qty += line.Qty
                                            buyqty -= line.Qty
                                            nextlevelitem -= line.Qty
                                            line.Qty = 0
                                        End If

                                        If line.Qty >= nextlevelitem Then
                                            discountLinedisc.Qty += nextlevelitem
                                            line.Qty -= nextlevelitem
                                            buyqty -= nextlevelitem
                                            nextlevelitem = item.QtyLevel
                                        ElseIf buyqty >= nextlevelitem Then
                                            ' the quantities within a discount line normally include quantities from different items, each item is then
                                            'presented on a separate order line, the next line is dealing with fractions of quantity that might be left
                                            ' and that need to be added up to the discount line or create a new order line

                                            ' we need here to check if these additional quantity are enough to create a new discount line or if they need to be
                                            ' gathered into the current discount line
                                            discountLinedisc.Qty += line.Qty
                                            nextlevelitem -= line.Qty
                                            buyqty -= line.Qty
                                            line.Qty = 0
                                        End If

                                        If discountLinedisc.Qty > 0 Then
                                            buy.Add(discountLinedisc)
                                        End If

                                        If line.Qty = 0 Then
                                            'every line that becomes null in quantity will be passed out of the orderline set
                                            discyes.Add(line)
                                        End If
                                    End If
                                next
                            End If
                        ElseIf listemprule = "O" Then
                            ' the criterias for responding to a given promotion are different here
                            ' it is necessary to count first the number of items hvaing a net price already set at null dues to the fact that
                            ' earlier orders with quantities smaller than the required quantity in this mix and match

                            Dim countf As Integer = 0 ' counting the amount of free items already set

                            ' Only lines already free in this group are counted.
                            For Each line As LineItem In lstLineItems
                                If line.PriceFactor = mixgroup.Code And Not line.AllowDiscounts = "N" Then
                                    buyqty += line.Qty
                                End If
                                If line.PriceFactor = mixgroup.Code And line.DiscountAmount = line.ListPrice And Not line.AllowDiscounts = "N" Then
                                    countf += line.Qty
                                End If
                            Next
                            ' Each unit already given free used up QtyLevel qualifying units, so
                            ' those are taken out of the pool. For example, 1 free unit with
                            ' QtyLevel 3 removes 3.
                            buyqty -= (countf * item.QtyLevel)

                            If buyqty >= item.QtyLevel Then
                                ' items should exceed the discount level threshold
                                ' there should be still enough quantity to validate a new offer

                                lstLineItems.Sort(Function(x, y) x.SalePrice.CompareTo(y.SalePrice))
                                ' array gets sorted from the cheapest to the most expensive
                                ' recomposition of the array with the free products on sale price will be first at the beginning of the array
                                ' the array should then be recomposed so that all the items inside the array are meeting the criteria
                                Dim countFree As Integer = 0

                                For Each line As LineItem In lstLineItems

                                    If line.PriceFactor = mixgroup.Code And buyqty / nextlevelitem >= 1 And Not line.DiscountAmount = line.ListPrice And Not line.AllowDiscounts = "N" Then
                                        ' products carrying the mix and match code remaining to be bought can be bought for free

                                        Dim DiscountLinedisc = New LineItem(line.SL, Nothing)
                                        DiscountLinedisc.DiscountAmount = line.ListPrice
                                        DiscountLinedisc.DiscountType = LineItem.DiscountTypeEnum.MM
                                        DiscountLinedisc.Qty = 0
                                        DiscountLinedisc.LineNum = line.LineNum

                                        ' Each free unit uses QtyLevel units of the pool.
                                        ' countFree builds up the QtyLevel - 1 units that are
                                        ' charged alongside it, for example 2 per free unit when
                                        ' QtyLevel is 3.
                                        While (buyqty / item.QtyLevel >= 1)

                                            line.Qty -= 1
                                            buyqty -= item.QtyLevel
                                            DiscountLinedisc.Qty += 1
                                            countFree += item.QtyLevel - 1
                                            If line.Qty = 0 Then
                                                Exit While
                                            End If
                                        End While

                                        ' Whatever is left on this line goes into a separate MM
                                        ' line with no discount, taking up the charged units
                                        ' counted in countFree.
                                        If line.PriceFactor = mixgroup.Code And countFree >= 0 And Not line.DiscountAmount = line.ListPrice And Not line.AllowDiscounts = "N" And line.Qty > 0 Then
                                            ' after having bought free products, we are making now a line with the discounted product itself and with the rest of the quantities set at 0

                                            Dim DiscountLine2disc = New LineItem(line.SL, Nothing)
                                            DiscountLine2disc.DiscountAmount = 0
                                            DiscountLine2disc.DiscountType = LineItem.DiscountTypeEnum.MM
                                            DiscountLine2disc.Qty = 0
                                            DiscountLine2disc.LineNum = line.LineNum
                                            ' Runs until countFree reaches zero or the line is
                                            ' empty, whichever comes first.
                                            While countFree > 0
                                                line.Qty -= 1
                                                countFree -= 1
                                                DiscountLine2disc.Qty += 1
                                                If line.Qty = 0 Then
                                                    Exit While
                                                End If
                                            End While

                                            If DiscountLine2disc.Qty > 0 Then
                                                buy.Add(DiscountLine2disc)
                                            End If

                                        End If

                                        If DiscountLinedisc.Qty > 0 Then
                                            'the report must be added t0 buy
                                            buy.Add(DiscountLinedisc)
                                        End If
                                        If line.Qty = 0 Then
                                            'the line is put into discyes
                                            discyes.Add(line)
                                        End If


                                        ' this is the logic if the free product is the same code than the discounted product
                                    ElseIf line.PriceFactor = mixgroup.Code And countFree >= 0 And Not line.DiscountAmount = line.ListPrice And Not line.AllowDiscounts = "N" Then
                                        ' the promotion has been validated, but the quantity to buy at discount is multiple of the quantity leevel
                                        ' the discounted product will not get additional quantity. The below code ensures that new lines will be made for passing the remaining quantities
                                        ' we are then just considering the discount product now alone

                                        Dim DiscountLinedisc = New LineItem(line.SL, Nothing)
                                        DiscountLinedisc.DiscountAmount = 0
                                        DiscountLinedisc.DiscountType = LineItem.DiscountTypeEnum.MM
                                        DiscountLinedisc.Qty = 0
                                        DiscountLinedisc.LineNum = line.LineNum

                                        While countFree > 0

                                            line.Qty -= 1
                                            countFree -= 1
                                            DiscountLinedisc.Qty += 1
                                            If line.Qty = 0 Then
                                                Exit While
                                            End If
                                        End While

                                        If DiscountLinedisc.Qty > 0 Then
                                            buy.Add(DiscountLinedisc)
                                        End If
                                        If line.Qty = 0 Then

                                            discyes.Add(line)

                                        End If
                                    End If
                                Next
                            End If
                        End If
                        ' New lines are added only after the loops, so no enumerated list is
                        ' modified while it is being walked.
                        For Each Line As LineItem In buy

                            lstLineItems.Add(Line)
                            ' we are adding all the new lines to buy

                        Next
                        For Each Line As LineItem In discyes
                            lstLineItems.Remove(Line)
                            ' we will remove all the lines with 0 quantities

                        Next
                        Dim repriced As Boolean = False
                        ' The upper bound of a For loop is fixed when the loop starts. The i <
                        ' Count check keeps the index in range if the list gets shorter.
                        For i As Integer = 0 To lstLineItems.Count - 1
                            If i < lstLineItems.Count Then
                                ' Quantity-discounted lines are reset and priced again. After the
                                ' reset DiscountAmount is 0, so any promo price below ListPrice is
                                ' applied.
                                If lstLineItems(i).DiscountType = LineItem.DiscountTypeEnum.Qty Then
                                    lstLineItems(i).DiscountAmount = 0
                                    lstLineItems(i).DiscountType = LineItem.DiscountTypeEnum.notDefined
                                    Dim PP As New PromoPrices(lstLineItems(i).ListPrice, DBInventory.sSLPack(lstLineItems(i).SL), lstLineItems(i).DepartmentCode, Now)
                                    If lstLineItems(i).ListPrice - PP.BestPrice > lstLineItems(i).DiscountAmount Then
                                        lstLineItems(i).DiscountAmount = lstLineItems(i).ListPrice - PP.BestPrice
                                        lstLineItems(i).DiscountType = LineItem.DiscountTypeEnum.Promo
                                    End If
                                    Dim Qprice As New QtyPrice(lstLineItems)
                                    ' Each call replaces finalbuy. Only the list from the last
                                    ' Qty-discounted line becomes lstLineItems below.
                                    finalbuy = Qprice.BestPrice(lstLineItems(i).InventoryUID)
                                    repriced = True
                                End If
                            End If
                        Next
                        If repriced Then
                            ' Later levels work on this new list, not the one the level started
                            ' with.
                            lstLineItems = finalbuy
                        End If
                    Else
                        ' the discount is applied directly on the qualifying lines
                        If listemprule = "P" Then
                            For Each line As LineItem In lstLineItems
                                If line.PriceFactor = mixgroup.Code And line.DiscountPercent < item.DiscountLevel And Not line.AllowDiscounts = "N" Then
                                    buyqty += line.Qty
                                End If
                            Next

                            If buyqty >= item.QtyLevel Then
                                For Each line As LineItem In lstLineItems
                                    If line.PriceFactor = mixgroup.Code And line.DiscountPercent < item.DiscountLevel And Not line.AllowDiscounts = "N" Then
                                        ' DiscountLevel is stored as it is, with no split line.
                                        ' Every qualifying line is discounted once the pool
                                        ' reaches the threshold.
                                        line.DiscountPercent = item.DiscountLevel
                                        line.DiscountType = LineItem.DiscountTypeEnum.MM
                                    End If
                                Next
                            End If
                        ElseIf listemprule = "D" Then
                            For Each line As LineItem In lstLineItems
                                If line.PriceFactor = mixgroup.Code And Convert.ToDouble(line.DiscountAmount) < Convert.ToDouble(line.ListPrice) - (item.DiscountLevel / 100) / item.QtyLevel And Not line.AllowDiscounts = "N" Then
                                    buyqty += line.Qty
                                End If
                            Next

                            If buyqty >= item.QtyLevel Then
                                For Each line As LineItem In lstLineItems
                                    If line.PriceFactor = mixgroup.Code And Convert.ToDouble(line.DiscountAmount) < Convert.ToDouble(line.ListPrice) - (item.DiscountLevel / 100) / item.QtyLevel And Not line.AllowDiscounts = "N" Then
                                        ' Same per-unit price as in the split branch:
                                        ' DiscountLevel / 100 shared over QtyLevel units.
                                        line.DiscountAmount = Convert.ToDouble(line.ListPrice) - ((item.DiscountLevel / 100) / item.QtyLevel)
                                        line.DiscountType = LineItem.DiscountTypeEnum.MM
                                    End If
                                Next
                            End If
                        End If
                    End If
                Next
            End If
        End If
        ' Groups split lines next to their source by LineNum before merging. List.Sort is not
        ' stable, so lines that share a LineNum can come out in any order.
        lstLineItems.Sort(Function(x, y) x.LineNum.CompareTo(y.LineNum))
        consolidateLineItems()
        Return lstLineItems
    End Function

    ''' <summary>
    ''' Clears every discount field so SalePrice equals ListPrice again.
    ''' </summary>
    Private Sub restoreListPrice(ByRef lItem As LineItem)
        lItem.DiscountType = LineItem.DiscountTypeEnum.notDefined
        lItem.DiscountAmount = 0
        lItem.DiscountPercent = 0
        lItem.SalePrice = lItem.ListPrice

    End Sub

    ''' <summary>
    ''' Duplicates are whatever LineItem.Equals reports as equal, which is also what Contains uses.
    ''' The first occurrence is kept and takes the later quantities.
    ''' </summary>
    Private Sub consolidateLineItems()
        'Iterate through the linItems. For those with the same SL, consolidate by adding
        'the quantitites. 
        'Create a group of line items with exactly the same attributes and 0 qty
        'Finally clean lineItems from the above group
        Dim lstTobeDeleted As New List(Of LineItem)
        Dim lstNoDups As New List(Of LineItem)
        Dim lstTobeCleaned As New List(Of LineItem)
        Dim linenum As Integer = 0

        For Each line1 As LineItem In Me.lstLineItems
            ' Every LineNum is cleared before the duplicate checks and given again from 0 at the
            ' end.
            line1.LineNum = 0
        Next

        For Each line As LineItem In Me.lstLineItems
            If lstNoDups.Contains(line) Then
                lstTobeDeleted.Add(line)
            Else
                lstNoDups.Add(line)
            End If
        Next

        For Each line1xist As LineItem In lstNoDups
            For Each lineTobeDeteted As LineItem In lstTobeDeleted
                ' Quantities are added to the kept line, so the totals per equal group stay the
                ' same after the duplicates are dropped.
                If lineTobeDeteted.Equals(line1xist) Then
                    line1xist.Qty += lineTobeDeteted.Qty
                End If
            Next
        Next

        ' Lines whose total quantity is 0 are collected first and removed in a second pass,
        ' because removing inside the For Each would throw.
        For Each lineTobeZapped As LineItem In lstNoDups
            If lineTobeZapped.Qty = 0 Then
                lstTobeCleaned.Add(lineTobeZapped)
            End If
        Next

        For Each lineTobeRemoved As LineItem In lstTobeCleaned
            lstNoDups.Remove(lineTobeRemoved)
        Next

        For Each linevariable As LineItem In lstNoDups
            linevariable.LineNum = linenum
            linenum += 1
        Next

        ' Replaces the list, so the list passed to the constructor no longer follows later
        ' changes.
        Me.lstLineItems = lstNoDups

    End Sub

End Class
End Namespace
