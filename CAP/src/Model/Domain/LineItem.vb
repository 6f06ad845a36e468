' Models one line of a point-of-sale sale, from a stocked item, a held line, a department sale, a
' rounding amount or a discount, coupon or paid-out line. It keeps unit price, quantity, line
' total and line tax in step. Setting Qty, SalePrice, DiscountPercent or DiscountAmount recomputes
' the total and tax, using the tax rate already on the line and the store's tax-in-price setting.
' Load and the factory methods write the backing fields directly so stored or fixed values
' survive. Save2 writes the database row, and Save, Void and UnVoid also adjust stock for real
' inventory records.
Imports CAP.BaseClasses
Imports CAP.Configuration

Namespace Model.Domain
Public Class LineItem
    ''' <summary>
    ''' How a line was discounted (DiscountType): 0 none, 1 promo price, 2 quantity price, 7 mix and match.
    ''' </summary>
    Public Enum DiscountTypeEnum
        notDefined = 0
        Promo = 1
        Qty = 2
        MM = 7
    End Enum
    ''' <summary>
    ''' The special lines' inventory UIDs, as the printers show them (SL codes).
    ''' </summary>
    Public Enum ITMtype
        ''' <summary>
        ''' Real inventory records use UIDs above 10: Save, Void and UnVoid adjust stock only when
        ''' InventoryUID is greater than 10, so these values never do.
        ''' </summary>
        DP = -1
        None = 0
        NonStock = 1
        RoA = 2
        RoAL = 3
        DI = 4
        PR = 5
        PO = 6
        PVC = 7
        PSC = 8
        PVD = 9
        RoALtax = 10
    End Enum
    Public Property SellingSalesCode As SalesCode
    Public Property InventoryUID() As Int32
    Public Property DepartmentCode() As String
    ''' <summary>
    ''' Backing field for Qty; Initialize and Load set it directly to skip the setter's
    ''' recalculation of LineTotal and LineTax.
    ''' </summary>
    Private mQty As Decimal
    Public Property Shipped() As Int32
    Public Property Order() As Int32
    Public Property Qty() As Decimal
        Get
            Return mQty
        End Get
        Set(value As Decimal)
            mQty = value
            LineTotal = mSalePrice * mQty
            If CAP.Configuration.StoreSettings.getInstance.Country.TaxInPrice Then
                LineTax = LineTotal - (LineTotal / (1 + (TaxRate / 100)))
            Else
                LineTax = LineTotal * TaxRate / 100
            End If
            LineTax = Math.Round(LineTax, 4)
        End Set
    End Property
    Public Property Cost() As Decimal
    Public Property ListPrice() As Decimal
    Private mSalePrice As Decimal
    Public Property SalePrice() As Decimal
        Get
            Return mSalePrice
        End Get
        Set(value As Decimal)
            mSalePrice = value
            LineTotal = mSalePrice * mQty
            If CAP.Configuration.StoreSettings.getInstance.Country.TaxInPrice Then
                LineTax = LineTotal - (LineTotal / (1 + (TaxRate / 100)))
            Else
                LineTax = LineTotal * TaxRate / 100
            End If
            LineTax = Math.Round(LineTax, 4)
        End Set
    End Property
    Public Property ManualPrice() As Decimal
    Public Property LineTotal() As Decimal
    Public Property Taxed() As Boolean
    Private mDiscountPercent As Double
    Private mDiscountAmount As Decimal
    Public Property DiscountPercent() As Double
        Get
            Return mDiscountPercent
        End Get
        Set(value As Double)
            mDiscountPercent = value
            mDiscountAmount = ListPrice * mDiscountPercent / 100
            SalePrice = ListPrice - mDiscountAmount
        End Set
    End Property
    Public Property DiscountAmount() As Decimal
        Get
            Return mDiscountAmount
        End Get
        Set(value As Decimal)
            mDiscountAmount = value
            If value <> 0 Then
                mDiscountPercent = CDbl(value) / CDbl(ListPrice)
            Else
                mDiscountPercent = 0
            End If
            SalePrice = ListPrice - value
        End Set
    End Property
    Public Property DiscountType() As Int32
    Public Property Description() As String
    Public Property SubDescription() As String
    Public Property TaxRate() As Double
    Public Property TaxCode() As Char
    Public Property LineTax() As Decimal
    Public Property Status() As String
    Public Property [Exception]() As String
    Public Property Reference() As String
    Public Property SL() As String
    Public Property LineNum() As Int32
    Public Property GiftCardStatus() As String
    Property SaleDate() As Date
    Public Property PriceFactor() As Char
    Public Property AllowDiscounts() As Char
    Public Property ImagePath() As String
    Public Property FoodStamp() As Boolean
    Public Property Serialized() As Char
    Public Property QOH() As Int32
    Public Property LinkItem() As String
    Public Property Item() As Item
    Property TaxWasChanged As Boolean
    Public Property SaleException As DBSaleExceptions
    Public Property AgeVerification As Int32
    Public Property Store As String
    Public Property Vendor As String

    Public Sub New()
        ManualPrice = New Decimal
        TaxWasChanged = False
        AgeVerification = 0
        Store = Common.Instance.StoreNumber

    End Sub
    Public Shared Function Copy(value As LineItem) As LineItem
        Return value.MemberwiseClone()
    End Function
    Public Shared Function CopyList(lstLineItems As List(Of LineItem)) As List(Of LineItem)
        Dim lst As List(Of LineItem) = New List(Of LineItem)
        For Each T In lstLineItems
            lst.Add(Copy(T))
        Next
        Return lst
    End Function
    ''' <summary>
    ''' Builds a rounding line from an amount in hundredths: cost 3 gives SalePrice 0.03.
    ''' </summary>
    Public Sub New(ByRef cost As Int32)
        ManualPrice = New Decimal
        TaxWasChanged = False
        AgeVerification = 0
        Store = Common.Instance.StoreNumber
        Description = "Rounding"
        DiscountType = DBSaleLine.DiscountTypes.None
        SL = "0"
        InventoryUID = ITMtype.None
        ' Qty 0 keeps the setters' LineTotal at 0, and SetTax below recomputes it as SalePrice
        ' times Qty, so LineTotal must be set last to hold the rounding amount; LineTax stays 0
        ' under tax code 0.
        Qty = 0
        SalePrice = cost / 100
        SellingSalesCode = SalesCode.CurrentUser
        SetTax("0")
        LineTotal = cost / 100
    End Sub
    ''' <summary>
    ''' Loads the item by ID; an item whose description reads "Item Not Found" leaves the line
    ''' holding only that text, with no price or tax.
    ''' </summary>
    Public Sub New(ByVal psID As String, Optional Client As Customer = Nothing)
        ManualPrice = New Decimal
        TaxWasChanged = False
        AgeVerification = 0
        Store = Common.Instance.StoreNumber
        Dim Item As New Item(psID)

        If Item.Description <> "Item Not Found" Then
            Initialize(Item, Client)
            SellingSalesCode = SalesCode.CurrentUser
        Else
            Description = "Item Not Found"
        End If

    End Sub


    ''' <summary>
    ''' Rebuilds a line from a held sale. The discount setters fill in the price first, then the
    ''' hold's own quantity, price, tax and total overwrite what those setters computed.
    ''' </summary>
    Public Sub New(pHoldLine As DomainModel.Hold.HoldLine)
        ManualPrice = New Decimal
        TaxWasChanged = False
        AgeVerification = 0
        Store = Common.Instance.StoreNumber

        With pHoldLine

            Cost = .Cost
            DepartmentCode = .Department
            Description = .Description

            ' ListPrice first: the discount setters work from it.
            ListPrice = .OriginalPrice
            DiscountAmount = .OriginalPrice - .Price          'Unit Discount
            If .OriginalPrice = 0 Then
                DiscountPercent = 0
            Else
                ' Reassigning the percent runs its setter, which recomputes the amount and
                ' SalePrice from ListPrice before the hold's values are copied below.
                DiscountPercent = DiscountAmount / .OriginalPrice * 100
            End If


            SubDescription = .SubDescription
            Exception = .Exception


            Qty = .Qty
            SalePrice = .Price
            LineTax = .LineTax
            LineTotal = .Amount
            SellingSalesCode = .SellingSalesCode

            Serialized = .Serialized
            SL = .SL
            Taxed = .Taxed
            LineNum = .LineNum
            Item = CAP.Model.Domain.Item.GetItemViaSL(.SL)

            ' Non-stock lines (department sales, discounts) have no item.
            If Item IsNot Nothing Then TaxCode = Item.TaxCode
            ' The item's record number, so a sold hold lowers stock and is repriced as its item.
            If Item IsNot Nothing Then InventoryUID = Item.InvUID

            Vendor = .Vendor

            ' The tax rate is recovered from the stored amounts: LineTax 0.80 on LineTotal 10.00
            ' gives 8.0. It is flagged as changed when it differs from the current rate for the
            ' item's tax code.
            If LineTotal = 0 Then
                TaxRate = 0
            Else
                TaxRate = Math.Round((LineTax / LineTotal * 100), 1)
            End If

            If TaxRate <> Math.Round(Tax.TaxRate(TaxCode), 1) Then
                TaxWasChanged = True
            End If

        End With
    End Sub


#Region "Dept Sale"
    ''' <summary>
    ''' Creates a one-unit non-stock line for a department and adds it to the current sale
    ''' immediately.
    ''' </summary>
    Public Sub New(ByVal pDeptCode As String, ByVal pPrice As Decimal, ByVal pCost As Decimal, ByVal pDepartmentName As String, ByVal pTaxCode As Char)
        ManualPrice = New Decimal
        TaxWasChanged = False
        AgeVerification = 0
        Store = Common.Instance.StoreNumber
        SL = "~NONSTK"
        DepartmentCode = pDeptCode
        InventoryUID = ITMtype.NonStock
        Cost = pCost
        Description = pDepartmentName
        ' Qty is set before SetTax and SalePrice so that assigning the price computes LineTotal
        ' and LineTax with the department's tax rate; ListPrice then equals SalePrice, so the line
        ' carries no discount.
        Qty = 1
        SetTax(pTaxCode)
        SalePrice = pPrice
        ListPrice = SalePrice


        SellingSalesCode = SalesCode.CurrentUser
        Sale.CurrentSale.AddLineItemToSale(Me)
    End Sub
#End Region

#Region "Discount Line Item"
    ''' <summary>
    ''' The discount is stored as a negative price and total. The backing fields are written
    ''' directly because the DiscountAmount setter would recompute SalePrice from a ListPrice of 0.
    ''' </summary>
    Public Shared Function CreateDollarDiscount(ByRef pdDiscount As Decimal) As LineItem

        CreateDollarDiscount = New LineItem
        With CreateDollarDiscount
            .Description = "Discount"
            .DiscountType = DBSaleLine.DiscountTypes.AmountOff
            .Exception = "DD"
            .SL = "~DISCNT"
            .InventoryUID = ITMtype.DI
            .Qty = 1
            .LineTotal = pdDiscount * -1
            .SalePrice = pdDiscount * -1
            .SellingSalesCode = SalesCode.CurrentUser
            .ManualPrice = pdDiscount * -1
            .mDiscountAmount = pdDiscount * -1
            .mDiscountPercent = 0
            ' Recomputes LineTotal as SalePrice times Qty and taxes it at rate A, so the tax is
            ' negative too: a 5.00 discount at 8 percent added on top gives LineTax -0.40.
            CreateDollarDiscount.SetTax("A")

        End With


    End Function
#End Region

    ''' <summary>
    ''' Builds a one-unit paid-out line with a positive amount and tax code 0, so it carries no tax
    ''' and is marked untaxed.
    ''' </summary>
    Public Shared Function CashDrop(ByRef pAmount As Decimal) As LineItem

        CashDrop = New LineItem
        With CashDrop
            .Description = ""
            .DiscountType = 12
            .Exception = "CD"
            .SL = "~DPOUT "
            .InventoryUID = ITMtype.DP
            .Qty = 1
            .LineTotal = pAmount
            .SalePrice = pAmount
            .SellingSalesCode = SalesCode.CurrentUser
            .ManualPrice = pAmount
            .mDiscountAmount = 0
            .mDiscountPercent = 0
            CashDrop.SetTax("0")

        End With


    End Function
    ''' <summary>
    ''' Same pattern as CreateDollarDiscount: a one-unit negative line taxed at rate A, but flagged
    ''' with the store-coupon UID and SL.
    ''' </summary>
    Public Shared Function CreateStoreCoupon(CouponAmount As Decimal) As LineItem

        CreateStoreCoupon = New LineItem

        With CreateStoreCoupon
            .Description = "Store Coupon"
            .DiscountType = DBSaleLine.DiscountTypes.None
            .SL = "~SCOUPN"
            .InventoryUID = ITMtype.PSC
            .Qty = 1
            .SalePrice = CouponAmount * -1
            .LineTotal = CouponAmount * -1
            .SellingSalesCode = SalesCode.CurrentUser
            .mDiscountAmount = CouponAmount * -1
            .mDiscountPercent = 0
            .ManualPrice = CouponAmount * -1
            CreateStoreCoupon.SetTax("A")

        End With

    End Function
    ''' <summary>
    ''' As CreateStoreCoupon, with the vendor-coupon UID and SL.
    ''' </summary>
    Public Shared Function CreateVendorCoupon(CouponAmount As Decimal) As LineItem

        CreateVendorCoupon = New LineItem

        With CreateVendorCoupon
            .Description = "Vendor Coupon"
            .DiscountType = DBSaleLine.DiscountTypes.None
            .SL = "~VCOUPN"
            .InventoryUID = ITMtype.PVC
            .Qty = 1
            .SalePrice = CouponAmount * -1
            .LineTotal = CouponAmount * -1
            .SellingSalesCode = SalesCode.CurrentUser
            .ManualPrice = CouponAmount * -1
            .mDiscountAmount = CouponAmount * -1
            .mDiscountPercent = 0
            CreateVendorCoupon.SetTax("A")

        End With

    End Function

    ''' <summary>
    ''' As CreateDollarDiscount with DiscountType 3 and no exception code.
    ''' </summary>
    Public Shared Function CreateFreqBuyerDiscount(DiscountAmount As Decimal) As LineItem

        CreateFreqBuyerDiscount = New LineItem

        With CreateFreqBuyerDiscount
            .Description = "Frequent Buyer Reward"
            .DiscountType = 3
            .SL = "~DISCNT"
            .InventoryUID = ITMtype.DI
            .Qty = 1
            .SalePrice = DiscountAmount * -1
            .LineTotal = DiscountAmount * -1
            .SellingSalesCode = SalesCode.CurrentUser
            .ManualPrice = DiscountAmount * -1
            .mDiscountAmount = DiscountAmount * -1
            .mDiscountPercent = 0
            CreateFreqBuyerDiscount.SetTax("A")

        End With

    End Function

#Region "Fill In Line And check for Discounts"
    ''' <summary>
    ''' Fills the line from an item, applies promotions and a lower second price, then sets quantity
    ''' 1 and the tax. Under tax-in-price it also overwrites pItem.ListPrice with the tax-inclusive
    ''' price.
    ''' </summary>
    Public Sub Initialize(ByRef pItem As Item, Client As Customer)
        Dim mPromoPrices As Discounts
        mPromoPrices = New Discounts(Client)
        Dim sImagePath As String = CAP.Configuration.DatabaseSettings.GetDatabaseSetting.DataPath

        Shipped = 0
        AllowDiscounts = pItem.AllowDiscounts
        InventoryUID = pItem.InvUID

        DepartmentCode = pItem.DeptCode
        Cost = pItem.Cost
        SubDescription = pItem.SubDescription

        If IO.File.Exists(sImagePath & "\pictures\" & Trim(pItem.ItemID) & ".jpg") Then
            ImagePath = sImagePath & "\pictures\" & Trim(pItem.ItemID) & ".jpg"
        Else
            ImagePath = Nothing
        End If


        If StoreSettings.getInstance.Country.TaxInPrice = True Then
            ' With no stored tax-inclusive price it is derived from the list price: 9.99 at 8
            ' percent gives 10.7892, rounded to 10.79. SetTaxRate also sets TaxCode here.
            If pItem.PriceIncTax = 0 Then
                Dim dblTaxRate = SetTaxRate(pItem.TaxCode)

                Dim priceIncTax As Decimal = pItem.ListPrice + (pItem.ListPrice * dblTaxRate / 100)
                pItem.PriceIncTax = Math.Round(priceIncTax, 2, MidpointRounding.AwayFromZero)

            End If
            ListPrice = pItem.PriceIncTax
            pItem.ListPrice = ListPrice
        Else
            ListPrice = pItem.ListPrice
        End If


        ' Clearing the discount sets SalePrice to ListPrice; mQty is still 0 here, so the setters
        ' leave LineTotal at 0 until it is set below.
        DiscountAmount = 0
        ' Properties are passed as arguments; if those parameters are ByRef, Visual Basic writes
        ' the values back through the property setters when the call returns.
        mPromoPrices.LineItemDiscounts(pItem, DiscountAmount, DiscountType, ListPrice, LineTotal)
        If CAP.Configuration.StoreSettings.getInstance.Country.TaxInPrice = False Then      'User Enter Sale Price only allow one discount at a time
            ' A lower second price replaces the sale price, with the gap kept as the discount:
            ' ListPrice 10 and Price2 8 give an amount of 2 and SalePrice 8.
            If pItem.Price2 > 0 Then
                If pItem.Price2 < SalePrice Then
                    SalePrice = pItem.Price2
                    DiscountAmount = (pItem.ListPrice - pItem.Price2)
                End If
            End If
        End If
        Description = pItem.Description
        SL = pItem.SL
        If Trim(SL) = Trim(CAP.Configuration.CAP.Instance.GiftCardSL) Then
            GiftCardStatus = "Not Activated"
        End If
        Me.Item = pItem
        ' Quantity is set directly to skip the setter; SetTax below then computes LineTotal as
        ' SalePrice times 1 and the matching LineTax, replacing the value assigned just before it.
        mQty = 1
        Serialized = pItem.Serialized

        LineTotal = ListPrice - DiscountAmount

        SetTax(pItem.TaxCode)
        InventoryUID = pItem.InvUID
        PriceFactor = pItem.PriceFactor

        QOH = pItem.QuanOH
        FoodStamp = pItem.FoodStamp
        LinkItem = pItem.LinkItem
        Vendor = pItem.VenCode

        ' The flags text from index 18 on holds the minimum age: a 20-character string ending in
        ' "21" gives 21. Int32.Parse throws when that part is not a number.
        If pItem.Flags.Length >= 20 Then
            If Trim(pItem.Flags.Substring(18)) <> "" Then
                AgeVerification = Int32.Parse(pItem.Flags.Substring(18))
            End If
        End If

        ' With no age on the item, the department's age check applies.
        If AgeVerification = 0 Then
            AgeVerification = Department.LoadDepartment(pItem.DeptCode).CheckAge
        End If

    End Sub
#End Region

    Public Sub DiscountPercentAmount(ByRef value As Decimal)


        ' The setter derives the amount and the new sale price from ListPrice.
        DiscountPercent = value
        DiscountType = DBSaleLine.DiscountTypes.PercentOff

    End Sub
    Public Sub DiscountDollarAmount(ByRef value As Decimal)

        ' Adds the value to the discount already on the line: ListPrice 10, SalePrice 9 and value
        ' 2 give an amount of 3 and SalePrice 7.
        DiscountAmount = (ListPrice - SalePrice) + value
        DiscountType = DBSaleLine.DiscountTypes.AmountOff

    End Sub
#Region "Load Line Item"
    ''' <summary>
    ''' Reads saved sale lines matching the conditions. Stored totals, tax and discounts are copied
    ''' into the backing fields and plain properties, so no setter recalculates them.
    ''' </summary>
    Public Shared Function Load(lDBCondition As List(Of DBCondition)) As List(Of LineItem)

        Load = New List(Of LineItem)
        Dim aDBSale As List(Of DBSaleLine) = DBSaleLine.LoadList(lDBCondition)
        For Each tDBSale In aDBSale

            Dim tLineItem = New LineItem
            With tLineItem
                .Vendor = tDBSale.Vendor
                .Shipped = tDBSale.Shipped
                .SellingSalesCode = SalesCode.Load(tDBSale.SCode)
                .InventoryUID = tDBSale.InvUID
                .DepartmentCode = tDBSale.Dept
                .mQty = tDBSale.Ordered
                .Cost = tDBSale.Cost
                .ListPrice = tDBSale.InvtPrice
                .mSalePrice = tDBSale.ItemPrice
                ' A taxed row keeps the default TaxCode; only untaxed rows are given code "0".
                If tDBSale.Taxed = "Y" Then
                    tLineItem.Taxed = True
                Else
                    tLineItem.Taxed = False
                    tLineItem.TaxCode = "0"
                End If

                ' The stored discount is kept as it is: the DiscountAmount setter would divide by a
                ' ListPrice of 0 on discount and coupon lines and save -Infinity.
                .mDiscountPercent = tDBSale.DiscountP
                .mDiscountAmount = tDBSale.DiscountD
                .DiscountType = tDBSale.DiscountType
                .Description = tDBSale.Description
                .TaxRate = tDBSale.TaxRate
                .LineTax = tDBSale.LineTax
                .Status = tDBSale.Status
                .Exception = tDBSale.Exception
                .Reference = tDBSale.Reference
                .SL = tDBSale.SL
                ' LineNum counts from 0 in a sale; Save stores it from 1.
                .LineNum = tDBSale.LineNum - 1
                .LineTotal = tDBSale.LineTotal
                .ListPrice = tDBSale.InvtPrice
                .mSalePrice = tDBSale.ItemPrice
                ' The stored date is yyyyMMdd text, read whatever the machine's culture.
                .SaleDate = Date.ParseExact(tDBSale.SaleDate.Substring(0, 8), "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
                Load.Add(tLineItem)
                ' The item is looked up by SL after the line is added; non-stock lines may have no
                ' item.
                tLineItem.Item = CAP.Model.Domain.Item.GetItemViaSL(tLineItem.SL)

            End With

        Next


    End Function
#End Region

    ''' <summary>
    ''' Maps the tax code to a store rate, A to D being slots 0 to 3. E and F mark the line taxed
    ''' but keep its current TaxRate; any other code except "0" uses slot 0. LineTotal is then
    ''' recomputed as SalePrice times Qty and LineTax rounded to 4 places, halves away from zero.
    ''' </summary>
    Public Sub SetTax(psTaxCode As Char)

        Dim oStore As CAP.Configuration.Common = CAP.Configuration.Common.Instance

        TaxCode = psTaxCode

        Select Case psTaxCode
            Case "A"
                TaxRate = oStore.TaxRate(0)
                Taxed = True
            Case "B"
                TaxRate = oStore.TaxRate(1)
                Taxed = True
            Case "C"
                TaxRate = oStore.TaxRate(2)
                Taxed = True
            Case "D"
                TaxRate = oStore.TaxRate(3)
                Taxed = True
            Case "E"
                Taxed = True
            Case "F"
                Taxed = True
            Case "0"
                TaxRate = 0
                Taxed = False
            Case Else
                TaxRate = oStore.TaxRate(0)
                Taxed = True
        End Select

        LineTotal = SalePrice * Qty

        If Configuration.StoreSettings.getInstance.Country.TaxInPrice Then
            LineTax = Math.Round(LineTotal - (LineTotal / (1 + (TaxRate / 100))), 4, MidpointRounding.AwayFromZero)
        Else
            LineTax = Math.Round((LineTotal * TaxRate / 100), 4, MidpointRounding.AwayFromZero)
        End If
    End Sub
    ''' <summary>
    ''' Returns the rate for a code without touching Taxed or the totals, though it does set
    ''' TaxCode. Here E, F and unknown codes all fall to slot 0.
    ''' </summary>
    Public Function SetTaxRate(psTaxCode As Char) As Decimal
        Dim oStore As CAP.Configuration.Common = CAP.Configuration.Common.Instance
        Dim dblTaxRate As Decimal

        TaxCode = psTaxCode

        Select Case psTaxCode
            Case "A"
                dblTaxRate = oStore.TaxRate(0)
            Case "B"
                dblTaxRate = oStore.TaxRate(1)
            Case "C"
                dblTaxRate = oStore.TaxRate(2)
            Case "D"
                dblTaxRate = oStore.TaxRate(3)
            Case "0"
                dblTaxRate = 0
            Case Else
                dblTaxRate = oStore.TaxRate(0)
        End Select

        Return dblTaxRate
    End Function

#Region "Save Line Item"
    ''' <summary>
    ''' Writes the row and then passes the quantity to Item.Save, only for real inventory UIDs above
    ''' 10.
    ''' </summary>
    Public Sub Save(piSalesID As Int32, psInvoice As String, piLineNum As Int32, Optional NewSale As Boolean = False)
        Save2(piSalesID, psInvoice, piLineNum, NewSale)
        If InventoryUID > 10 Then CAP.Model.Domain.Item.Save(InventoryUID, mQty)
    End Sub
    ''' <summary>
    ''' Finds the existing row by sale ID and this line's LineNum, or starts a blank record for a
    ''' new sale, then stores piLineNum as the row's line number.
    ''' </summary>
    Public Sub Save2(piSalesID As Int32, psInvoice As String, piLineNum As Int32, Optional NewSale As Boolean = False)
        Dim aCondition As List(Of DBCondition) = New List(Of DBCondition)()
        Dim mLine As DBSaleLine
        Dim mCondition As New DBCondition("SaleID", "=", piSalesID, "Where")
        aCondition.Add(mCondition)
        mCondition = New DBCondition("LineNum", "=", LineNum, "And")
        aCondition.Add(mCondition)
        If NewSale Then
            mLine = New DBSaleLine
        Else
            mLine = DBSaleLine.Load(aCondition)
        End If
        With mLine
            .SalesID = piSalesID
            ' Lines made without a salesperson (received on account, paid out) take the logged-in user's code.
            .SCode = If(SellingSalesCode, SalesCode.CurrentUser).bs
            .InvUID = InventoryUID
            .Dept = DepartmentCode
            .Shipped = Shipped
            .Ordered = mQty
            .Cost = Cost
            .InvtPrice = ListPrice
            .ItemPrice = mSalePrice
            .LineTotal = LineTotal
            ' The stored Taxed flag comes from the tax amount, not the Taxed property, so a taxed
            ' line with zero tax saves as "N".
            If LineTax <> 0 Then
                .Taxed = "Y"
            Else
                .Taxed = "N"
            End If
            .DiscountP = DiscountPercent
            .DiscountD = DiscountAmount
            .DiscountType = DiscountType
            .Description = Description
            .Kit = ""
            .TaxRate = TaxRate
            .LineTax = LineTax
            .Status = Status
            .Exception = [Exception]
            .Reference = Reference
            .SL = SL
            .LineNum = piLineNum
            ' The saved date is always today's, in the yyyyMMdd form that Load parses.
            .SaleDate = Now.ToString("yyyyMMdd")
            .Invoice = psInvoice
            .Store = Store
            .Vendor = Vendor
            ' A new sale forces an insert; otherwise the record's loaded status decides how it is
            ' written.
            If NewSale Then
                .Save(DBTable.RecordInDatabaseStatus.RecordNotInDatabase)
            Else
                .Save(.InDatabaseStatus)
            End If

        End With
    End Sub
#End Region
    Public Overrides Function GetHashCode() As Integer
        ' Hashes on SL only; lines that Equals treats as equal share an SL, so they hash alike.
        Return If(SL Is Nothing, 0, SL.GetHashCode())
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        'Check for null values and compare run-time types.  
        If obj Is Nothing Then Return False
        If Me Is obj Then Return True

        Dim p As LineItem = CType(obj, LineItem)
        ' Lines match when SL, unit price and line number agree and both quantities are positive
        ' or both negative; a zero quantity never matches another object. Otherwise control
        ' reaches the end and the default False is returned.
        If (SL.Equals(p.SL) And SalePrice.Equals(p.SalePrice) And LineNum.Equals(p.LineNum)) Then
            If Qty > 0 And p.Qty > 0 Then
                Return True
            Else
                If Qty < 0 And p.Qty < 0 Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

#Region "Restore Price"
    ''' <summary>
    ''' Resets the line to list price, then applies the best promotional price for the item's pack
    ''' and department now: ListPrice 10 with a best price of 8 gives an amount of 2, SalePrice 8
    ''' and type PromoOff.
    ''' </summary>
    Public Sub restoreListPrice()

        DiscountType = DBSaleLine.DiscountTypes.None
        DiscountAmount = 0
        DiscountPercent = 0
        SalePrice = ListPrice
        Dim PromoPrice As New PromoPrices(ListPrice, DBInventory.sSLPack(SL), DepartmentCode, Now)
        If (ListPrice - PromoPrice.BestPrice) > DiscountAmount Then
            DiscountAmount = ListPrice - PromoPrice.BestPrice
            DiscountType = DBSaleLine.DiscountTypes.PromoOff

        End If
    End Sub
    ''' <summary>
    ''' Clears every discount and sets SalePrice back to ListPrice, which recomputes LineTotal and
    ''' LineTax.
    ''' </summary>
    Public Sub restorePrice()

        DiscountType = DBSaleLine.DiscountTypes.None
        DiscountAmount = 0
        DiscountPercent = 0
        SalePrice = ListPrice

    End Sub


#End Region

    ''' <summary>
    ''' Returns the value less this line's unit discount.
    ''' </summary>
    Public Function MixLevelPercent(value) As Double
        Return value - DiscountAmount

    End Function
    Public Sub Void(piSalesID As Int32, psInvoice As String)
        Status = "V"
        ' Void and UnVoid put back and take again the line's quantity, for real items only as Save
        ' does; the row is the one Save wrote, numbered from 1.
        If InventoryUID > 10 Then Model.Domain.Item.Save(InventoryUID, (-1 * mQty))
        Save2(piSalesID, psInvoice, LineNum + 1, False)
    End Sub
    Public Sub UnVoid(piSalesID As Int32, psInvoice As String)
        ' A blank status marks the line active again.
        Status = " "
        If InventoryUID > 10 Then Model.Domain.Item.Save(InventoryUID, mQty)
        Save2(piSalesID, psInvoice, LineNum + 1, False)
    End Sub

End Class
End Namespace
