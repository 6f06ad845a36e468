Imports CAP.Configuration

Namespace Model.Domain
''' <summary>
''' Records the exceptions made on sale lines (sale discounts, tax overrides, returns, voids, cash
''' drops) on the line's SaleException and writes them to SaleExceptions through DBSaleExceptions.
''' Those on the sale being rung up wait for FinalizeExceptions, which Sale.Save calls once the
''' sale has its invoice; voids and cash drops come after their sale is saved and are written at once.
''' </summary>
Public Class Exceptions
    Private Shared lstPending As New List(Of KeyValuePair(Of LineItem, DBSaleExceptions))

    Public Shared Sub SaleDisc(ByVal pLine As LineItem)
        Record(pLine, "SD")
    End Sub

    Public Shared Sub TaxOveride(ByVal pLine As LineItem)
        Record(pLine, "TO")
    End Sub

    Public Shared Sub ReturnEX(ByVal pLine As LineItem)
        Record(pLine, "RT")
    End Sub

    Public Shared Sub Void(ByVal pLine As LineItem)
        Write(pLine, Record(pLine, "VD"))
    End Sub

    Public Shared Sub CashDrop(ByVal pLine As LineItem)
        Write(pLine, Record(pLine, "CD"))
    End Sub

    ''' <summary>
    ''' Writes the waiting exceptions of the current sale's lines; those of lines no longer in it
    ''' (a cancelled sale, a voided line) are dropped.
    ''' </summary>
    Public Shared Sub FinalizeExceptions()
        For Each pending In lstPending.ToArray()
            If InCurrentSale(pending.Key) Then Write(pending.Key, pending.Value)
        Next
        lstPending.Clear()
    End Sub

    Private Shared Function Record(ByVal pLine As LineItem, ByVal psExCode As String) As DBSaleExceptions
        pLine.SaleException = New DBSaleExceptions With {
            .ExCode = psExCode,
            .SaleDate = Now.ToString("yyyyMMdd"),
            .SaleTime = CInt(Now.ToString("HHmm")),
            .sCode = SalesCode.CurrentUser.bs,
            .Store = Val(Common.Instance.StoreNumber),
            .Station = DatabaseSettings.GetDatabaseSetting.Station}
        lstPending.Add(New KeyValuePair(Of LineItem, DBSaleExceptions)(pLine, pLine.SaleException))
        Return pLine.SaleException
    End Function

    Private Shared Sub Write(ByVal pLine As LineItem, ByVal pException As DBSaleExceptions)
        lstPending.RemoveAll(Function(p) p.Value Is pException)
        With pException
            If InCurrentSale(pLine) Then .Invoice = Sale.CurrentSale.Invoice
            .item = pLine.SL
            .Qty = pLine.Qty
            .NetPrice = pLine.ListPrice
            .SoldPrice = pLine.SalePrice
            .DiscAmount = pLine.DiscountAmount
            .DiscPC = pLine.DiscountPercent
            .PriceChange = pLine.ListPrice - pLine.SalePrice
            .Description = pLine.Description
            .SimpleSave()
        End With
    End Sub

    Private Shared Function InCurrentSale(ByVal pLine As LineItem) As Boolean
        Return Sale.CurrentSale.getModelLineItems.Exists(Function(l) l Is pLine)
    End Function
End Class
End Namespace
