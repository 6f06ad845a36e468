Imports Xunit
Imports CAP
Imports CAP.Model.Domain

Public Class HoldTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so Start logs in before every test and Dispose
    ''' clears the sale and logs out after it.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Ready()
        Park.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Park.Done()
    End Sub

    <Fact>
    Public Sub ASuspendedSaleIsRecalledWithItsLinesAndTotals()
        Dim s = Park.NewSale("PK1")
        Sale.PercentDiscountLineItem(0, 10)
        Dim sundries As New LineItem("PRK.000.001", 2.5D, 1D, "Park sundries", "A"c) ' a department sale joins the current sale
        ' Suspending parks the sale and leaves the current sale empty.
        Hold.Suspend("PKSUS", s)
        Assert.Equal(0, Sale.CurrentSale.getModelLineItems.Count)
        ' The stored reference begins with the name given to Suspend, so the hold is found by
        ' prefix.
        Dim found = SuspendFinder.Load().Single(Function(h) h.Reference.StartsWith("PKSUS"))
        ' 10.00 + 10.00 + 2.50 = 22.50, less the 1.00 discount gives 21.50, and with 8% tax the
        ' total is 23.22.
        Assert.Equal(23.22D, found.Total)
        Dim taxed = DBHoldHeader.LoadList(New List(Of DBCondition) From {New DBCondition("Taxed", "=", "Y", "Where")})
        Assert.Contains(taxed, Function(h) h.Reference = found.Reference)
        ' Pullup makes the held sale current again with its three lines, discount, totals and
        ' customer.
        found.Pullup()
        Dim r = Sale.CurrentSale
        Assert.Equal(3, r.getModelLineItems.Count)
        Assert.Equal(21.5D, r.SubTotal)
        Assert.Equal(1D, r.Discount)
        Assert.Equal(23.22D, r.Total)
        Assert.Equal("PK1", Trim(r.Customer.ARCode))
    End Sub

    <Fact>
    Public Sub ARecurringInvoiceAndAPickListAreSavedAndFound()
        ' 20.00 of goods plus 8% tax gives 21.60, and Name joins the business with the contact's
        ' first and last names across a line break.
        Hold.SaveRecurringInvoice("PKREC", Park.NewSale("PK2"))
        Dim inv = RecurringInvoiceFinder.Load().Single(Function(h) h.Reference.StartsWith("PKREC"))
        Assert.Equal("Park Two" & vbCrLf & "Sam Ray", inv.Name)
        Assert.Equal(21.6D, inv.Total)
        ' The recalled sale carries the hold's reference in HoldReference.
        inv.Pullup(Sale.CurrentSale)
        Assert.Equal(2, Sale.CurrentSale.getModelLineItems.Count)
        Assert.Equal(inv.Reference, Sale.CurrentSale.HoldReference)
        ' Deleting the header also removes its lines and drops the hold from the finder.
        DBHoldHeader.Load(inv.Reference).Delete()
        Assert.Empty(DBHoldLine.LoadList(inv.Reference))
        Assert.DoesNotContain(RecurringInvoiceFinder.Load(), Function(h) h.Reference = inv.Reference)

        Park.NewSale(Nothing)
        Hold.PickListSave("PKPICK") ' no printer is set up, so nothing prints
        ' Saving a pick list also empties the current sale.
        Assert.Equal(0, Sale.CurrentSale.getModelLineItems.Count)
        Dim pick = HoldFinder.Load("PICKLIST").Single(Function(h) h.Reference.StartsWith("PKPICK"))
        Dim row As New PresentationModel.Hold.PickListRow(pick)
        ' Pulling up a pick list brings back one hammer and two nails and marks the header and
        ' every one of its lines "F".
        row.Pullup()
        Assert.Equal(3D, Sale.CurrentSale.getModelLineItems.Sum(Function(l) l.Qty))
        Assert.Equal("F", New Hold(pick.Reference).Status)
        Assert.All(DBHoldLine.LoadList(pick.HoldUID), Sub(l) Assert.Equal("F"c, l.Status))
    End Sub

    <Fact>
    Public Sub AWorkOrderIsSavedPulledUpAndFinishedBySellingIt()
        ' WorkOrder stores the sale and returns the hold UID, which keys the work-order row saved
        ' next.
        Dim uid As Integer = Hold.WorkOrder(Park.NewSale("PK1"))
        Dim info As New DBWorkOrder With {.holdUID = uid, .ARCode = "PK1", .Reference = "PK1", .TaskInfo = "Fit the handle", .Status = "O"c}
        info.Save()
        Hold.WorkOrderSave(uid, "O")
        Dim wo = HoldFinder.Load("WORKORDER").Single(Function(h) h.HoldUID = uid)
        Assert.Equal("Work Order", wo.TransType)
        Dim row As New PresentationModel.Hold.WorkOrderRow(wo)
        row.Pullup()
        Dim s = Sale.CurrentSale
        Assert.Equal(2, s.getModelLineItems.Count)
        Assert.Equal(21.6D, s.Total)
        ' Paying exactly what is owed and saving moves the work order to status 'F' and keeps its
        ' task text.
        s.AddCash(s.AmountOwed)
        s.Save(False)
        Assert.Equal("F"c, DBWorkOrder.Load(uid).Status)
        Assert.Equal("Fit the handle", DBWorkOrder.Load(uid).TaskInfo)
    End Sub
End Class

''' <summary>
''' The rows the hold and layaway tests sell from (keys PARK*, PK*, PRK.*), written once, and the
''' salesperson each test logs in as.
''' </summary>
Friend Module Park
    ''' <summary>
    ''' Set after the first seed, so later Start calls only log in.
    ''' </summary>
    Private mReady As Boolean

    Sub Start()
        If Not mReady Then
            TestEnvironment.Execute("INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('PRK.000.001', 'Park', 'A');" &
                "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, AllowDiscounts, RecordNum) VALUES ('PARK0001', 'PARK1', 'Park hammer', 10, 4, 50, 'A', 'PRK.000.001', 'Y', 92001);" &
                "INSERT INTO Invt1 (SL, ItemID, Description, Price, Cost, QtyOnHand, TaxCode, DeptCode, AllowDiscounts, RecordNum) VALUES ('PARK0002', 'PARK2', 'Park nails', 5, 2, 50, 'A', 'PRK.000.001', 'Y', 92002);" &
                "INSERT INTO Names (NameID, arcode, BUSINESS, LASTNAME, FIRSTNAME) VALUES (9101, 'PK1', 'Park Works', 'Lane', 'Pat');" &
                "INSERT INTO Names (NameID, arcode, BUSINESS, LASTNAME, FIRSTNAME) VALUES (9102, 'PK2', 'Park Two', 'Ray', 'Sam');")
            ' The seed's salesperson keeps a plain-text password, which DBSalesCode can't decrypt: this
            ' one is stored as CAP stores it.
            Dim pw As String = New DBSalesCode With {.Store = 1, .SalesCode = "PK", .ShortCut = "PK"}.EncryptPassword("1234")
            ' The password column holds the form EncryptPassword produced, so LoginUser can check
            ' "1234" against it.
            TestEnvironment.Execute("INSERT INTO SalesCode (SalesCode, StoreNumber, ShortCut, FullName, Password, Permissions, ResetPwdDate) VALUES ('PK', 1, 'PK', 'Pat Park', '" & pw & "', 'YYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYYY', '2099-12-31')")
            mReady = True
        End If
        SalesCode.LoginUser("PK", "1234")
    End Sub

    Sub Done()
        ' Resetting means the next test starts with no lines.
        Sale.ResetSale()
        SalesCode.Logout()
    End Sub

    ''' <summary>A fresh current sale of one hammer and two packs of nails (20.00 + 8% tax).</summary>
    Function NewSale(ByVal arcode As String) As Sale
        Sale.ResetSale()
        Sale.AddItem("PARK1")
        Sale.AddItem("PARK2", 2)
        ' Nothing leaves the sale without a customer, which the layaway test relies on.
        If arcode IsNot Nothing Then Sale.CurrentSale.Customer = Customer.Load(arcode)
        Return Sale.CurrentSale
    End Function
End Module
