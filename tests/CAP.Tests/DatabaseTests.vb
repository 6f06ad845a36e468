Imports Xunit
Imports CAP
Imports CAP.Configuration

Public Class DatabaseTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub CommonAndTendersLoadFromTheRowsWritten()
        ' Common and TenderType read the seeded rows; TenderType indexed by number gives a name,
        ' and indexed by code it gives a record.
        Assert.Equal("1", Trim(Common.Instance.StoreNumber))
        Assert.Equal("CASH", TenderType.Instance(1))
        ' An unknown code gives a record with ID 0 instead of an error.
        Assert.Equal(0, TenderType.Instance("ZZ").ID)
        ' An empty condition list loads every tender row.
        Assert.Equal(3, DBTenderTypes.LoadList(New List(Of DBCondition)).Count)
    End Sub

    <Fact>
    Public Sub SaveInsertsThenUpdatesTheSameRow()
        ' The apostrophe in the name checks that the value survives being written through SQL.
        Dim ship As New DBShipping With {.ARCode = "SHIP1", .NameShipTo = "Jo O'Neil", .line1 = "1 Elm St", .Flag = "Y"c}
        ship.Save()
        ' Loading with "ship1" must find the row saved as "SHIP1".
        Dim loaded As DBShipping = DBShipping.Load("ship1")
        Assert.Equal("Jo O'Neil", Trim(loaded.NameShipTo))
        loaded.line1 = "2 Oak Ave"
        loaded.Save()
        ' Exactly one SHIP1 row after the second Save shows that it updated the loaded row instead
        ' of inserting another.
        Dim all = DBTable.LoadList(New List(Of DBCondition) From {New DBCondition("ARCode", "=", "SHIP1", "Where")}, New DBShipping, "Shipping")
        Assert.Equal(1, all.Count)
        Assert.Equal("2 Oak Ave", Trim(all(0).line1))
    End Sub

    <Fact>
    Public Sub ANewStoresFirstItemIsNumberedAboveTheSpecialLinesAndSellsFromStockWhileAddressesAndCustomerStartAtOne()
        ' The three tables are copied aside and emptied so the code sees a new store. Finally puts
        ' the rows back and drops the copies, so later tests still find the seed data even when an
        ' assertion fails.
        Dim tables = {"Invt1", "Shipping", "Names"}
        For Each t In tables
            TestEnvironment.Execute("CREATE TABLE Kept" & t & " AS SELECT * FROM " & t & "; DELETE FROM " & t)
        Next
        Try
            Dim first As New Model.Domain.Item With {.ItemID = "FIRST-1", .SL = "9900001.0", .Description = "First item", .ListPrice = 2D, .QuanOH = 8, .TaxCode = "A"c, .DeptCode = "001.000.001"}
            first.Save()
            ' In the emptied Invt1, the first saved item must get InvUID 11.
            Assert.Equal(11, New Model.Domain.Item("FIRST-1").InvUID)
            Model.Domain.Sale.ResetSale()
            Model.Domain.Sale.AddItem("FIRST-1")
            Model.Domain.Sale.CurrentSale.AddCash(5)
            Model.Domain.Sale.CurrentSale.Save(False)
            ' Selling one of the 8 on hand leaves 7, which shows the sale draws from stock.
            Assert.Equal(7, DBInventory.Load(11).QuantityOnHand)

            Dim c As New Model.Domain.Customer With {.FirstName = "Fay", .LastName = "First"}
            c.SaveNew()
            ' With Names empty, the first new customer must get ARCode "1".
            Assert.Equal("1", Trim(c.ARCode))
            For Each line In {"48 Mill Lane", "PO Box 12"}
                Call New Model.Domain.Address With {.ARCode = c.ARCode, .FullName = "Fay First", .Line1 = line, .Line2 = "", .Line3 = "", .Line4 = ""}.Save()
            Next
            Dim kept As List(Of Model.Domain.Address) = Model.Domain.Address.LoadList(c.ARCode)
            ' The lines are sorted because only which addresses come back is checked, not
            ' LoadList's order.
            Assert.Equal({"48 Mill Lane", "PO Box 12"}, kept.Select(Function(a) Trim(a.Line1)).OrderBy(Function(l) l))
        Finally
            For Each t In tables
                TestEnvironment.Execute("DELETE FROM " & t & "; INSERT INTO " & t & " SELECT * FROM Kept" & t & "; DROP TABLE Kept" & t)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub ABadStatementIsReportedThroughTheCallersIError()
        ' The list is cleared first so messages left by earlier tests cannot satisfy the check.
        TestEnvironment.Errors.Shown.Clear()
        ' A condition on a column that does not exist makes the query fail. Load must return
        ' Nothing and pass the error, with its exception type and text, to the error sink as a
        ' "Critical:" message.
        Dim result = DBTable.Load(New List(Of DBCondition) From {New DBCondition("NoSuchColumn", "=", "x", "Where")}, New DBShipping, "Shipping")
        Assert.Null(result)
        Assert.Contains(TestEnvironment.Errors.Shown, Function(s) s.StartsWith("Critical:") AndAlso s.Contains("OleDbException") AndAlso s.Contains("NoSuchColumn"))
    End Sub
End Class
