' Holds the point-of-sale transaction being rung up and the operations that change it. Shared
' functions work on one class-level current sale, created lazily by CurrentSale, and change its
' lines, discounts, taxes and tenders, then call UpdatePrices to recompute SubTotal, sTax,
' Discount and AmountOwed. Tenders and taxes sit in lists of five slots made by Intialize, and the
' load and save code index them by position 0 to 4. Sales are rebuilt from DBSale rows or holds by
' the Load and LoadSale overloads and written by SimpleSave. Save adds line, customer, serial and
' account work and keeps a step log that UndoFailedSave replays to mark an interrupted sale
' abandoned.
Imports System.IO
Imports System.ComponentModel
Imports CAP.Configuration
Imports CAP.DomainModel

Namespace Model.Domain
''' <summary>
''' The constructor is private, so other code gets instances through CurrentSale, GetTempSale,
''' Cancel, Copy or the Load and LoadSale overloads.
''' </summary>
Public Class Sale

    ''' <summary>
    ''' The shared current sale that every shared editing function acts on. CurrentSale creates it
    ''' when missing; Cancel, ResetSale, MakeReturn, MakeCurrent, SetTempToCurrent and a completed
    ''' Save replace it.
    ''' </summary>
    Private Shared mSale As Sale
    ''' <summary>
    ''' -1 means the sale did not come from a hold record; Save finalizes a work order or layaway
    ''' only when this is set and HoldReference is not blank.
    ''' </summary>
    Public Property HoldUID As Integer = -1
    ''' <summary>
    ''' -1 means this is not a return of a saved sale. MakeReturn stores the original SalesID here,
    ''' and Save then marks that sale's stored lines "SP" and adds a note to it.
    ''' </summary>
    Public Property IDReturnedSale As Integer = -1
    ''' <summary>
    ''' Set by MakeCurrent and by a completed Save to the sale that was current before the switch.
    ''' </summary>
    Private Shared mPreviousSale As Sale
    Public Shared ReadOnly Property PreviousSale As Sale
        Get
            Return mPreviousSale
        End Get
    End Property
    ''' <summary>
    ''' Five tender slots; a slot whose PaymentType is blank counts as free for AddTender and
    ''' AddCash, and slot order matches the five tender columns of DBSale.
    ''' </summary>
    Public Property lstTender() As List(Of Tender)
    ''' <summary>
    ''' Five tax entries; UpdatePrices sums Taxs over indexes 0 to 4 into sTax, and SimpleSave
    ''' writes them to the five DBSale tax columns.
    ''' </summary>
    Public Property lstTaxes() As List(Of Tax)
    ''' <summary>
    ''' Read only by Save, and only when the store tracks returns; the SL of each of its lines goes
    ''' into the save log before InternalUse.Save runs.
    ''' </summary>
    Public Property InternalUseSale As Sale
    Private lstLineItems As List(Of LineItem)
    ''' <summary>
    ''' Returns the sale's own list, not a copy, so changes made through it change the sale; setting
    ''' it replaces the list without repricing.
    ''' </summary>
    Public Property getModelLineItems As List(Of LineItem)
        Get
            Return lstLineItems

        End Get
        Set(ByVal value As List(Of LineItem))
            lstLineItems = value
        End Set
    End Property
    Public Property ShipToAddress As String
    Public Property sROAInvoice As List(Of ROAInvoice)
    Public Property SaleDate As Date
    ''' <summary>
    ''' Builds a new BindingList of presentation wrappers on each read, so adding to or removing
    ''' from the returned list leaves lstLineItems unchanged.
    ''' </summary>
    Public ReadOnly Property getLineItems As BindingList(Of CAP.PresentationModel.LineItem)
        Get
            Dim pAL As New BindingList(Of CAP.PresentationModel.LineItem)
            For Each liOneLineItem In lstLineItems
                pAL.Add(New CAP.PresentationModel.LineItem(liOneLineItem))
            Next
            Return pAL
        End Get
    End Property
    Public Property LastItemAdded As DBInventory
    Public Property Invoice As String
    Public Property SalesID As Integer
    Public Property SubTotal As Decimal
    Public Property sTax As Decimal
    ''' <summary>
    ''' Positive means money is still due, negative means the customer paid more than the total;
    ''' ChangeDue turns a negative value into the change amount.
    ''' </summary>
    Public Property AmountOwed As Decimal

    ''' <summary>
    ''' A new sale starts as a space. VoidSale sets "V", UndoFailedSave sets "L" on the stored row,
    ''' and Save skips its follow-up work when the stored status is "P".
    ''' </summary>
    Public Property Status As Char
    Public Property Description As String

    Public Property Discount As Decimal

    ''' <summary>
    ''' Set by DiscountSaleByPercent; AddItem applies it to each line added afterwards so new lines
    ''' get the same percent as earlier ones.
    ''' </summary>
    Public Property DiscountPercent As Decimal

    ''' <summary>
    ''' Backing store for Customer; LoadSale from a hold writes it directly so the setter's
    ''' repricing does not run on the held lines.
    ''' </summary>
    Private Property pCustomer As Customer

    ''' <summary>
    ''' Assigning Nothing is ignored and keeps the current customer. For a customer whose ARCode is
    ''' not "Empty", every line's price is restored and its discounts are worked out again for that
    ''' customer.
    ''' </summary>
    Public Property Customer() As Customer
        Get
            Return pCustomer
        End Get

        Set(ByVal value As Customer)
            If value IsNot Nothing Then
                pCustomer = value
                If value.ARCode <> "Empty" Then
                    ' Prices are restored first so discounts from a previous customer are not
                    ' stacked on the new ones.
                    For Each LI In lstLineItems
                        LI.restorePrice()
                    Next


                    Dim LDiscounts As New Discounts(lstLineItems, pCustomer)
                    Dim NDX As Integer = 0
                    Dim LineNdx As Integer = 0

                    For LineNdx = 0 To lstLineItems.Count - 1
                        NDX = LineNdx
                        ' The line's discount amount and type are cleared before LineItemDiscounts
                        ' receives them, so each line's single-item discount is worked out afresh.
                        lstLineItems(NDX).DiscountAmount = 0
                        lstLineItems(NDX).DiscountType = 0
                        LDiscounts.LineItemDiscounts(New Item(lstLineItems(NDX).InventoryUID), lstLineItems(NDX).DiscountAmount, lstLineItems(NDX).DiscountType, lstLineItems(NDX).ListPrice, lstLineItems(NDX).LineTotal) '//do single item discounts
                        ' Sale-wide discounts for this line's SL and price factor are evaluated
                        ' with line index -1, and UpdatePrices refreshes the totals after each
                        ' line.
                        LDiscounts.SaleDiscounts(lstLineItems(NDX).SL, lstLineItems(NDX).PriceFactor, Message, -1)
                        UpdatePrices()
                    Next

                End If
            End If

        End Set
    End Property

    Public Property Remarks As String
    Public Property SellingSalesCode As SalesCode
    Public Property Station As Integer
    Public Property HoldReference As String
    Public Property CurrentLine As Integer

    Public Property SaleSerialCodes As List(Of DBSerial)
    Public Property ReturnSerialCodes As List(Of DBSerial)

    Public Property LastQtyChange As Decimal

    ''' <summary>
    ''' MemberwiseClone copies every field, then each list below is rebuilt from per-element Copy
    ''' calls so the clone can be edited without touching the source's lines, taxes, tenders,
    ''' serials or account invoices. Other reference properties such as Customer, SellingSalesCode,
    ''' LastItemAdded and InternalUseSale still point to the same objects as the source, and a list
    ''' that is Nothing in the source stays Nothing.
    ''' </summary>
    Public Shared Function Copy(value As Sale) As Sale
        ' Copy object.
        Dim clone As New Sale
        clone = DirectCast(value.MemberwiseClone, Sale)

        ' Now change value-holding properties.
        With clone

            If value.lstLineItems IsNot Nothing Then
                Dim TempList As New List(Of LineItem)
                For Each L In value.lstLineItems
                    TempList.Add(LineItem.Copy(L))
                Next
                .lstLineItems = TempList
            End If

            If value.lstTaxes IsNot Nothing Then
                Dim TempList As New List(Of Tax)
                For Each L In value.lstTaxes
                    TempList.Add(Tax.Copy(L))
                Next
                .lstTaxes = TempList
            End If

            If value.lstTender IsNot Nothing Then
                Dim TempList As New List(Of Tender)
                For Each L In value.lstTender
                    TempList.Add(Tender.Copy(L))
                Next
                .lstTender = TempList
            End If
            .Remarks = value.Remarks

            If value.ReturnSerialCodes IsNot Nothing Then
                Dim TempList As New List(Of DBSerial)
                For Each L In value.ReturnSerialCodes
                    TempList.Add(DBSerial.Copy(L))
                Next
                .ReturnSerialCodes = TempList
            End If

            If value.sROAInvoice IsNot Nothing Then
                Dim TempList As New List(Of ROAInvoice)
                For Each L In value.sROAInvoice
                    TempList.Add(ROAInvoice.Copy(L))
                Next
                .sROAInvoice = TempList
            End If
            .SaleDate = value.SaleDate

            If value.SaleSerialCodes IsNot Nothing Then
                Dim TempList As New List(Of DBSerial)
                For Each L In value.SaleSerialCodes
                    TempList.Add(DBSerial.Copy(L))
                Next
                .SaleSerialCodes = TempList
            End If


        End With
        Return clone
    End Function

    ''' <summary>
    ''' When tax is included in prices, SubTotal already holds the tax, so sTax is not added again.
    ''' Math.Round on a Decimal rounds half to even: SubTotal 10.005 and sTax 0.80 give 10.805,
    ''' which becomes 10.80.
    ''' </summary>
    Public ReadOnly Property Total() As Decimal
        Get
            If (StoreSettings.getInstance.Country.TaxInPrice) Then
                Return Math.Round(SubTotal, 2)
            End If

            Return Math.Round(SubTotal + sTax, 2)
        End Get
    End Property


    ''' <summary>
    ''' Text describing the last action, set by the shared functions for the caller to show; AddItem
    ''' clears it after pricing.
    ''' </summary>
    Private mMessage As String
    Public ReadOnly Property Message() As String
        Get
            Return mMessage
        End Get
    End Property

    ''' <summary>
    ''' An overpaid sale returns the overpayment: AmountOwed -3.50 gives 3.50. Otherwise the change
    ''' is the sum of negative cash tender amounts, so a cash slot of -2.00 gives 2.00 even when
    ''' AmountOwed is 0.
    ''' </summary>
    Public ReadOnly Property ChangeDue() As Decimal
        Get

            If AmountOwed < 0 Then Return Math.Abs(AmountOwed)

            Dim decTemp As Decimal = 0
            For Each myNDX In lstTender
                If myNDX.PaymentType = "Cash" And myNDX.Amount < 0 Then
                    decTemp = decTemp + Math.Abs(myNDX.Amount)
                End If
            Next
            Return decTemp

        End Get
    End Property


    ''' <summary>
    ''' Taken only in CurrentSale while creating the first sale; the other assignments to mSale do
    ''' not lock it.
    ''' </summary>
    Private Shared classLocker As New Object() ' shared, to lock on a shared (class-level) state


    ''' <summary>
    ''' Set on the sale by TaxOverride; line-level overrides set the flag on the line only.
    ''' </summary>
    Public Property TaxWasChanged As Boolean = False
    Public Property TaxChanged As Char = Nothing
    Public Property VerifiedAge As Integer = 0

    ''' <summary>
    ''' Intialize builds the five tax and tender slots that the rest of the class indexes without
    ''' checking, then the status is set to a space.
    ''' </summary>
    Private Sub New()

        Intialize()
        Status = " "c

    End Sub

    ''' <summary>
    ''' One candidate line for CancelFoodStampSale: its position in lstLineItems, its per-unit price
    ''' used for sorting, its total, and the inventory item whose tax code is restored.
    ''' </summary>
    Private Class FoodStampSort
        Public Property LineTotal As Decimal
        Public Property weight As Decimal
        Public Property pItem As Item
        Public Property pPlace As Integer
    End Class

    ''' <summary>
    ''' Sums LineTotal over the food stamp lines, reading each total before that line's tax code is
    ''' set to "0". Totals are recomputed only when at least one line actually had its tax changed.
    ''' </summary>
    Public Function GetFoodstampAmount() As Decimal


        Dim FoodStampAmount As Decimal = 0
        Dim flagTaxRemove As Boolean = False

        For Each LineItem In lstLineItems
            If LineItem.FoodStamp Then
                FoodStampAmount += LineItem.LineTotal
                If LineItem.TaxCode <> "0" Then
                    LineItem.SetTax("0"c)
                    flagTaxRemove = True
                End If
            End If
        Next
        If flagTaxRemove Then
            UpdatePrices()
        End If

        Return FoodStampAmount

    End Function


    Public Sub CancelFoodStampSale(ByVal AmountAllowed As Decimal)
        Dim place As Integer = 0
        Dim total As Decimal = 0
        Dim sortLineItems As New List(Of FoodStampSort)

        Dim oneSort As FoodStampSort

        CurrentSale()

        For Each LineItem As LineItem In lstLineItems
            If LineItem.FoodStamp Then
                Dim oneItem As New Item(LineItem.SL)
                If oneItem.TaxCode <> "0" Then

                    ' With an allowed amount of 0 the loop ends before any line is collected, the
                    ' total stays 0, and the check below returns without changes.
                    If AmountAllowed = 0 Then Exit For

                    oneSort = New FoodStampSort

                    oneSort.pItem = oneItem
                    oneSort.pPlace = place
                    ' Per-unit price used only as the sort key.
                    oneSort.weight = LineItem.LineTotal / LineItem.Qty
                    oneSort.LineTotal = LineItem.LineTotal

                    sortLineItems.Add(oneSort)
                    total += LineItem.LineTotal

                End If
            End If

            place += 1
        Next

        ' Nothing changes when the qualifying lines total less than the allowed amount or there
        ' are none.
        If total < AmountAllowed Or total = 0 Then Exit Sub

        sortLineItems.Sort(Function(x, y) x.weight.CompareTo(y.weight))

        For Each oneLine In sortLineItems
            ' Strictly less than: a line equal to the remaining amount stops the walk and keeps
            ' its zero tax.
            If (oneLine.LineTotal < AmountAllowed) Then
                lstLineItems(oneLine.pPlace).SetTax(oneLine.pItem.TaxCode)
                AmountAllowed -= oneLine.LineTotal
            Else
                ' Jumping to the label at the end of the Sub ends the walk early.
                GoTo printSale
            End If
        Next

printSale:
    End Sub

    ''' <summary>
    ''' The new sale is not made current; SetTempToCurrent installs it later, and unlike MakeCurrent
    ''' it leaves PreviousSale unchanged.
    ''' </summary>
    Public Shared Function GetTempSale() As Sale
        Return New Sale
    End Function

    Public Shared Sub SetTempToCurrent(ByRef pSale As Sale)
        mSale = pSale

    End Sub

    ''' <summary>
    ''' Resets lines, taxes, tenders and totals to a new state with five zeroed tax and tender
    ''' slots. The Customer assignment passes Nothing, which the setter ignores, so Clear keeps the
    ''' existing customer.
    ''' </summary>
    Public Sub Intialize()

        lstLineItems = New List(Of LineItem)
        lstTaxes = New List(Of Tax)
        lstTender = New List(Of Tender)
        Customer = Nothing
        For NDX As Integer = 0 To 4
            Dim pTax As New Tax
            Dim pTender As New Tender
            pTax.Amount = 0
            pTax.Rate = 0
            pTax.Taxs = 0
            lstTaxes.Add(pTax)

            pTender.Amount = 0
            pTender.PaymentType = ""
            pTender.Reference = ""
            lstTender.Add(pTender)

        Next

        SellingSalesCode = SalesCode.CurrentUser
        ' The station number comes from the database settings, not from the caller.
        Station = DatabaseSettings.GetDatabaseSetting.Station
        Discount = 0
        DiscountPercent = 0
        SubTotal = 0
        sTax = 0
        AmountOwed = 0
        SalesID = -1
        SaleDate = Now
        ' -1 marks no current line; consolidateLineItems moves it back into range before using it.
        CurrentLine = -1

    End Sub

    ''' <summary>
    ''' Scans from slot 4 down to 0 so the last match kept is the lowest index that already holds
    ''' cash or is free. Example: slots Check, blank, Cash, blank, blank choose slot 1. AmountOwed
    ''' is lowered directly, without UpdatePrices.
    ''' </summary>
    Public Sub AddCash(Amount As Decimal)
        Dim NDX As Integer
        For sNDX As Integer = 4 To 0 Step -1
            If lstTender(sNDX).PaymentType = "Cash" Or lstTender(sNDX).PaymentType = "" Then
                NDX = sNDX
            End If
        Next

        lstTender(NDX).TenderType = 1
        lstTender(NDX).Amount += Amount
        lstTender(NDX).PaymentType = "Cash"
        AmountOwed = AmountOwed - Amount

    End Sub

    ''' <summary>
    ''' Adds one item by code to the current sale, merges it with matching lines, applies discounts,
    ''' reprices, and adds any linked item the same way. pdQty is a quantity, or a price when
    ''' pbIsAmount is set.
    ''' </summary>
    Public Shared Function AddItem(ByVal psID As String, Optional ByVal pdQty As Decimal = 1.0, Optional pbIsAmount As Boolean = False) As Sale

        Dim pSale As Sale = CurrentSale()
        Dim pNewLI As New LineItem(psID, pSale.Customer)
        Dim inventoryUID As Integer = pNewLI.InventoryUID
        pSale.LastQtyChange = pdQty
        ' An amount entry sells one unit at the given price and skips the sale discount pass
        ' below.
        If pbIsAmount Then
            pNewLI.Qty = 1
            pNewLI.SalePrice = pdQty
        Else
            pNewLI.Qty = pdQty
        End If

        ' An unknown code leaves the lines untouched; only LastQtyChange and the message change.
        If pNewLI.Description <> "Item Not Found" Then 'If it's not a valid code then don't do anything
            ' The count before adding is the index the new line will have.
            pNewLI.LineNum = pSale.lstLineItems.Count

            If pSale.DiscountPercent <> 0 Then ' if we have a % age discount on the sale, it needs to be applied to the line Item or the balance will be wrong.
                pNewLI.DiscountPercentAmount(pSale.DiscountPercent)
                pNewLI.Exception = "SD"
            End If
            pSale.lstLineItems.Add(pNewLI) 'Add this to the open sale

            pSale.CurrentLine = pSale.lstLineItems.Count - 1
            ' Merges the new line with any equal line and points CurrentLine at the merged line
            ' whose quantity has the same sign as before.
            pSale.consolidateLineItems(pNewLI.InventoryUID)


            ' CurrentLine then moves to the last line of the same inventory item still selling at
            ' its list price, so it skips discounted lines of that item.
            For Each i In pSale.lstLineItems
                If inventoryUID = i.InventoryUID Then
                    If i.SalePrice = i.ListPrice Then
                        pSale.CurrentLine = i.LineNum
                    End If
                End If
            Next

            If pbIsAmount = False Then
                Dim LDiscounts As New Discounts(pSale.lstLineItems, pSale.Customer)
                ' SaleDiscounts returns the line list to use from now on, which replaces the
                ' sale's list.
                pSale.lstLineItems = LDiscounts.SaleDiscounts(pNewLI.SL, pNewLI.PriceFactor, pSale.Message, pSale.CurrentLine)
            End If

            pSale.UpdatePrices()
            pSale.mMessage = ""
            ' A second merge runs because the discount pass may leave lines that are equal again.
            pSale.consolidateLineItems(pNewLI.InventoryUID)

            ' When the code is not found as given, a second lookup retries it with "." appended.
            pSale.LastItemAdded = DBInventory.Load(psID)
            If pSale.LastItemAdded.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                pSale.LastItemAdded = DBInventory.Load(psID & ".")
            End If
            If Trim(pNewLI.LinkItem) <> "" Then
                ' The linked item goes through this same function with the default quantity of 1.
                Sale.AddItem(pNewLI.LinkItem)
            End If
        Else
            pSale.mMessage = "Item Not Found"
        End If
        Return pSale
    End Function

    ''' <summary>
    ''' Appends a prepared line without merging or running discounts. A line with no age check yet
    ''' takes its department's value, the list is created when missing, and LineNum is set to the
    ''' line's index.
    ''' </summary>
    Public Sub AddLineItemToSale(ByRef pLineItem As LineItem)
        If pLineItem.AgeVerification = 0 Then pLineItem.AgeVerification = Department.LoadDepartment(pLineItem.DepartmentCode).CheckAge()
        If lstLineItems Is Nothing Then
            lstLineItems = New List(Of LineItem)
        End If
        pLineItem.LineNum = lstLineItems.Count
        lstLineItems.Add(pLineItem)
        UpdatePrices()
    End Sub

    ''' <summary>
    ''' Stores the tender in the first free slot; setting NDX to 5 ends the For loop after that one
    ''' placement. Tip tenders do not reduce AmountOwed, matching UpdatePrices.
    ''' </summary>
    Public Sub AddTender(ByRef pTender As Tender)

        For NDX As Integer = 0 To 4
            If lstTender(NDX).PaymentType = "" Then
                lstTender(NDX) = pTender
                NDX = 5

            End If
        Next
        If pTender.PaymentType <> "Tip" Then AmountOwed = AmountOwed - pTender.Amount

    End Sub

    '''<summary>Adds A store Coupon to the sale
    '''</summary>
    '''<param name="CouponAmount">
    '''     Decimal: coupon for the transaction
    '''</param>
    '''<returns>
    '''     Sale: Current sale with a store coupon added
    '''</returns>
    Public Shared Function AddStoreCoupon(CouponAmount As Decimal) As Sale
        Dim pSale As Sale = CurrentSale()
        ' The coupon is an ordinary line item, so UpdatePrices counts it in SubTotal like any
        ' other line.
        Dim CouponLineItem As LineItem = LineItem.CreateStoreCoupon(CouponAmount)
        pSale.AddLineItemToSale(CouponLineItem)
        pSale.UpdatePrices()
        pSale.mMessage = "A store coupon of " & CouponAmount & " was added to the sale."
        Return pSale
    End Function


    '''<summary>Adds A vendor Coupon to the sale
    '''</summary>
    '''<param name="CouponAmount">
    '''     Decimal: coupon for the transaction
    ''' </param>
    '''<returns>
    '''     Sale: Current sale with a vendor coupon added
    ''' </returns>
    Public Shared Function AddVendorCoupon(CouponAmount As Decimal) As Sale
        Dim pSale As Sale = CurrentSale()
        ' As with store coupons, the coupon becomes a line item and is totalled by UpdatePrices.
        Dim CouponLineItem As LineItem = LineItem.CreateVendorCoupon(CouponAmount)
        pSale.AddLineItemToSale(CouponLineItem)
        pSale.UpdatePrices()
        pSale.mMessage = "A vendor coupon of " & CouponAmount & " was added to the sale."
        Return pSale
    End Function

    ''' <summary>
    ''' The current sale is dropped without saving and PreviousSale is left unchanged; the new empty
    ''' sale carries the message.
    ''' </summary>
    Public Shared Function Cancel(Optional ByVal message As String = "Sale Cancelled") As Sale
        mSale = New Sale
        mSale.mMessage = message
        Return mSale
    End Function

    ''' <summary>
    ''' Same as Cancel but without setting a message.
    ''' </summary>
    Public Shared Sub ResetSale()
        mSale = New Sale
    End Sub
    ''' <summary>
    ''' Resets this instance in place, unlike ResetSale, which replaces the shared current sale.
    ''' </summary>
    Public Sub Clear()
        Intialize()
    End Sub

    ''' <summary>
    ''' Sets a line's quantity, reruns sale discounts for its SL and price factor, and changes any
    ''' linked item to the same quantity. LastQtyChange is old minus new: 3 units changed to 1
    ''' stores 2.
    ''' </summary>
    Public Shared Function ChangeLineItemQuantity(piLineNum As Integer, pdQty As Double) As Sale

        Dim NDX As Integer
        Dim pSale As Sale = CurrentSale()
        Dim NewSL As String = pSale.lstLineItems(piLineNum).SL
        Dim NewFact As Char = pSale.lstLineItems(piLineNum).PriceFactor
        pSale.LastQtyChange = pSale.lstLineItems(piLineNum).Qty - pdQty
        Dim newLinkItem As String = pSale.lstLineItems(piLineNum).LinkItem
        Dim pDiscounts As New Discounts(pSale.lstLineItems, pSale.Customer)

        If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
            pSale.lstLineItems(piLineNum).Qty = pdQty
            NDX = piLineNum
            pSale.lstLineItems = pDiscounts.SaleDiscounts(NewSL, NewFact, pSale.Message, NDX)
            pSale.UpdatePrices()
            pSale.mMessage = "SL " & NewSL & " quantity changed to " & pdQty
        Else
            pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
        End If

        If Trim(newLinkItem) <> "" Then
            ' The link code is unpacked to an SL and every line with that SL is changed through
            ' ChangeLineItemQuantitySL.
            ChangeLineItemQuantitySL(DBInventory.sSLUnpack(newLinkItem), pdQty)
        End If
        Return pSale

    End Function

    ''' <summary>
    ''' Each line whose trimmed SL matches gets the new quantity through ChangeLineItemQuantity,
    ''' addressed by its position in the list.
    ''' </summary>
    Public Shared Sub ChangeLineItemQuantitySL(ByVal SL As String, ByVal pdQty As Double)
        Dim pSale As Sale = CurrentSale()
        Dim lineNum As Integer = 0

        For Each lineItem In pSale.lstLineItems
            If Trim(lineItem.SL) = Trim(SL) Then
                ChangeLineItemQuantity(lineNum, pdQty)
            End If
            lineNum += 1
        Next

    End Sub

    ''' <summary>
    ''' Expects at least eight characters in year, month, day order: characters 4 and 5 become the
    ''' month, 6 and 7 the day, and 0 to 3 the year. A shorter string throws an index error.
    ''' </summary>
    Public Function correctDate(ByVal sdate As String) As String 'get date in form MM/DD/YYYY
        Return sdate(4) & sdate(5) & "/" & sdate(6) & sdate(7) & "/" & sdate(0) & sdate(1) & sdate(2) & sdate(3)

    End Function

    ''' <summary>
    ''' Sets both the selling price and the manual price; discounts are not recalculated, only the
    ''' totals.
    ''' </summary>
    Public Shared Function ChangeLineItemPrice(piLineNum As Integer, pdNewPrice As Decimal) As Sale
        Dim pSale As Sale = CurrentSale()

        If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
            pSale.lstLineItems(piLineNum).SalePrice = pdNewPrice
            pSale.lstLineItems(piLineNum).ManualPrice = pdNewPrice
            pSale.UpdatePrices()
            pSale.mMessage = "Line Number " & piLineNum & " price changed to " & pdNewPrice
        Else
            pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
        End If
        Return pSale
    End Function

    ''' <summary>
    ''' Double-checked creation: the outer test avoids taking the lock once a sale exists, and the
    ''' inner test stops two threads that both passed the outer test from each creating a sale.
    ''' </summary>
    Public Shared Function CurrentSale() As Sale

        If mSale Is Nothing Then
            SyncLock classLocker
                If mSale Is Nothing Then
                    mSale = New Sale
                End If
            End SyncLock

        End If
        Return mSale

    End Function

    ''' <summary>
    ''' The discount is added as its own line item and counted by UpdatePrices like any other line.
    ''' </summary>
    Public Shared Function DiscountSaleByDollarAmount(pdDiscount As Decimal) As Sale
        Dim pSale As Sale = CurrentSale()
        Dim pLine As LineItem = LineItem.CreateDollarDiscount(pdDiscount)
        pSale.AddLineItemToSale(pLine)
        pSale.UpdatePrices()
        pSale.mMessage = "Dollar discount of " & pdDiscount & " to the sale."
        Return pSale
    End Function

    Public Shared Function DiscountSaleByPercent(pdDiscountPercent As Double) As Sale
        Dim pSale As Sale = CurrentSale()

        For Each pLI In pSale.lstLineItems
            If pLI.AllowDiscounts <> "N" And pLI.SL <> "~DISCNT" And pLI.SL <> "~SCOUPN" And pLI.SL <> "~VCOUPN" Then
                pLI.Exception = "SD"
                ' The sale-level percent is applied line by line. Lines marked "N" for discounts
                ' and the discount and coupon lines (a percent of their list price 0 would wipe
                ' them out) are skipped.
                pLI.DiscountPercentAmount(pdDiscountPercent)
                Exceptions.SaleDisc(pLI)
            End If
        Next

        pSale.UpdatePrices()
        ' Stored after the lines are changed so that AddItem applies the same percent to lines
        ' added later.
        pSale.DiscountPercent = pdDiscountPercent
        pSale.mMessage = "Sale has percent discount applied of " & pdDiscountPercent



        Return pSale
    End Function

    ''' <summary>
    ''' When the store allows changing discounts, the dollar discount is applied directly. Otherwise
    ''' it is refused on a line that already carries a positive DiscountAmount from another pricing
    ''' rule.
    ''' </summary>
    Public Shared Function DollarDiscountLineItem(piLineNum As Integer, pdDiscountAmount As Decimal) As Sale
        Dim pSale As Sale = CurrentSale()
        If StoreSettings.getInstance().AllowChangeDiscount Then
            If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
                pSale.lstLineItems(piLineNum).DiscountDollarAmount(pdDiscountAmount)
                pSale.UpdatePrices()
                pSale.mMessage = "Line Number " & piLineNum & " had discount applied of " & pdDiscountAmount
            Else
                pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
            End If
            Return pSale
        End If

        If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
            If pSale.lstLineItems(piLineNum).DiscountAmount > 0 Then
                pSale.mMessage = "Discounts on Mix n Match, Quantity and PromoPrices"
            Else
                pSale.lstLineItems(piLineNum).DiscountDollarAmount(pdDiscountAmount)
                pSale.UpdatePrices()
                pSale.mMessage = "Line Number " & piLineNum & " had discount applied of " & pdDiscountAmount
            End If
        Else
            pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
        End If
        Return pSale
    End Function

    ''' <summary>
    ''' Sets one line's tax code, flags the line, records a tax override exception and recomputes
    ''' totals.
    ''' </summary>
    Public Shared Function LineItemTaxOverride(ByRef LineNum As Integer, NewTaxCode As Char) As Sale
        Dim pSale As Sale = CurrentSale()


        If LineNum < pSale.lstLineItems.Count And LineNum >= 0 Then


            pSale.lstLineItems(LineNum).SetTax(NewTaxCode)
            pSale.lstLineItems(LineNum).TaxWasChanged = True

            Exceptions.TaxOveride(pSale.lstLineItems(LineNum))
            pSale.UpdatePrices()
            pSale.mMessage = "Line Number 0 tax changed to " & LineNum
        Else
            pSale.mMessage = "Line Number " & LineNum & " is not in the sale."
        End If
        Return pSale

    End Function

    ''' <summary>
    ''' Loads the single sale row whose Invoice matches and fills a new sale from it with the
    ''' instance Load.
    ''' </summary>
    Public Shared Function Load(psInvoice As String) As Sale
        Dim pDBCond As New DBCondition("Invoice", "=", psInvoice, "Where")
        Dim lDBCondition As New List(Of DBCondition)
        lDBCondition.Add(pDBCond)
        Dim pDBSale As DBSale = DBSale.Load(lDBCondition)
        Dim pSale As New Sale()

        pSale.Load(pDBSale)
        Return pSale

    End Function
    ''' <summary>
    ''' Builds a new current sale from copies of another sale's lines and negates them. MakeReturn()
    ''' acts on CurrentSale, so mSale must be assigned first. The Invoice is cleared and SalesID set
    ''' to -1 so SimpleSave stores a new row, and IDReturnedSale keeps the original ID for Save.
    ''' </summary>
    Public Shared Sub MakeReturn(lSale As Sale)

        mSale = New Sale
        mSale.AmountOwed = 0
        mSale.lstTender = New List(Of Tender)
        For NDX As Integer = 0 To 4 'init the tender list
            Dim pTender As New Tender
            pTender.Amount = 0
            pTender.PaymentType = ""
            pTender.Reference = ""
            mSale.lstTender.Add(pTender)
        Next
        mSale.lstLineItems = LineItem.CopyList(lSale.getModelLineItems)
        MakeReturn()
        mSale.Invoice = ""
        mSale.SalesID = -1
        mSale.Remarks = "Return of transaction " & lSale.Invoice
        mSale.Status = " "c
        mSale.SaleDate = Now
        mSale.IDReturnedSale = lSale.SalesID

    End Sub


    ''' <summary>
    ''' One new sale per DBSale row matching the conditions, in the order LoadList returns them.
    ''' </summary>
    Public Shared Function Load(lDBCondition As List(Of DBCondition)) As List(Of Sale)

        Dim pLSale As New List(Of Sale)
        Dim oSale As Sale
        Dim lDBSale As List(Of DBSale) = DBSale.LoadList(lDBCondition)
        For Each pDBSale In lDBSale
            oSale = New Sale
            oSale.Load(pDBSale)

            pLSale.Add(oSale)

        Next

        Return pLSale

    End Function


    ''' <summary>
    ''' Loads the first matching row and fills a new sale with the instance Load.
    ''' </summary>
    Public Shared Function LoadSale(lDBCondition As List(Of DBCondition)) As Sale

        Dim pDBSale As DBSale
        Dim pSale As New Sale

        pDBSale = DBSale.Load(lDBCondition)
        pSale.Load(pDBSale)

        Return pSale

    End Function

    Public Shared Function LoadSale(Invoice As String) As Sale

        Dim pLCond As New List(Of DBCondition)
        Dim lCond As DBCondition = New DBCondition("Invoice", "=", Invoice, "Where")
        pLCond.Add(lCond)

        Return LoadSale(pLCond)

    End Function

    ''' <summary>
    ''' A row whose Description is "Empty" gives back a new blank sale. The customer is assigned
    ''' before any lines are added, so the setter's repricing loop runs over an empty list and the
    ''' stored prices are kept.
    ''' </summary>
    Public Shared Function LoadSale(oDBSale As DBSale) As Sale
        Dim pSale As New Sale

        If oDBSale.Description = "Empty" Then Return pSale

        Dim lCond As DBCondition
        Dim lItems As List(Of LineItem)
        Dim NDX As Integer
        Dim pLSel As New List(Of DBCondition)

        With pSale

            .Customer = Customer.Load(oDBSale.ARCode)
            .Invoice = oDBSale.Invoice
            .SalesID = oDBSale.SalesID
            lCond = New DBCondition("SaleID", "=", .SalesID, "Where")
            pLSel.Add(lCond)
            lItems = LineItem.Load(pLSel)
            .sTax = 0
            For Each N As LineItem In lItems
                .lstLineItems.Add(N)
                .sTax += N.LineTax
            Next

            ' What is still owed is the stored total less all five tenders: total 50.00 with
            ' tenders 20.00 and 40.00 gives -10.00, which ChangeDue shows as 10.00 change.
            .AmountOwed = oDBSale.TotalSale - oDBSale.Tenders(0).Amount - oDBSale.Tenders(1).Amount - oDBSale.Tenders(2).Amount - oDBSale.Tenders(3).Amount - oDBSale.Tenders(4).Amount
            .Discount = oDBSale.Discount
            ' The date and time text is turned into a Date by Visual Basic's implicit String to
            ' Date conversion, which follows the current culture.
            .SaleDate = (.correctDate(oDBSale.sDate) & " " & .CorrectTime(oDBSale.Time))
            .SellingSalesCode = SalesCode.Load(oDBSale.SCode)
            .Station = oDBSale.Station
            .SubTotal = oDBSale.SubTotal
            .Status = oDBSale.Status



            .SubTotal = Decimal.Round(.SubTotal, 2)
            .sTax = Decimal.Round(.sTax, 2)
            .AmountOwed = Decimal.Round(.AmountOwed, 2)

            For NDX = 0 To 4
                .lstTender.Item(NDX).Amount = oDBSale.Tenders(NDX).Amount
                .lstTender.Item(NDX).Authorization = oDBSale.Tenders(NDX).Auth


                If .lstTender(NDX).Amount <> 0 Then
                    ' Only slots with a nonzero amount get a payment type name; zero slots are
                    ' left blank so they count as free again.
                    .lstTender.Item(NDX).PaymentType = TenderType.Instance(oDBSale.Tenders(NDX).Type)
                Else
                    .lstTender.Item(NDX).PaymentType = ""
                End If
                .lstTender.Item(NDX).Reference = oDBSale.Tenders(NDX).Ref

            Next

            For NDX = 0 To 4
                .lstTaxes.Item(NDX).Amount = oDBSale.Tax(NDX).Amount
                .lstTaxes.Item(NDX).Rate = oDBSale.Tax(NDX).Rate
                .lstTaxes.Item(NDX).Taxs = oDBSale.Tax(NDX).Tax
                .lstTaxes.Item(NDX).Code = oDBSale.Tax(NDX).Code
            Next

        End With
        Return pSale
    End Function

    ''' <summary>
    ''' Rebuilds a sale from a hold. Each held line goes through AddLineItemToSale, the hold's
    ''' totals, status and percent discount are copied, and FinalizeHold is called on the hold's
    ''' reference. The closing UpdatePrices recomputes SubTotal, sTax and AmountOwed from the lines
    ''' and taxes, replacing the values copied from the hold.
    ''' </summary>
    Public Shared Function LoadSale(ByRef oHold As Hold) As Sale

        Dim pSale As Sale = New Sale
        With pSale
            .sTax = 0

            For Each oLine In oHold.lstLines
                Dim pLine As New LineItem(oLine)
                pSale.AddLineItemToSale(pLine)
                .sTax += oLine.LineTax
            Next

            .SellingSalesCode = oHold.SalesCode
            .SubTotal = oHold.SubTotal
            .Status = CType(oHold.Status, Char)
            .DiscountPercent = CType(oHold.POSDiscountPercent, Decimal)
            ' Written to the backing field so the held lines keep their prices instead of being
            ' repriced for the customer.
            .pCustomer = oHold.HoldCustomer

            oHold.FinalizeHold(oHold.Reference)
            ' Only the first three tax entries are copied from the hold; entries 3 and 4 keep
            ' their zero values.
            For NDX As Integer = 0 To 2
                .lstTaxes(NDX).Amount = oHold.lstTax(NDX).Amount
                .lstTaxes(NDX).Rate = oHold.lstTax(NDX).Rate
                .lstTaxes(NDX).Taxs = oHold.lstTax(NDX).Taxs
                .lstTaxes.Item(NDX).Code = oHold.lstTax(NDX).Code
            Next

            .AmountOwed = .SubTotal + .sTax

            .SubTotal = Decimal.Round(.SubTotal, 2)
            .sTax = Decimal.Round(.sTax, 2)
            .AmountOwed = Decimal.Round(.AmountOwed, 2)

            .UpdatePrices()
        End With

        Return pSale
    End Function


    ''' <summary>
    ''' Keeps the sale being replaced as PreviousSale; SetTempToCurrent does the same switch without
    ''' that.
    ''' </summary>
    Public Shared Sub MakeCurrent(ByRef pSale As Sale)
        mPreviousSale = mSale
        mSale = pSale

    End Sub

    ''' <summary>
    ''' Fills this instance from a row by appending to its existing lists and writing into its five
    ''' slots, so it is meant for a freshly created sale. It also copies each tender's TenderType,
    ''' which LoadSale(DBSale) does not.
    ''' </summary>
    Public Sub Load(oDBSale As DBSale)

        Dim pLCond As New List(Of DBCondition)
        Dim lCond As DBCondition
        Dim lItems As List(Of LineItem)
        Dim NDX As Integer

        ' The customer is set before the lines are loaded, so the setter's repricing runs over no
        ' lines.
        Customer = Customer.Load(oDBSale.ARCode)
        Invoice = oDBSale.Invoice
        SalesID = oDBSale.SalesID
        lCond = New DBCondition("SaleID", "=", SalesID, "Where")
        pLCond.Add(lCond)
        lItems = LineItem.Load(pLCond)
        sTax = 0
        For Each N In lItems
            lstLineItems.Add(N)
            sTax += N.LineTax
        Next
        AmountOwed = oDBSale.TotalSale - oDBSale.Tenders(0).Amount - oDBSale.Tenders(1).Amount - oDBSale.Tenders(2).Amount - oDBSale.Tenders(3).Amount - oDBSale.Tenders(4).Amount
        Discount = oDBSale.Discount
        Me.SaleDate = (correctDate(oDBSale.sDate) & " " & CorrectTime(oDBSale.Time))
        SellingSalesCode = SalesCode.Load(oDBSale.SCode)
        Station = oDBSale.Station
        SubTotal = oDBSale.SubTotal
        Status = oDBSale.Status

        SubTotal = Decimal.Round(SubTotal, 2)
        sTax = Decimal.Round(sTax, 2)
        AmountOwed = Decimal.Round(AmountOwed, 2)

        For NDX = 0 To 4
            lstTender.Item(NDX).Amount = oDBSale.Tenders(NDX).Amount
            lstTender.Item(NDX).Authorization = oDBSale.Tenders(NDX).Auth
            lstTender.Item(NDX).TenderType = oDBSale.Tenders(NDX).Type


            If lstTender(NDX).Amount <> 0 Then
                lstTender.Item(NDX).PaymentType = TenderType.Instance(oDBSale.Tenders(NDX).Type)
            Else
                lstTender.Item(NDX).PaymentType = ""
            End If
            lstTender.Item(NDX).Reference = oDBSale.Tenders(NDX).Ref

        Next
        For NDX = 0 To 4
            lstTaxes.Item(NDX).Amount = oDBSale.Tax(NDX).Amount
            lstTaxes.Item(NDX).Rate = oDBSale.Tax(NDX).Rate
            lstTaxes.Item(NDX).Taxs = oDBSale.Tax(NDX).Tax
        Next
    End Sub

    ''' <summary>
    ''' Negates every line's quantity on the current sale and records a return exception for each
    ''' line; calling it twice gives back the original signs.
    ''' </summary>
    Public Shared Function MakeReturn() As Sale
        Dim pSale As Sale = Sale.CurrentSale()

        For Each LI In pSale.lstLineItems
            LI.Qty *= -1
            Exceptions.ReturnEX(LI)
        Next
        pSale.UpdatePrices()
        pSale.mMessage = "Sale has been made a return"
        Return pSale
    End Function


    ''' <summary>
    ''' A percent discount is applied directly when the store allows changing discounts, when the
    ''' line already holds a sale percent discount ("SD"), or when it has no discount yet. Otherwise
    ''' a line carrying a positive DiscountAmount is refused.
    ''' </summary>
    Public Shared Function PercentDiscountLineItem(piLineNum As Integer, pdDiscountPercent As Double) As Sale
        Dim pSale As Sale = CurrentSale()

        If StoreSettings.getInstance().AllowChangeDiscount Or pSale.getModelLineItems(piLineNum).Exception = "SD" Or pSale.getModelLineItems(piLineNum).DiscountAmount = 0 Then
            If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then

                pSale.lstLineItems(piLineNum).DiscountPercentAmount(pdDiscountPercent)

                pSale.UpdatePrices()
                pSale.mMessage = "Line Number " & piLineNum & " has percent discount applied of " & pdDiscountPercent

            Else
                pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
            End If
            Return pSale
        End If

        If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
            If pSale.lstLineItems(piLineNum).DiscountAmount > 0 Then
                pSale.mMessage = "Discounts Change not permitted"
            Else
                pSale.lstLineItems(piLineNum).DiscountPercentAmount(pdDiscountPercent)
                pSale.UpdatePrices()
                pSale.mMessage = "Line Number " & piLineNum & " has percent discount applied of " & pdDiscountPercent
            End If

        Else
            pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
        End If

        Return pSale
    End Function

    ''' <summary>
    ''' Flips the sign of one line's quantity and records a return exception; applying it again
    ''' sells the line once more.
    ''' </summary>
    Public Shared Function ReturnLineItem(piLineNum As Integer) As Sale
        Dim pSale As Sale = CurrentSale()


        If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then


            pSale.lstLineItems(piLineNum).Qty *= -1


            Exceptions.ReturnEX(pSale.lstLineItems(piLineNum))
            pSale.UpdatePrices()
            pSale.mMessage = "Line Number " & piLineNum & " quantity changed to " & pSale.lstLineItems(piLineNum).Qty
        Else
            pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
        End If

        Return pSale
    End Function


    Public Sub Save(Optional ByRef printOption As Boolean = True)
        Const FILE_NAME As String = "0191895649"
        Dim filex As StreamWriter
        Dim oDBSale As DBSale
        Dim newSale As Boolean
        Dim roundedAmount As Decimal
        Dim roundedInt As Integer
        Dim roundedTo As Integer
        Dim dataPath As String = DatabaseSettings.GetDatabaseSetting().DataPath
        ' This file is a progress log for the save. Each step writes a marker line before it runs,
        ' and the file is deleted once the save has finished. UndoFailedSave reads it at this
        ' first path.
        Dim filePath As String = dataPath & "\" & FILE_NAME

        ' When a log from an earlier save is still present, this save writes to a second name, so
        ' the earlier log stays for UndoFailedSave.
        If File.Exists(filePath) Then
            filePath = DatabaseSettings.GetDatabaseSetting().DataPath & "\" & "0191895640"
        End If

        ' Opened for appending, so lines already in the file are kept.
        filex = My.Computer.FileSystem.OpenTextFileWriter(filePath, True)
        Try


            ' Cash rounding works on the cents of Total only. Example: Total 12.37 with RoundTo 5
            ' gives cents 37 and remainder 2; 2 is below 2.5, so the first branch runs with argument
            ' 2 * -1 = -2, giving 12.35. A remainder of 0 adds no line. UpdatePrices then runs so the logged
            ' and saved totals include the added line.
            If (StoreSettings.getInstance().Country.Round) Then
                roundedAmount = Total
                roundedInt = Math.Truncate(Total)
                roundedTo = StoreSettings.getInstance().Country.RoundTo
                roundedAmount = roundedAmount - roundedInt
                roundedInt = roundedAmount * 100
                roundedInt = roundedInt Mod roundedTo
                If roundedInt = 0 Then
                ElseIf roundedInt < roundedTo / 2 Then
                    lstLineItems.Add(New LineItem(roundedInt * -1))

                Else
                    lstLineItems.Add(New LineItem(roundedTo - roundedInt))
                End If

                Me.UpdatePrices()
            End If

            filex.WriteLine("Sale at: " & Now)

            If Customer IsNot Nothing Then


                ' UndoFailedSave reads the two lines after this marker as the ARCode and the sale
                ' total, in this order.
                filex.WriteLine("FrequentBuyerO Start")
                filex.WriteLine(Customer.ARCode)
                filex.WriteLine(Me.Total)

                If Customer.FrequentBuyerO IsNot Nothing Then
                    Customer.FrequentBuyerO.Save()
                End If
            End If

            filex.WriteLine("SimpleSave Start")
            ' The last sale ID before saving and the ID after saving are both logged so the undo
            ' can find the row SimpleSave wrote.
            filex.WriteLine(DBSale.LastSaleID)
            oDBSale = SimpleSave()
            filex.WriteLine(oDBSale.SalesID)
            ' The new-row flag is passed to each line's Save so lines are inserted or updated to
            ' match their sale.
            If oDBSale.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase Then
                newSale = False
            Else
                newSale = True
            End If
            filex.WriteLine("LineItem Start")

            For Each Line In lstLineItems
                Line.Shipped = Line.Order
                ' Lines are saved with 1-based numbers taken from their position in the list.
                Line.Save(SalesID, Invoice, lstLineItems.IndexOf(Line) + 1, newSale)
            Next


            Exceptions.FinalizeExceptions()

            ' With status "P", everything below is skipped and the sale stays current. Its log is
            ' still closed and deleted, as that save is finished.
            If oDBSale.Status <> "P" Then
                If Customer IsNot Nothing Then
                    If Trim(Customer.ARCode).Length > 0 And Customer.ARCode <> "Empty" Then
                        ' Account totals skip "~ROA" lines. The "Customer Start" marker is written
                        ' before Customer.Save, so the undo subtracts the logged sale total
                        ' whenever the save reached that step.
                        For Each LI In lstLineItems
                            Dim lastSale As Date = Now
                            If Trim(LI.SL) <> "~ROA" Then
                                Customer.LastSaleDate = lastSale
                                Customer.TotalSales += LI.LineTotal
                            End If
                        Next
                        filex.WriteLine("Customer Start")
                        Customer.Save()
                    End If
                End If

                If (CAP.Configuration.StoreSettings.getInstance.TrackReturns) Then
                    If (CurrentSale.InternalUseSale IsNot Nothing) Then
                        filex.WriteLine("InternalUse Start")

                        For Each LN In InternalUseSale.lstLineItems
                            filex.WriteLine(LN.SL)
                        Next
                        InternalUse.Save()
                    End If
                End If

                If printOption Then
                    PrinterFunctions.PrintSale(Me)
                End If

                ' Hold follow-up runs only when the sale came from a hold with a known record ID.
                If Trim(HoldReference) <> "" Then
                    'Don't matter if it is an ROA or a layaway also On a layaway we do not want to flag the hold otherwise we lose track of it so don't flag it.
                    If HoldUID <> -1 Then
                        Dim HoldTrans As New Hold(HoldUID)



                        If HoldTrans.TransType = "Work Order" Then
                            Dim pWOrder As DBWorkOrder = DBWorkOrder.Load(HoldUID)
                            pWOrder.Status = "F"c
                            pWOrder.Save()
                        ElseIf HoldTrans.TransType = "Layaway" Then
                            Dim pLayaway As New Layaway(HoldReference)
                            pLayaway.LayawayFinalize()
                        End If
                    End If
                End If
                ' Each stored line of the returned sale is marked "SP", and a note is added under
                ' the original invoice joined with this sale's date as yyyyMMdd.
                If (IDReturnedSale <> -1) Then
                    filex.WriteLine("Set Exception of returned Lines Start")
                    Dim lLines As List(Of DBSaleLine)
                    lLines = DBSaleLine.LoadByID(IDReturnedSale)

                    For Each line In lLines
                        line.Exception = "SP"
                        line.Save(DBTable.RecordInDatabaseStatus.RecordInDatabase)
                    Next
                    If lLines.Count > 0 Then
                        Dim notes As New Notes(lLines(0).Invoice + SaleDate.ToString("yyyyMMdd"), "Transaction Returned " + Invoice, "i"c)
                        notes.Save()
                    End If
                End If
                If ShipToAddress IsNot Nothing Then
                    filex.WriteLine("ShipTo Start")
                    filex.WriteLine(Invoice + SaleDate.ToString("yyyyMMdd"))
                    ShipTo()
                End If
                If sROAInvoice IsNot Nothing Then
                    filex.WriteLine("ProcessROAInvoice Start")
                    ProcessROAInvoice()
                End If
                If SaleSerialCodes IsNot Nothing Then
                    filex.WriteLine("SaveSerial Start")
                    SaveSerial()

                End If
                If ReturnSerialCodes IsNot Nothing Then
                    filex.WriteLine("ReturnSerial Start")
                    ReturnSerial()
                End If

                filex.WriteLine("Sale Complete")
                ' The saved sale becomes PreviousSale, and a fresh sale becomes current.
                mPreviousSale = Me
                mSale = New Sale
            End If
        Finally
            ' The writer is closed even when a step throws. The delete below then does not run, so
            ' a failed save leaves its log for UndoFailedSave.
            filex.Close()
        End Try
        ' Deleting the log marks the save as finished for UndoFailedSave.
        If File.Exists(filePath) Then File.Delete(filePath)

    End Sub
    ''' <summary>
    ''' Writes the header row and returns it. The row is loaded by Invoice and every field is
    ''' overwritten from this sale; SalesID above 0 means update, otherwise insert. The ID and
    ''' Invoice from the saved row are copied back, so a new sale learns its assigned number here.
    ''' Non-blank remarks add a note on each call.
    ''' </summary>
    Public Function SimpleSave() As DBSale
        Dim pLCond As New List(Of DBCondition)
        Dim lCond1 As New DBCondition("Invoice", "=", Invoice, "Where")
        pLCond.Add(lCond1)
        Dim pDBSale As DBSale = DBSale.Load(pLCond)
        If Customer IsNot Nothing Then
            If Customer.ARCode <> "Empty" Then
                pDBSale.ARCode = Customer.ARCode
            End If
        End If
        pDBSale.Description = Description
        pDBSale.Discount = Discount
        pDBSale.Reference = HoldReference
        pDBSale.SalesID = SalesID
        pDBSale.Invoice = Invoice
        ' A missing sales code or one without a code value falls back to the current user's code,
        ' so SCode is never left empty.
        If SellingSalesCode Is Nothing Then
            SellingSalesCode = SalesCode.Load(SalesCode.CurrentUser.bs)
        Else
            If SellingSalesCode.bs Is Nothing Then SellingSalesCode.bs = SalesCode.CurrentUser.bs
        End If
        pDBSale.SCode = SellingSalesCode.bs()
        ' Date and time are stored as yyyyMMdd text and an HHmm number; correctDate and
        ' CorrectTime turn them back into text on load.
        pDBSale.sDate = SaleDate.ToString("yyyyMMdd")
        pDBSale.Station = Station
        pDBSale.Status = Status
        pDBSale.SubTotal = SubTotal
        For NDX As Integer = 0 To 4
            pDBSale.Tenders(NDX).Amount = lstTender(NDX).Amount
            If lstTender(NDX).Authorization Is Nothing Then
                pDBSale.Tenders(NDX).Auth = ""
            Else
                pDBSale.Tenders(NDX).Auth = lstTender(NDX).Authorization
            End If
            pDBSale.Tenders(NDX).Ref = lstTender(NDX).Reference
            pDBSale.Tenders(NDX).Type = lstTender(NDX).TenderType()
            pDBSale.Tax(NDX).Amount = lstTaxes(NDX).Amount
            pDBSale.Tax(NDX).Rate = lstTaxes(NDX).Rate
            pDBSale.Tax(NDX).Tax = lstTaxes(NDX).Taxs
        Next
        pDBSale.Time = CInt(SaleDate.ToString("HHmm"))
        ' TotalSale matches the Total rule without rounding: with tax in prices the subtotal alone
        ' is stored.
        If StoreSettings.getInstance.Country.TaxInPrice Then
            pDBSale.TotalSale = SubTotal
        Else
            pDBSale.TotalSale = SubTotal + sTax
        End If


        Dim newSale As Boolean
        If pDBSale.SalesID > 0 Then newSale = False Else newSale = True

        pDBSale.Save(newSale)

        If Trim(Remarks).Length > 0 Then
            Dim objNotes As New Notes(pDBSale.Invoice + SaleDate.ToString("yyyyMMdd"), Remarks, "i"c)
            objNotes.Save()
        End If

        SalesID = pDBSale.SalesID
        Invoice = pDBSale.Invoice

        Return pDBSale
    End Function


    ''' <summary>
    ''' Returns True when no log exists. Otherwise it replays the markers in the order Save wrote
    ''' them, reverses the frequent-buyer and customer totals, marks the stored sale and its lines
    ''' "L", deletes the log and returns False. Only the first log path is read.
    ''' </summary>
    Public Shared Function UndoFailedSave() As Boolean
        Dim FILE_NAME As String = DatabaseSettings.GetDatabaseSetting().DataPath & "\" & "0191895649"
        Dim dAmount As Decimal
        Dim sARCode As String
        Dim dCustomer As Customer = Nothing
        Dim oDBSale As DBSale = Nothing
        Dim dDBSale As DBSale
        Dim oId As String
        Dim oDBSaleLine As List(Of DBSaleLine) = New List(Of DBSaleLine)

        If File.Exists(FILE_NAME) Then

            Dim reader As StreamReader = New StreamReader(FILE_NAME)
            While (reader.Peek <> -1)
                oId = reader.ReadLine()
                If oId = "FrequentBuyerO Start" Then
                    oId = reader.ReadLine()
                    'oID is actually a customer's ARCode so actually no conversion needed
                    sARCode = oId
                    dCustomer = Customer.Load(sARCode)
                    oId = reader.ReadLine()
                    ' A non-numeric total line leaves dAmount at 0, so nothing is subtracted
                    ' later.
                    If (IsNumeric(oId)) Then
                        dAmount = oId
                    End If
                    ' The frequent-buyer record is loaded again by ARCode before the logged total
                    ' is taken off its balance.
                    If dCustomer.FrequentBuyerO IsNot Nothing Then
                        dCustomer.FrequentBuyerO = New FrequentBuyer(sARCode)
                        dCustomer.FrequentBuyerO.CurBalance = dCustomer.FrequentBuyerO.CurBalance - dAmount
                        dCustomer.FrequentBuyerO.Save()
                    End If

                ElseIf oId = "SimpleSave Start" Then
                    oId = reader.ReadLine()
                    ' The first ID is the last sale ID from before the save; the second is the
                    ' saved sale's ID. When the row at the first ID carries the second ID it is
                    ' used as is, otherwise the row is loaded by the second ID.
                    dDBSale = DBSale.LoadByID(CInt(oId))
                    oId = reader.ReadLine()
                    If dDBSale.SalesID = CInt(oId) Then
                        oDBSale = dDBSale
                    Else
                        oDBSale = DBSale.LoadByID(CInt(oId))
                    End If
                    ' "L" marks the sale as abandoned. Save's flag means a new sale (as SimpleSave
                    ' passes it): this row is updated, not added again.
                    oDBSale.Status = "L"c ' The general status for an abandoned sale
                    oDBSale.Save(False)
                ElseIf oId = "LineItem Start" Then
                    ' Depends on the "SimpleSave Start" marker coming first, since the lines are
                    ' found through the sale row it loaded.
                    oDBSaleLine = DBSaleLine.LoadByID(oDBSale.SalesID)
                    For Each oneLI In oDBSaleLine
                        oneLI.Status = "L"
                        oneLI.Save()
                    Next
                ElseIf oId = "Customer Start" Then
                    ' Uses the customer and amount read after "FrequentBuyerO Start"; Save writes
                    ' both markers only when the sale has a customer.
                    dCustomer.TotalSales -= dAmount
                    dCustomer.Save()
                ElseIf oId = "ProcessROAInvoice Start" Then
                End If
            End While
            reader.Close()
            File.Delete(FILE_NAME)
            Return False ' Transaction="Abandoned"
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Empties the line list without touching totals, taxes or tenders.
    ''' </summary>
    Public Sub ResetGetLstLineItem()
        lstLineItems = New List(Of LineItem)

    End Sub

    ''' <summary>
    ''' The loaded customer goes through the Customer setter, so existing lines are repriced with
    ''' that customer's discounts.
    ''' </summary>
    Public Shared Function SetCustomerForSale(psARCode As String) As Sale
        Dim pSale As Sale = Sale.CurrentSale


        pSale.Customer = Customer.Load(psARCode)
        pSale.mMessage = "Customer is assigned to Sale"
        Return pSale
    End Function

    ''' <summary>
    ''' With pbSetAll every line gets the same loaded SalesCode object, and the line number is
    ''' ignored.
    ''' </summary>
    Public Shared Function SetLineItemSalesCode(piLineNum As Integer, psSalesCode As String, pbSetAll As Boolean) As Sale
        Dim pSale As Sale = CurrentSale()
        If pbSetAll Then
            Dim i As Integer = 0
            Dim x As SalesCode = SalesCode.Load(psSalesCode)
            For Each l In pSale.lstLineItems
                pSale.lstLineItems(i).SellingSalesCode = x
                i += 1
            Next
            pSale.mMessage = "All Lines Set To " & psSalesCode
        Else
            If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
                pSale.lstLineItems(piLineNum).SellingSalesCode = SalesCode.Load(psSalesCode)
                pSale.mMessage = "Line Number " & piLineNum & " is assigned to Sales Code " & psSalesCode
            Else
                pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
            End If
        End If
        Return pSale

    End Function

    ''' <summary>
    ''' Overrides the tax code on every line, records an override exception for each, and flags both
    ''' the lines and the sale.
    ''' </summary>
    Public Shared Function TaxOverride(NewTaxCode As Char) As Sale
        Dim pSale As Sale = CurrentSale()
        For Each pLine In pSale.lstLineItems
            pLine.SetTax(NewTaxCode)
            Exceptions.TaxOveride(pLine)
            pLine.TaxWasChanged = True
        Next

        pSale.TaxWasChanged = True
        pSale.UpdatePrices()
        pSale.mMessage = "All line taxes changed to a Tax Code " & NewTaxCode
        Return pSale
    End Function

    ''' <summary>
    ''' Recomputes every total from scratch: tax totals are refreshed, line totals and discounts
    ''' summed, and each tax rounded to 4 places away from zero and summed. Example: SubTotal
    ''' 10.0049 rounds to 10.005 and sTax is 0.80; without tax in prices AmountOwed is 10.805
    ''' rounded half to even, 10.80. A 20.00 cash tender then leaves -9.20.
    ''' </summary>
    Public Sub UpdatePrices()
        SubTotal = 0
        sTax = 0
        AmountOwed = 0
        Discount = 0

        Tax.CalculateTaxTotals()

        For Each Line In lstLineItems
            SubTotal += Line.LineTotal
            Discount += Line.DiscountAmount

        Next

        For NDX As Integer = 0 To 4
            lstTaxes(NDX).Taxs = Math.Round(lstTaxes(NDX).Taxs, 4, MidpointRounding.AwayFromZero)
            sTax += lstTaxes(NDX).Taxs

        Next
        sTax = Math.Round(sTax, 3)
        SubTotal = Math.Round(SubTotal, 3)

        If StoreSettings.getInstance().Country.TaxInPrice Then
            AmountOwed = Math.Round(SubTotal, 2)
        Else
            AmountOwed = Math.Round(sTax + SubTotal, 2)
        End If

        ' Tip tenders never reduce what is owed; every other slot does, including blank ones,
        ' whose amount is 0.
        For Each pTender In lstTender
            If pTender.PaymentType <> "Tip" Then
                AmountOwed = AmountOwed - pTender.Amount

            End If

        Next
    End Sub
    ''' <summary>
    ''' Records a void exception, sets the line's quantity to 0, reruns sale discounts, and lets
    ''' consolidateLineItems drop the zero line and renumber the rest. Linked lines are then voided
    ''' by SL.
    ''' </summary>
    Public Shared Function VoidLine(piLineNum As Integer) As Sale

        Dim NDX As Integer
        Dim pSale As Sale = CurrentSale()
        Dim newLinkItem As String = pSale.lstLineItems(piLineNum).LinkItem

        If piLineNum > -1 Then
            Exceptions.Void(pSale.lstLineItems(piLineNum))
            Dim NewSL As String = pSale.lstLineItems(piLineNum).SL
            Dim NewFact As Char = pSale.lstLineItems(piLineNum).PriceFactor
            Dim pDiscounts As New Discounts(pSale.lstLineItems, pSale.Customer)

            If piLineNum < pSale.lstLineItems.Count And piLineNum >= 0 Then
                pSale.lstLineItems(piLineNum).Qty = 0
                NDX = piLineNum
                pSale.lstLineItems = pDiscounts.SaleDiscounts(NewSL, NewFact, pSale.Message, NDX)
                pSale.consolidateLineItems()
                pSale.UpdatePrices()
                pSale.mMessage = "Line Number " & piLineNum & " Removed"
            Else
                pSale.mMessage = "Line Number " & piLineNum & " is not in the sale."
            End If
        End If
        If Trim(newLinkItem) <> "" Then
            VoidLineItem(DBInventory.sSLUnpack(newLinkItem))
        End If

        Return pSale

    End Function

    ''' <summary>
    ''' Voids every line whose trimmed SL matches, addressed by its position in the list.
    ''' </summary>
    Public Shared Sub VoidLineItem(ByVal SL As String)
        Dim pSale As Sale = CurrentSale()
        Dim lineNum As Integer = 0
        For Each linteItem In pSale.lstLineItems
            If Trim(linteItem.SL) = Trim(SL) Then
                VoidLine(lineNum)
            End If
            lineNum += 1
        Next
    End Sub

    ''' <summary>
    ''' Merges equal lines, drops lines whose quantity is 0, keeps the original order and renumbers
    ''' LineNum from 0. When ID is given, CurrentLine moves to the line with that inventory UID
    ''' whose quantity has the same sign as the current line. An empty list stays empty.
    ''' </summary>
    Private Sub consolidateLineItems(Optional ByVal ID As Object = -1)
        Dim lstdummy As New List(Of LineItem)
        Dim lstTemp As New List(Of LineItem)
        Dim lstZeroLine As New List(Of LineItem)

        Dim LineNUM As Integer = 0
        Dim positive As Boolean

        If lstLineItems.Count Then
            'Adjust order so when order printing sequence.
            Dim orderSeq As Integer = 0
            ' Order records each line's position before merging, so the sort further down can
            ' restore the sequence.
            For Each LI In lstLineItems
                LI.Order = orderSeq
                orderSeq += 1
            Next

            ' CurrentLine is clamped into range before indexing, so -1 or a value past the end
            ' still works here.
            If CurrentLine >= lstLineItems.Count Then
                CurrentLine = lstLineItems.Count - 1
            End If
            If CurrentLine < 0 Then CurrentLine = 0
            If lstLineItems(CurrentLine).Qty >= 0 Then
                positive = True
            Else
                positive = False
            End If

            For Each Li As LineItem In lstLineItems
                ' LineNum is set to 0 on every line first, so it plays no part in telling lines
                ' apart.
                Li.LineNum = 0
            Next

            For Each Li As LineItem In lstLineItems
                ' The first of a set of equal lines is kept, and later ones go to the duplicate
                ' list.
                If lstTemp.Contains(Li) Then
                    lstdummy.Add(Li)
                Else
                    lstTemp.Add(Li)
                End If
            Next

            For Each Li As LineItem In lstTemp
                For Each Lj As LineItem In lstdummy
                    ' Duplicate quantities are added onto the kept line: lines of 2 and 3 units
                    ' become one line of 5, and a sale of 2 plus a return of -2 becomes 0 and is
                    ' removed below.
                    If Lj.Equals(Li) Then Li.Qty += Lj.Qty
                Next
            Next

            For Each Li As LineItem In lstTemp
                If Li.Qty = 0 Then lstZeroLine.Add(Li)
            Next

            For Each Li As LineItem In lstZeroLine
                lstTemp.Remove(Li)
            Next

            lstTemp.Sort(Function(x, y) x.Order.CompareTo(y.Order)) 'Sort on the basis of Order

            For Each Li As LineItem In lstTemp
                Li.LineNum = LineNUM
                LineNUM += 1
                If ID <> -1 Then
                    If Li.InventoryUID = ID Then
                        If positive = True Then
                            If Li.Qty >= 0 Then
                                CurrentLine = Li.LineNum
                            End If
                        Else
                            If Li.Qty < 0 Then
                                CurrentLine = Li.LineNum
                            End If

                        End If
                    End If
                End If
            Next
        End If
        lstLineItems = lstTemp

    End Sub

    ''' <summary>
    ''' Stores the ship-to address as a note of type "t" keyed by the invoice joined with the sale
    ''' date as yyyyMMdd.
    ''' </summary>
    Private Sub ShipTo()
        Dim strInvoiceDate As String = Invoice & SaleDate.ToString("yyyyMMdd")
        Dim bJunk As New Notes(strInvoiceDate, ShipToAddress, "t"c)
        bJunk.Save()

    End Sub

    ''' <summary>
    ''' Turns an HHmm number into hh:mm text: 7 gives "00:07", 45 gives "00:45", 905 gives "09:05"
    ''' and 1330 gives "13:30".
    ''' </summary>
    Private Function CorrectTime(time As Integer) As String
        'Get time in hhmm format
        If time < 0 Then Return "00:00"
        If time < 10 Then Return "00:0" & time.ToString
        If time < 100 Then Return "00:" & time.ToString
        If time < 1000 Then Return "0" & time.ToString.Insert(1, ":")
        Return time.ToString.Insert(2, ":")
    End Function

    ''' <summary>
    ''' Builds one tracking record per applied account invoice, using this sale's invoice, customer,
    ''' store and date, and saves them all in one call. It reads Customer.ARCode, so the sale needs
    ''' a customer.
    ''' </summary>
    Private Sub ProcessROAInvoice()
        Dim objTrackInvoice As DBTrackInv
        Dim lTrackInvoice As New List(Of DBTrackInv)
        For Each objROA In sROAInvoice
            objTrackInvoice = New DBTrackInv
            With objTrackInvoice
                .Amount = objROA.AmountApplied
                .ApplyTo = objROA.Invoice.Invoice
                .ARCode = Customer.ARCode
                .Invoice = Invoice
                If objROA.PaidInFull Then
                    .PaidInFull = "Y"c
                Else
                    .PaidInFull = "N"c
                End If
                .Store = CAP.Configuration.Common.Instance().StoreNumber()
                .StoreApply2 = CAP.Configuration.Common.Instance().StoreNumber()
                .TransDate = SaleDate.ToString("yyyyMMdd")
            End With
            lTrackInvoice.Add(objTrackInvoice)
        Next
        DBTrackInv.SaveList(lTrackInvoice)

    End Sub

    ''' <summary>
    ''' Marks each sold serial with this invoice and today's date. Serials are numbered 1, 2, 3 in
    ''' list order, not by sale line.
    ''' </summary>
    Private Sub SaveSerial()
        Dim lineNum As Integer = 1
        For Each oDBSerialSold In SaleSerialCodes
            oDBSerialSold.SoldInvoice = Invoice
            oDBSerialSold.SoldDate = Now.ToString("yyyyMMdd")
            oDBSerialSold.HasSold = "Y"c
            oDBSerialSold.LineNum = lineNum
            oDBSerialSold.Save()
            lineNum += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes a return record for each serial and then clears its sold invoice, date and flag so
    ''' the serial can be sold again.
    ''' </summary>
    Private Sub ReturnSerial()
        Dim lineNum As Integer = 1

        For Each oDBSerialSold In ReturnSerialCodes
            Dim oDBSerialReturn As New DBSerialReturn
            With oDBSerialSold
                oDBSerialReturn.SerialNumber = .SerialNum
                oDBSerialReturn.InvUID = .InvUID
                oDBSerialReturn.SoldInvoice = .SoldInvoice
                oDBSerialReturn.SoldLineNum = .LineNum
                oDBSerialReturn.RetInvoice = Invoice
                oDBSerialReturn.RetLineNum = lineNum
                oDBSerialReturn.Counter = 1
                oDBSerialReturn.Save()

                .SoldInvoice = ""
                .SoldDate = ""
                .HasSold = "N"c
                .LineNum = 1
                .Save()
            End With
            lineNum += 1
        Next

    End Sub

    ''' <summary>
    ''' Marks the sale "V" with void remarks, saves the header, optionally prints, voids each stored
    ''' line, takes the sale total off the customer's TotalSales, and returns any sold serials.
    ''' </summary>
    Public Sub VoidSale(ByRef piMainPOS As CAP.PresentationModel.Interfaces.IMainPOS, ByRef pItender As CAP.PresentationModel.Interfaces.ITender, Optional ByRef printOption As Boolean = True)

        Dim bVoidAllowed As Boolean = True


        If bVoidAllowed = True Then
            Status = "V"c
            Remarks = "***VOID***"
            SimpleSave()

            If printOption = True Then PrinterFunctions.PrintSale(Me)


            For Each Line In lstLineItems
                Line.Void(SalesID, Invoice)

                Exceptions.Void(Line)
            Next

            If Customer IsNot Nothing Then
                If Customer.ARCode <> "Empty" Then
                    Customer.TotalSales -= Total
                End If
            End If
            If SaleSerialCodes IsNot Nothing Then
                ReturnSerialCodes = SaleSerialCodes
                ReturnSerial()

            End If

        Else
            piMainPOS.Warning = "Unable to Void as Tender Type is not Voidable"
        End If
    End Sub
    ''' <summary>
    ''' Reverses VoidSale: the status and remarks are cleared and saved, the lines are restored, the
    ''' total is added back to the customer, and the sold serials are marked sold again.
    ''' </summary>
    Public Sub UnVoidSale()
        Status = " "c
        Remarks = " "
        SimpleSave()
        For Each Line In lstLineItems
            Line.UnVoid(SalesID, Invoice)

        Next

        If Customer IsNot Nothing Then
            If Customer.ARCode <> "Empty" Then
                Customer.TotalSales += Total
            End If
        End If
        If SaleSerialCodes IsNot Nothing Then
            SaveSerial()
        End If
    End Sub

End Class
End Namespace
