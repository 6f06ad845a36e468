Imports Xunit
Imports CAP
Imports CAP.Model.Domain
Imports CAP.PresentationModel.Hold

Public Class LayawayTests
    Implements IDisposable

    ''' <summary>
    ''' This uses the same seed rows and login as the hold tests, and Dispose clears the sale and
    ''' logs out.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Ready()
        Park.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Park.Done()
    End Sub

    ''' <summary>Takes the payment the current sale asks for in cash and saves it, as the till does.</summary>
    Private Shared Sub PayAtTill()
        Dim s = Sale.CurrentSale
        s.AddCash(s.AmountOwed)
        s.Save(False)
    End Sub

    <Fact>
    Public Sub ALayawayNeedsACustomer()
        Park.NewSale(Nothing)
        ' Without a customer on the sale, the load reports Customer_Not_Selected.
        Assert.Equal(LayawayLoadResult.Customer_Not_Selected, New LayawayLoad().result)
    End Sub

    <Fact>
    Public Sub ALayawayIsStartedListedPaidOffAndFinalizedIntoASale()
        Park.NewSale("PK1")
        Dim load As New LayawayLoad()
        Assert.Equal(LayawayLoadResult.Success, load.result)
        ' A 10.00 deposit on the 21.60 sale, which PayAtTill collects.
        Dim lay As New Layaway(load.Reference, 10D)
        PayAtTill()

        Dim active = LayawayLine.GetActiveLayaways().Single(Function(l) l.Reference = lay.Reference).GetLayaway()
        Assert.Equal(10D, active.AmountPaid)
        ' 21.60 − 10.00 leaves 11.60 still due.
        Assert.Equal(11.6D, active.AmountDue)
        active.LayawayLoadToSale()
        Assert.Equal(2, Sale.CurrentSale.getModelLineItems.Count)
        Assert.Equal(lay.Reference, Sale.CurrentSale.HoldReference)
        ' Asking to pay 50.00 puts only the 11.60 still due on the sale.
        active.SetupPayment(50D)
        Assert.Equal(11.6D, Sale.CurrentSale.Total)
        PayAtTill()

        Dim paid As New Layaway(lay.Reference)
        Assert.Equal(0D, paid.AmountDue)
        ' Once nothing is due, finalizing succeeds and removes the layaway from the active list.
        ' It also writes a "ROAL" sale row carrying the 20.00 of goods before tax.
        Assert.True(paid.LayawayFinalize())
        Assert.DoesNotContain(Layaway.GetActiveList(), Function(l) l.Reference = lay.Reference)
        Dim goods = DBSale.LoadList(New List(Of DBCondition) From {New DBCondition("Reference", "=", lay.Reference, "Where"), New DBCondition("Description", "=", "ROAL", "And")})
        Assert.Contains(goods, Function(g) g.SubTotal = 20D)
    End Sub

    <Fact>
    Public Sub ALayawayIsCancelledWithARefundOfWhatWasPaid()
        Park.NewSale("PK2")
        Dim lay As New Layaway(New LayawayLoad().Reference, 10.8D)
        PayAtTill()
        ' Half of the 21.60 is paid, so the payment equals what is still due.
        Assert.Equal(10.8D, LayawayLine.GetActiveLayaways().Single(Function(l) l.Reference = lay.Reference).GetLayaway().AmountPaid)
        Assert.True(New Layaway(lay.Reference).Cancel())
        ' Cancelling puts a refund of the 10.80 paid, less the configured cancel fee, on the
        ' current sale as a negative total.
        Assert.Equal(-(10.8D - Configuration.LayawayConfiguration.Instance.CancelFee), Sale.CurrentSale.Total)
        Assert.DoesNotContain(Layaway.GetActiveList(), Function(l) l.Reference = lay.Reference)
    End Sub
End Class
