Imports Xunit
Imports CAP
Imports CAP.Model.Domain

''' <summary>
''' The till's jobs beside selling: cash drops, paid outs, internal use, web orders, notes, card
''' references, parked sales and the display rows. Rows written here use keys starting "TL".
''' </summary>
Public Class TillTests
    Public Sub New()
        TestEnvironment.Ready()
        ' Sale keeps a shared current sale, so cancelling it stops lines or tenders from an
        ' earlier test leaking into this one.
        Sale.Cancel()
    End Sub

    Private Shared Function SavedHead(ByVal invoice As String) As DBSale
        Return DBSale.Load(New List(Of DBCondition) From {New DBCondition("Invoice", "=", invoice, "Where")})
    End Function

    <Fact>
    Public Sub ACashDropIsSavedAndCountedWithTheCashInInTheDrawer()
        Dim drawer As CashDrawer = CashDrawer.GetCashDrawer()
        ' CashTotal is read from a new CashDrawer to get the stored total rather than state held
        ' by the shared drawer.
        Dim before As Decimal = New CashDrawer().CashTotal
        drawer.CashDrawerReport(False, False, Now, Now)
        Dim cashBefore As Decimal = drawer.report("CASH")
        Assert.Equal(CashDrawer.CashDropResult.Success, drawer.CashDrop(40D))
        Assert.Equal(CashDrawer.CashDropResult.Success, drawer.CashAdd(25D))
        ' A drop of 40 and an add of 25 leave a net change of -15. For example, 100 before becomes
        ' 85.
        Assert.Equal(before - 15D, New CashDrawer().CashTotal)
        drawer.CashDrawerReport(False, False, Now, Now)
        ' The CASH line of the report for the current moment rises only by the 25 added, so the
        ' drop is not counted as cash taken in.
        Assert.Equal(cashBefore + 25D, drawer.report("CASH"))
    End Sub

    <Fact>
    Public Sub APaidOutIsSavedWithItsAmount()
        ' Constructing the PaidOut saves it as a sale, which is then reachable as
        ' Sale.PreviousSale.
        Dim paidOut As New PaidOut(12.5D, "TLPO", "01", "")
        Dim head As DBSale = SavedHead(Sale.PreviousSale.Invoice)
        Assert.Equal("Paid Out", Trim(head.Description))
        Assert.Equal(12.5D, head.TotalSale)
        Assert.Equal(12.5D, head.Tenders(0).Amount)
        Assert.Equal("TLPO", Trim(head.Tenders(0).Ref))
    End Sub

    <Fact>
    Public Sub AReturnNotPutBackInStockIsSavedAsAnInternalUseSale()
        TestEnvironment.Execute("INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('TL1.000.001', 'Till', 'A')")
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, RecordNum) VALUES ('   TLRET', 'TLRET', 'Returned widget', 10, 4, 5, 'A', 'TL1.000.001', 9101)")
        Dim current As Sale = Sale.AddItem("TLRET")
        Sale.ReturnLineItem(0)
        ' Reason code 7 is attached to the returned line. It shows up below in the reference
        ' "Internal Use:7" and in the line's "l7" exception text.
        InternalUse.ReturnItemNotToStock(current.getModelLineItems(0), 7)
        current.AddCash(current.Total)
        ' Saving also writes a separate internal-use sale because returned-item tracking was
        ' switched on in TestEnvironment.Ready.
        current.Save(False)
        Dim useSale As Sale = current.InternalUseSale
        Assert.Equal("Internal Use:7", Trim(SavedHead(useSale.Invoice).Reference))
        Dim lines As List(Of DBSaleLine) = DBSaleLine.LoadByID(useSale.SalesID)
        Assert.Equal("l7", Trim(Assert.Single(lines).Exception))
    End Sub

    <Fact>
    Public Sub AWebOrderIsProcessedIntoASavedSale()
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, FIRSTNAME, LASTNAME) VALUES (9102, 'TLWEB', 'Wendy', 'Webb')")
        ' The new head takes the next SaleID and the next invoice number, zero-padded to seven
        ' digits, with status 'W' so that GetWOrder lists it.
        TestEnvironment.Execute("INSERT INTO SalesHead1 (SaleID, Invoice, SaleDate, ARCode, TotalSale, SubTotal, Status, Station, TendType1, TendAmount1, TendRef1) " &
                                "SELECT IFNULL(MAX(SaleID), 0) + 1, printf('%07d', IFNULL(MAX(CAST(Invoice AS INTEGER)), 0) + 1), '20250102', 'TLWEB', 30, 30, 'W', 1, 2, 30, 'WEB-5521' FROM SalesHead1")
        Dim order As WebOrder = Assert.Single(WebOrder.GetWOrder(), Function(w) Trim(w.LastName) = "Webb")
        ' The stored date is in yyyymmdd form, but the order shows it as month/day/year.
        Assert.Equal("01/02/2025", order.SaleDate)
        order.WebOrderProcessed(order.Invoice)
        ' Processing changes the status to a blank, which takes the order off the web-order list
        ' while keeping the sale.
        Assert.DoesNotContain(WebOrder.GetWOrder(), Function(w) Trim(w.LastName) = "Webb")
        Dim head As DBSale = SavedHead(order.Invoice)
        Assert.Equal(" "c, head.Status)
        Assert.Equal(30D, head.TotalSale)
        ' Paid by check on the web, and still a check once processed.
        Assert.Equal(2, head.Tenders(0).Type)
    End Sub

    <Fact>
    Public Sub ACustomerNoteOver500CharactersIsSavedAndReadBackWhole()
        ' 200 three-digit numbers make a 600-character note. This is longer than one note row can
        ' hold, so the note is expected to be split and joined back.
        Dim text As String = String.Concat(Enumerable.Range(1, 200).Select(Function(i) i.ToString("000")))
        Dim note As New Notes("TLNOTE", text, "N"c)
        note.Save()
        ' This row shares the reference but has a different file code, and LoadCustomerNotes must
        ' leave it out of the customer's text.
        TestEnvironment.Execute("INSERT INTO Notes (FILECODE, REFCODE, LINENUM, NoteWIDTH, NoteTEXT) VALUES ('t', 'TLNOTE', '0003', 80, 'Ship to the back door')")
        Assert.Equal(text, Notes.LoadCustomerNotes("TLNOTE").Text)
        ' 1300 four-digit numbers give 5200 characters, which tests a note spread over many rows.
        Dim longText As String = String.Concat(Enumerable.Range(1, 1300).Select(Function(i) i.ToString("0000")))
        Call New Notes("TLLONG", longText, "N"c).Save()
        Assert.Equal(longText, Notes.LoadCustomerNotes("TLLONG").Text)
    End Sub

    <Fact>
    Public Sub ANoteOfAnotherKindUnderTheSameReferenceLeavesTheCustomersNote()
        Call New Notes("TLKIND", "Prefers morning delivery", "N"c).Save()
        Call New Notes("TLKIND", "Needs a new chuck", "t"c).Save()
        Assert.Equal("Prefers morning delivery", Trim(Notes.LoadCustomerNotes("TLKIND").Text))
        Assert.Equal("Needs a new chuck", Notes.LoadNotes("t", "TLKIND"))
    End Sub

    <Fact>
    Public Sub ACardReferenceIsSavedThenUpdatedInPlace()
        Dim ref As New CardRef With {.Invoice = "TL1", .TenderID = "1", .RefNo = "R1", .AuthCode = "A1", .Balance = 5D}
        ref.Save()
        ref.AuthCode = "A2"
        ' The second Save must update the same row. Assert.Single below fails if a second row was
        ' added instead.
        ref.Save()
        Dim rows = DBCardRef.LoadList(New List(Of DBCondition) From {New DBCondition("Invoice", "=", "TL1", "Where")})
        Dim loaded As CardRef = ref.Initialize(Assert.Single(rows))
        Assert.Equal("A2", Trim(loaded.AuthCode))
        Assert.Equal(5D, loaded.Balance)
    End Sub

    <Fact>
    Public Sub AParkedSaleIsRecalledOnceAndUnchangedByLaterEdits()
        Dim current As Sale = Sale.CurrentSale()
        current.AddLineItemToSale(LineItem.CashDrop(3D))
        Dim slot As Integer = SavedSales.getInstance().Save(current)
        ' The lines are cleared after parking to show that the slot kept its own lines and is
        ' unaffected by later edits.
        current.getModelLineItems.Clear()
        Dim recalled As Sale = SavedSales.getInstance().Load(slot)
        Assert.Equal("~DPOUT ", Assert.Single(recalled.getModelLineItems).SL)
        ' Loading a slot empties it, so a second Load of the same slot returns Nothing.
        Assert.Null(SavedSales.getInstance().Load(slot))
    End Sub

    <Fact>
    Public Sub DisplayRowsShowItemsTendersAndInternalUseReasons()
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, DeptCode) VALUES ('   TLROW', 'TLROW', 'Row widget', 1234.5, '001.000.001')")
        Dim row As New Model.Presentation.Item(DBInventory.Load("TLROW"))
        ' The price is formatted as en-US currency, and the department description is looked up
        ' from the seeded department code.
        Assert.Equal("$1,234.50", row.Price)
        Assert.Equal("General", Trim(row.DeptDescription))
        Dim current As Sale = Sale.CurrentSale()
        current.AddCash(5D)
        Dim tenders = Model.Presentation.Tender.List(current.lstTender)
        Assert.Equal(5D, tenders(0).Amount)
        Assert.Equal("Cash", tenders(0).PaymentType)
        Dim uses = Model.Presentation.InternalUseRow.GetInternalUses()
        ' The first internal-use reason is expected to come from the seeded rows as code SU.
        Assert.Equal("SU", uses(0).Code)
        Assert.Equal("Store use", uses(0).Label)
    End Sub
End Class
