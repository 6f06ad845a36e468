Imports Xunit
Imports CAP
Imports CAP.Model.Domain

''' <summary>
''' Selling through CAP's public calls: ring up, pay, save, recall, return and void. Items SELL-A
''' (10.00, tax A at 8%) and SELL-B (5.00) are this area's own rows (SellData).
''' </summary>
Public Class SaleTests
    ''' <summary>
    ''' SellData.Ready writes the shared rows once per run and logs in clerk 01, the clerk these
    ''' sales are made under.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Ready()
        SellData.Ready()
    End Sub

    ''' <summary>Two SELL-A, one SELL-B and 5.00 off the sale: 20.00 + 1.60 tax, paid with 25.00 cash and saved.</summary>
    Private Shared Function RingUpAndSave() As Sale
        Sale.ResetSale()
        Sale.AddItem("SELL-A", 2)
        Sale.AddItem("SELL-B")
        ' Worked: 2 × 10.00 + 5.00 = 25.00, less 5.00 is 20.00, 8% tax is 1.60, and the total is
        ' 21.60. Paying 25.00 cash gives 3.40 change.
        Dim s As Sale = Sale.DiscountSaleByDollarAmount(5)
        Assert.Equal(20D, s.SubTotal)
        Assert.Equal(1.6D, s.sTax)
        Assert.Equal(21.6D, s.Total)
        s.AddCash(25)
        Assert.Equal(3.4D, s.ChangeDue)
        s.Save(False)
        Return s
    End Function

    <Fact>
    Public Sub ASaleIsSavedWithItsLinesLowersStockAndLoadsBack()
        ' Stock is read straight from the inventory rows before the sale, to compare with after.
        Dim stockA = SellData.Stock(81001), stockB = SellData.Stock(81002)
        Dim s = RingUpAndSave()
        ' Saving leaves the current sale empty.
        Assert.Empty(Sale.CurrentSale.getModelLineItems)

        Dim head = DBSale.LoadByInvoice(s.Invoice)
        Assert.Equal(21.6D, head.TotalSale)
        ' Tender type 1 is the cash tender, which loads back below with PaymentType CASH.
        Assert.Equal(1, head.Tenders(0).Type)
        Assert.Equal(25D, head.Tenders(0).Amount)
        Dim lines = DBSaleLine.LoadByID(head.SalesID)
        ' Lines are numbered from 1 in ring-up order. The discount line carries minus the tax on
        ' its 5.00, so the line taxes sum to the sale's 1.60.
        Assert.Equal({1, 2, 3}, lines.Select(Function(l) l.LineNum))
        Assert.Equal({1.6D, 0.4D, -0.4D}, lines.Select(Function(l) l.LineTax))
        Assert.Equal(stockA - 2, SellData.Stock(81001))
        Assert.Equal(stockB - 1, SellData.Stock(81002))
        ' The Item's QuanOH agrees with the row.
        Assert.Equal(stockA - 2, New Item("SELL-A").QuanOH)

        Dim back = Sale.Load(s.Invoice)
        ' Keys 91000010 and 91000020 show as 9100001.0 and 9100002.0. The dollar discount comes
        ' back as its own ~DISCNT line.
        Assert.Equal({"9100001.0", "9100002.0", "~DISCNT"}, back.getModelLineItems.Select(Function(l) l.SL))
        Assert.Equal(21.6D, back.Total)
        Assert.Equal("CASH", back.lstTender(0).PaymentType)
    End Sub

    <Fact>
    Public Sub AReturnPaysBackPutsStockBackAndFlagsTheOriginal()
        ' Stock is read after the sale, so only the return's effect is measured.
        Dim s = RingUpAndSave()
        Dim stockA = SellData.Stock(81001)
        TransactionHelper.MakeReturn(s.Invoice)
        Dim r = Sale.CurrentSale
        ' The return owes the full 21.60 back as a negative amount, and it is paid with negative
        ' cash.
        Assert.Equal(-21.6D, r.AmountOwed)
        r.AddTender(New Cash(r.AmountOwed))
        r.Save(False)

        ' A return is a new sale with its own invoice. The original's lines get exception SP, and
        ' an RT exception of -2 is recorded against the return.
        Assert.NotEqual(s.Invoice, r.Invoice)
        Dim head = DBSale.LoadByInvoice(r.Invoice)
        Assert.Equal(-21.6D, head.TotalSale)
        Assert.Equal(1, head.Tenders(0).Type)
        Assert.Equal(stockA + 2, SellData.Stock(81001))
        Assert.All(DBSaleLine.LoadByID(s.SalesID), Sub(l) Assert.Equal("SP", Trim(l.Exception)))
        Assert.Equal(-2D, SellData.SaleException(r.Invoice, "RT").Qty)
    End Sub

    <Fact>
    Public Sub VoidingASavedSaleMarksItAndItsLinesAndPutsStockBack()
        SalesCode.LoginUser("01", "1234")
        Dim s = RingUpAndSave()
        Dim stockA = SellData.Stock(81001), stockB = SellData.Stock(81002)
        ' Counting inventory rows checks that voiding adds none.
        Dim items = DBInventory.LoadList(New List(Of DBCondition)).Count
        ' Voided by another salesperson: the lines keep the one who sold them.
        SalesCodeTests.Salesperson("92", "VB", "pw")
        SalesCode.LoginUser("92", "pw")
        ' The void runs on the saved sale loaded back as current. ResetSale then clears it and
        ' clerk 01 logs back in.
        Sale.MakeCurrent(Sale.Load(s.Invoice))
        Sale.CurrentSale.VoidSale(Nothing, Nothing, False)
        Sale.ResetSale()
        SalesCode.LoginUser("01", "1234")

        ' Status V marks the head and each of its three lines. Stock goes back by the quantities
        ' sold, 2 and 1, and a VD exception records 2.
        Assert.Equal("V"c, DBSale.LoadByInvoice(s.Invoice).Status)
        Dim lines = DBSaleLine.LoadByID(s.SalesID)
        Assert.Equal(3, lines.Count)
        Assert.All(lines, Sub(l) Assert.Equal("V", Trim(l.Status)))
        Assert.All(lines, Sub(l) Assert.Equal("01", Trim(l.SCode)))
        Assert.Equal(stockA + 2, SellData.Stock(81001))
        Assert.Equal(stockB + 1, SellData.Stock(81002))
        Assert.Equal(items, DBInventory.LoadList(New List(Of DBCondition)).Count)
        Assert.Equal(2D, SellData.SaleException(s.Invoice, "VD").Qty)
    End Sub

    <Fact>
    Public Sub ASaveLeftHalfDoneIsMarkedAbandonedWithItsLines()
        Dim s = RingUpAndSave()
        ' Sale heads are counted first: undoing must change the status, not delete the sale.
        Dim heads = DBSale.LoadList(New List(Of DBCondition)).Count
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, TOTALSALES) VALUES (8103, 'SELLUN', 'Undo', 50)")
        ' The progress log a Save stopped after its customer's total leaves behind.
        IO.File.WriteAllLines(TestEnvironment.DataPath & "\0191895649", {"Sale at: " & Now, "FrequentBuyerO Start", "SELLUN", "21.60", "SimpleSave Start", CStr(s.SalesID - 1), CStr(s.SalesID), "LineItem Start", "Customer Start"})
        ' With the log present, UndoFailedSave undoes the half-done save and returns False. Once
        ' that is done it returns True, having nothing left to undo.
        Assert.False(Sale.UndoFailedSave())
        Assert.Equal(heads, DBSale.LoadList(New List(Of DBCondition)).Count)
        ' Status L marks the head and every line as abandoned.
        Assert.Equal("L"c, DBSale.LoadList(New List(Of DBCondition) From {New DBCondition("Invoice", "=", s.Invoice, "Where")}).Single().Status)
        Assert.All(DBSaleLine.LoadByID(s.SalesID), Sub(l) Assert.Equal("L", Trim(l.Status)))
        ' The customer's total of 50 loses the 21.60 the log recorded: 50 - 21.60 = 28.40.
        Assert.Equal(28.4D, Customer.Load("SELLUN").TotalSales)
        Assert.True(Sale.UndoFailedSave())

        ' A sale kept with status "P" has finished its save, so it leaves no log to undo.
        Sale.ResetSale()
        Dim kept As Sale = Sale.AddItem("SELL-B")
        kept.Status = "P"c
        kept.Save(False)
        Assert.True(Sale.UndoFailedSave())
        ' Its status is left as P.
        Assert.Equal("P"c, DBSale.LoadList(New List(Of DBCondition) From {New DBCondition("Invoice", "=", kept.Invoice, "Where")}).Single().Status)
        Sale.ResetSale()
    End Sub

    <Fact>
    Public Sub DepartmentLinesCouponsDiscountsAndLineChangesKeepTheTotalsRight()
        Sale.ResetSale()
        Sale.AddItem("SELL-A")
        ' Built with price 7.50, the Hardware department line joins the current sale. That gives
        ' 10.00 + 7.50 = 17.50, 10% off makes 15.75, and the 1.00 store coupon leaves 14.75.
        Dim dept As New LineItem("SEL.000.001", 7.5D, 3D, "Hardware", "A"c)
        Sale.AddStoreCoupon(1)
        Assert.Equal(14.75D, Sale.DiscountSaleByPercent(10).SubTotal)
        ' Raising the hammer to 3 and voiding the department line gives 30.00. Less 10% is 27.00,
        ' less the coupon is 26.00, and 8% tax of 2.08 makes 28.08. The percent discount adds no
        ' line of its own.
        Sale.ChangeLineItemQuantity(0, 3)
        Dim s = Sale.VoidLine(1)
        Assert.Equal({"9100001.0", "~SCOUPN"}, s.getModelLineItems.Select(Function(l) l.SL))
        Assert.Equal(26D, s.SubTotal)
        Assert.Equal(28.08D, s.Total)
        Sale.ResetSale()
    End Sub

    <Fact>
    Public Sub AnImportFileRingsUpItsKnownItems()
        Dim file = IO.Path.Combine(TestEnvironment.Root, "sell-import.csv")
        ' Each line holds a key and an optional quantity. The unknown SELL-NONE is skipped and
        ' SELL-B takes quantity 1, so 2 × 10.00 + 5.00 = 25.00, plus 8% tax, is 27.00.
        IO.File.WriteAllText(file, "SELL-A,2" & vbLf & "SELL-NONE,1" & vbLf & "SELL-B" & vbLf)
        Sale.ResetSale()
        ' Constructing SaleImport rings the file up into the current sale.
        Dim import As New SaleImport(file)
        Assert.Equal({2D, 1D}, Sale.CurrentSale.getModelLineItems.Select(Function(l) l.Qty))
        Assert.Equal(27D, Sale.CurrentSale.Total)
        Sale.ResetSale()
    End Sub

    <Fact>
    Public Sub ASaleOfOneTaxedLineIsTaxedToTheNearestCent()
        Sale.ResetSale()
        Dim line As New LineItem("SEL.000.001", 10.05D, 4D, "Hardware", "A"c)
        ' 10.05 x 8% = 0.804; TaxRound is not "Y", so it is not rounded up to 0.81.
        Assert.Equal(0.8D, Sale.CurrentSale.sTax)
        Sale.ResetSale()
        ' A breakpoint of 7 taxes each 10.00 unit at 8% up to 7 and 5% above; the 5.00 item after
        ' them is under it and taxed 8% in full: 1.12 + 0.30 + 0.40.
        Dim common = CAP.Configuration.Common.Instance
        ' These shared settings are kept and restored in Finally so other tests see the shipped
        ' tax rules.
        Dim breakPoint = common.BreakPoint, rateAbove = common.TaxRateAbove
        common.BreakPoint = 7D
        common.TaxRateAbove = 5
        Try
            Sale.AddItem("SELL-A", 2)
            Assert.Equal(1.82D, Sale.AddItem("SELL-B").sTax)
        Finally
            common.BreakPoint = breakPoint
            common.TaxRateAbove = rateAbove
            Sale.ResetSale()
        End Try
    End Sub

    <Fact>
    Public Sub ReturnsKeepTheSignOfTheirTaxAndALineTaxIsCountedOnce()
        Dim common = CAP.Configuration.Common.Instance
        Dim store = CAP.Configuration.StoreSettings.getInstance()
        ' pOhioTaxTables is private, so it is switched by reflection. Every changed setting is put
        ' back in Finally.
        Dim ohio As Reflection.PropertyInfo = store.GetType().GetProperty("pOhioTaxTables", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim round = common.TaxRound, lineTotal = common.TaxLineTot, breakPoint = common.BreakPoint, rateAbove = common.TaxRateAbove
        Try
            ' Rounding up a refund's tax keeps it a refund: -15.00 at 8% is -1.20.
            common.TaxRound = "Y"c
            Sale.ResetSale()
            Sale.AddItem("SELL-A", -1)
            Assert.Equal(-1.2D, Sale.AddItem("SELL-B", -1).sTax)
            common.TaxRound = round
            ' Ohio tables round a refund's part cent away from zero, as they do a sale's: -1.604 is -1.61.
            ohio.SetValue(store, True)
            Sale.ResetSale()
            ' The 10.05 department line turned to quantity -1 plus one returned SELL-A give
            ' -20.05, taxed at 8%.
            Dim dept As New LineItem("SEL.000.001", 10.05D, 4D, "Hardware", "A"c)
            Sale.ChangeLineItemQuantity(0, -1)
            Assert.Equal(-1.61D, Sale.AddItem("SELL-A", -1).sTax)
            ohio.SetValue(store, False)
            ' Taxed by line, each line's tax is added once, however often the totals are worked out.
            common.TaxLineTot = "L"c
            Sale.ResetSale()
            Sale.AddItem("SELL-A")
            ' Line taxes of 0.80 and 0.40 make 1.20, the same as taxing the sale's 15.00 at once.
            Assert.Equal(1.2D, Sale.AddItem("SELL-B").sTax)
            ' Two units over a breakpoint of 7: 14.00 at 8% and the 6.00 above it at 5%.
            common.BreakPoint = 7D
            common.TaxRateAbove = 5
            Sale.ResetSale()
            Dim s As Sale = Sale.AddItem("SELL-A", 2)
            Assert.Equal(1.42D, s.sTax)
            Assert.Equal(0.3D, s.getModelLineItems(0).LineTax)
        Finally
            common.TaxRound = round
            common.TaxLineTot = lineTotal
            common.BreakPoint = breakPoint
            common.TaxRateAbove = rateAbove
            ohio.SetValue(store, False)
            Sale.ResetSale()
        End Try
    End Sub

    <Fact>
    Public Sub AReturnedUntaxedLineIsNotTaxed()
        Sale.ResetSale()
        Sale.AddItem("SELL-A")
        ' Tax code 0 leaves the 3.10 food line untaxed: 10.00 + 0.80 + 3.10 = 13.90. The return
        ' owes back exactly that, adding no tax on the food.
        Dim food As New LineItem("SEL.000.001", 3.1D, 1D, "Food", "0"c)
        Dim s As Sale = Sale.CurrentSale
        Assert.Equal(13.9D, s.Total)
        s.AddCash(20)
        s.Save(False)
        TransactionHelper.MakeReturn(s.Invoice)
        Assert.Equal(-13.9D, Sale.CurrentSale.AmountOwed)
        Sale.ResetSale()
    End Sub

    <Fact>
    Public Sub AnUnknownCustomerCodeLeavesItemsAtTheirPriceAndSavesNoCustomer()
        ' Names rows are counted so the test can show that saving with an unknown customer code
        ' adds none.
        Dim customers = DBNames.LoadList(New List(Of DBCondition)).Count
        Sale.ResetSale()
        Sale.SetCustomerForSale("NOBODY-1")
        Dim s As Sale = Sale.AddItem("SELL-A")
        ' No customer price level applies, so the item stays at 10.00.
        Assert.Equal(10D, s.SubTotal)
        s.AddCash(20)
        s.Save(False)
        Assert.Equal(customers, DBNames.LoadList(New List(Of DBCondition)).Count)
    End Sub

    <Fact>
    Public Sub AnUnknownItemAddsNoLine()
        Sale.ResetSale()
        Dim s = Sale.AddItem("SELL-NONE")
        ' The unknown item leaves a message on the sale instead of a line.
        Assert.Equal("Item Not Found", s.Message)
        Assert.Empty(s.getModelLineItems)
    End Sub
End Class

''' <summary>The rows the selling tests write, once per run, and what they read back.</summary>
Friend Module SellData
    ''' <summary>
    ''' Set on the first Ready, so the rows are inserted once per process.
    ''' </summary>
    Private mDone As Boolean

    Sub Ready()
        If mDone Then Return
        mDone = True
        ' Besides SELL-A and SELL-B, these rows give other tests a promotion price, a customer
        ' price level, a quantity price, an item note and a mix group. The doubled quote in
        ' SELL-O''K escapes it inside the SQL literal, and Level is quoted as an identifier.
        TestEnvironment.Execute(
            "INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('SEL.000.001', 'Hardware', 'A');" &
            "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, RecordNum, AllowDiscounts) VALUES " &
            "('91000010', 'SELL-A', 'Hammer', 10, 4, 100, 'A', 'SEL.000.001', 81001, 'Y'), ('91000020', 'SELL-B', 'Nails', 5, 2, 100, 'A', 'SEL.000.001', 81002, 'Y');" &
            "INSERT INTO UPC1 (SL, UPC, InvUID) VALUES ('91000020', '0091000020', 81002);" &
            "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, RecordNum, AllowDiscounts) VALUES " &
            "('91000030', 'SELL-C', 'Saw', 20, 8, 100, 'A', 'PRM.000.001', 81003, 'Y'), ('91000050', 'SELL-O''K', 'Okra', 1, 0, 100, 'A', 'SEL.000.001', 81005, 'Y');" &
            "INSERT INTO PromoPrices (Dept, Store, SL, StartDate, EndDate, PriceChange, ChangeType, GroupID, InvUID) VALUES ('PRM.000.001', 1, '91000030', '2000-01-01', '2099-12-31', 2, 1, 0, 81003);" &
            "UPDATE Invt1 SET Price2 = 19 WHERE RecordNum = 81003;" &
            "INSERT INTO Names (NameID, arcode, BUSINESS, LASTNAME, PRICELEVEL) VALUES (8101, 'SELLPL', 'Level One Co', 'Levy', '1'), (8102, 'SELLNP', 'Plain Co', 'Plain', '');" &
            "INSERT INTO PriceLevel (SL, ""Level"", Amount, Method) VALUES ('91000010', '1', 10, 3), ('91000020', '1', 10, 3);" &
            "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, RecordNum, AllowDiscounts, PriceFactor, Notes) VALUES " &
            "('91000060', 'SELL-Q', 'Screws', 2, 1, 100, 'A', 'SEL.000.001', 81006, 'Y', ' ', 'Y'), ('91000070', 'SELL-M1', 'Red paint', 10, 5, 100, 'A', 'SEL.000.001', 81007, 'Y', 'M', ''), ('91000080', 'SELL-M2', 'Blue paint', 10, 5, 100, 'A', 'SEL.000.001', 81008, 'Y', 'M', '');" &
            "INSERT INTO QPrice (SL, Qty, Price, QPType, InvUID) VALUES ('91000060', 3, 1.5, 'U', 81006);" &
            "INSERT INTO Notes (FILECODE, REFCODE, LINENUM, NoteWIDTH, NoteTEXT) VALUES ('i', '91000060', 1, 80, 'Sold by the each');" &
            "INSERT INTO MixGroups (MixGroupUID, Label, Code, Built, startdate, enddate) VALUES (81007, 'Paint deal', 'M', 0, '2000-01-01', '2000-01-01');" &
            "INSERT INTO MixGrpLv (MixGroupLevelUID, MixGroupUID, QtyLevel, DiscountLevel) VALUES (81007, 81007, 2, 25);")
        SalesCode.LoginUser("01", "1234")
    End Sub

    ''' <summary>
    ''' Reads quantity on hand straight from the inventory row by its RecordNum, apart from any Sale
    ''' object.
    ''' </summary>
    Function Stock(invUID As Integer) As Double
        Return DBInventory.Load(invUID).QuantityOnHand
    End Function

    Function SaleException(invoice As String, code As String) As DBSaleExceptions
        ' Matches the invoice and the exception code, joined as WHERE then AND, and loads the
        ' SaleExceptions row into a DBSaleExceptions.
        Dim conditions As New List(Of DBCondition) From {New DBCondition("Invoice", "=", invoice, "Where"), New DBCondition("ExCode", "=", code, "And")}
        Return DBTable.Load(conditions, New DBSaleExceptions, "SaleExceptions")
    End Function
End Module
