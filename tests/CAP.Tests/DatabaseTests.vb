Imports Xunit
Imports CAP
Imports CAP.Configuration

Public Class DatabaseTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub CommonAndTendersLoadFromTheRowsWritten()
        Assert.Equal("1", Trim(Common.Instance.StoreNumber))
        Assert.Equal("CASH", TenderType.Instance(1))
        Assert.Equal(3, DBTenderTypes.LoadList(New List(Of DBCondition)).Count)
    End Sub

    <Fact>
    Public Sub SaveInsertsThenUpdatesTheSameRow()
        Dim ship As New DBShipping With {.ARCode = "SHIP1", .NameShipTo = "Jo O'Neil", .line1 = "1 Elm St", .Flag = "Y"c}
        ship.Save()
        Dim loaded As DBShipping = DBShipping.Load("ship1")
        Assert.Equal("Jo O'Neil", Trim(loaded.NameShipTo))
        loaded.line1 = "2 Oak Ave"
        loaded.Save()
        Dim all = DBTable.LoadList(New List(Of DBCondition) From {New DBCondition("ARCode", "=", "SHIP1", "Where")}, New DBShipping, "Shipping")
        Assert.Equal(1, all.Count)
        Assert.Equal("2 Oak Ave", Trim(all(0).line1))
    End Sub

    <Fact>
    Public Sub ABadStatementIsReportedThroughTheCallersIError()
        TestEnvironment.Errors.Shown.Clear()
        Dim result = DBTable.Load(New List(Of DBCondition) From {New DBCondition("NoSuchColumn", "=", "x", "Where")}, New DBShipping, "Shipping")
        Assert.Null(result)
        Assert.Contains(TestEnvironment.Errors.Shown, Function(s) s.StartsWith("Critical:") AndAlso s.Contains("OleDbException") AndAlso s.Contains("NoSuchColumn"))
    End Sub
End Class
