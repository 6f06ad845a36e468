Imports Xunit
Imports CAP
Imports CAP.Model.Domain

''' <summary>
''' Looking items up and pricing them: the store looks an entry up by item ID, SL, then barcode
''' (OrderOfLookup 'I'); item notes; promotions, quantity and mix-and-match prices, and price levels
''' for a customer that has one.
''' </summary>
Public Class ItemTests
    Public Sub New()
        TestEnvironment.Ready()
        SellData.Ready()
    End Sub

    <Fact>
    Public Sub AnItemIsFoundByItsIdSlBarcodeAndRecordNumber()
        Assert.Equal("Hammer", New Item("SELL-A").Description)
        Assert.Equal("Nails", New Item("9100002.0").Description)
        Assert.Equal("Nails", New Item("0091000020").Description)
        Assert.Equal("9100001.0", New Item(81001).SL)
        Assert.Equal(81002, Item.GetItemViaSL("9100002.0").InvUID)
        Assert.Equal("Okra", New Item("SELL-O'K").Description)
        Assert.Equal("Item Not Found", New Item("SELL-NONE").Description)
        Assert.Null(Item.GetItemViaSL("9199999.9"))
        Assert.True(New Item("SELL-Q").Notes)
        Assert.Equal("Sold by the each", Notes.LoadItemNotes(DBInventory.Load(81006)).Text)
    End Sub

    <Fact>
    Public Sub SaveWritesAnItemBack()
        Dim it As New Item(81005)
        it.ListPrice = 1.25D
        it.Save()
        Assert.Equal(1.25D, New Item(81005).ListPrice)
        Assert.Equal("SELL-O'K", Trim(New Item(81005).ItemID))
    End Sub

    <Fact>
    Public Sub APromotionHoldsWithOrWithoutACustomerThatHasNoPriceLevel()
        Assert.Equal(18D, New PromoPrices(20, "91000030", "PRM.000.001", Now).BestPrice)
        Assert.Single(PromoPriceDetail.LoadList(81003))
        ' SELL-C's second price, 19, is worse than the promotion and leaves it.
        Sale.ResetSale()
        Assert.Equal(18D, Sale.AddItem("SELL-C").SubTotal)
        Assert.Equal(18D, Sale.SetCustomerForSale("SELLNP").SubTotal)
        Sale.ResetSale()
    End Sub

    <Fact>
    Public Sub QuantityAndMixAndMatchPricesStartAtTheirLevels()
        Sale.ResetSale()
        Assert.Equal(4D, Sale.AddItem("SELL-Q", 2).SubTotal)
        Assert.Equal(4.5D, Sale.AddItem("SELL-Q").SubTotal)
        Sale.ResetSale()
        Assert.Equal(10D, Sale.AddItem("SELL-M1").SubTotal)
        Assert.Equal(15D, Sale.AddItem("SELL-M2").SubTotal)
        Sale.ResetSale()

        ' Two for 8.00 before tax: each of two lines is brought to 4.32 with its 8% tax.
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode, RecordNum) VALUES ('91000090', 'SELL-K', 'Brush', 5, 'A', 'SEL.000.001', 81009), ('91000100', 'SELL-F', 'Rag', 5, 'A', 'SEL.000.001', 81010);" &
            "INSERT INTO QPrice (SL, Qty, Price, QPType, InvUID) VALUES ('91000090', 2, 8, 'C', 81009), ('91000100', 2, 5, 'F', 81010)")
        Dim brushes As New List(Of LineItem) From {New LineItem("SELL-K"), New LineItem("SELL-K")}
        Assert.Equal({0.68D, 0.68D}, New QtyPrice(brushes).BestPrice("81009").Select(Function(l) l.DiscountAmount))
        ' One free for every whole two of seven.
        Dim rags As New LineItem("SELL-F") With {.Qty = 7, .LineNum = 0}
        Call New QtyPrice(New List(Of LineItem) From {rags}).BestPrice("81010")
        Assert.Equal(3D, Sale.CurrentSale.getModelLineItems.Single().Qty)
        Assert.Equal(4D, rags.Qty)
        Sale.ResetSale()

        ' Two for 8.00 as a bundle: a line already at 3.00 is left out, and the other four units make two bundles.
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode, RecordNum) VALUES ('91000110', 'SELL-U', 'Sponge', 5, 'A', 'SEL.000.001', 81011);" &
            "INSERT INTO QPrice (SL, Qty, Price, QPType, InvUID) VALUES ('91000110', 2, 8, 'A', 81011)")
        Dim sponges As New List(Of LineItem) From {New LineItem("SELL-U") With {.SalePrice = 3D}, New LineItem("SELL-U") With {.Qty = 3}, New LineItem("SELL-U")}
        Assert.Equal({1D, 4D}, New QtyPrice(sponges).BestPrice("81011").Select(Function(l) l.Qty))
    End Sub

    <Fact>
    Public Sub ACustomerWithAPriceLevelRepricesEveryItemLine()
        Sale.ResetSale()
        Sale.AddItem("SELL-A")
        Sale.AddItem("SELL-B")
        Dim dept As New LineItem("SEL.000.001", 7.5D, 3D, "Hardware", "A"c)
        Dim s = Sale.SetCustomerForSale("SELLPL")
        Assert.Equal({9D, 4.5D, 7.5D}, s.getModelLineItems.Select(Function(l) l.SalePrice))
        Assert.Equal(21D, s.SubTotal)
        Sale.ResetSale()
    End Sub
End Class
