Imports Xunit
Imports CAP.Configuration

Public Class DatabaseTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub CommonAndTendersLoadFromTheRowsWritten()
        Assert.Equal("1", Trim(Common.Instance.StoreNumber))
        Assert.Equal("Cash", Trim(TenderType.Instance(1).ToString()))
    End Sub
End Class
