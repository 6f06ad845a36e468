Imports System.IO
Imports Xunit
Imports CAP
Imports CAP.Model.Domain
Imports ROAList = CAP.PresentationModel.InvoiceForROA

Public Class CustomerTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    <Fact>
    Public Sub NewCustomerIsSavedAndLoadedBackWithItsAddressAndCard()
        ' The AIDEF definition has to exist before SaveNew. The card step below finds the
        ' customer's additional-information entry with DefinitionID 71 through Single, which
        ' throws unless exactly one such entry is there.
        TestEnvironment.Execute("INSERT INTO AIDEF (DefinitionID, Description) VALUES (71, 'Card Number')")
        Dim c As New Customer With {.FirstName = "Cal", .LastName = "Cooper", .Business = "Cooper Co", .Street = "12 Elm St",
                                    .City = "Springfield", .State = "IL", .Zip = "62701", .FreqBuyer = "Y", .Limit = 500D}
        ' SaveNew also appends a tab-separated line with the new ARCode and last name to
        ' NamesAdded.txt in the data folder, and the next assertion reads that line back.
        c.SaveNew("walk-in")
        Assert.Contains(vbTab & c.ARCode & vbTab & "Cooper" & vbTab, File.ReadAllText(Path.Combine(TestEnvironment.DataPath, "NamesAdded.txt")))
        Dim ship As New Address With {.ARCode = c.ARCode, .FullName = "Cal Cooper", .Line1 = "9 Dock Rd", .Line2 = "Shelbyville, IL", .Line3 = "", .Line4 = ""}
        ' AddressInDB must be False before Save and True after it, so it reports whether this
        ' address row is stored.
        Assert.False(ship.AddressInDB())
        ship.Save()
        Assert.True(ship.AddressInDB())
        ' The card is sealed with the customer's ARCode, last name and business, and the same
        ' three values from the loaded record decrypt it below.
        c.AdditionalInformation.Single(Function(i) i.DefinitionID = 71).Info = DBCustomerAdditionalInfo.EncryptCard("4111111111111111", c.ARCode, c.LastName, c.Business)
        c.Save()
        Call New Notes(c.ARCode, "Pays by card", "N"c).Save()

        Dim back As Customer = Customer.Load(c.ARCode)
        ' The loaded customer's addresses list the customer's own street first and then the
        ' ship-to row, and the fields are trimmed before they are compared.
        Assert.Equal({"12 Elm St", "9 Dock Rd"}, back.Address.Select(Function(a) Trim(a.Line1)))
        Dim card As String = back.AdditionalInformation.Single(Function(i) i.DefinitionID = 71).Info
        Assert.DoesNotContain("4111", card)
        Assert.Equal("4111111111111111", DBCustomerAdditionalInfo.DecryptCard(card, back.ARCode, back.LastName, back.Business))
        ' FreqBuyer "Y" on save must come back as a non-null FrequentBuyerO.
        Assert.NotNull(back.FrequentBuyerO)
        Assert.Equal(500D, back.Limit)
        Assert.Equal("Pays by card", Trim(Notes.LoadCustomerNotes(c.ARCode).Text))
        ' Loading by the numeric CustomerID must reach the same record as loading by ARCode.
        Assert.Equal(c.ARCode, Customer.Load(c.CustomerID).ARCode)
    End Sub

    <Fact>
    Public Sub ADeletedCustomerIsNotLoaded()
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, DeleteFLAG) VALUES (801, 'CU801', 'Gone', 'D')")
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, DeleteFLAG) VALUES (802, 'CU802', 'Here', '')")
        ' Load does not return a record flagged 'D'; the result is a customer whose ARCode reads
        ' "Empty" rather than Nothing.
        Assert.Equal("Empty", Customer.Load("CU801").ARCode)
        Dim active = Customer.LoadAllActive().Select(Function(x) Trim(x.ARCode)).ToList()
        Assert.DoesNotContain("CU801", active)
        Assert.Contains("CU802", active)
    End Sub

    <Fact>
    Public Sub PaymentOnAccountLowersTheBalanceAndClosesTheInvoice()
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, BALANCE) VALUES (900, 'CU900', 'Dunn', 0)")
        Sale.ResetSale()
        Sale.SetCustomerForSale("CU900")
        ' Constructing the line and the on-account tender attaches them to Sale.CurrentSale, so
        ' the save charges 50.00 to CU900 and opens one invoice for it.
        Dim goods As New LineItem("01", 50D, 0D, "General", "0"c)
        Dim charge As New OnAccount(50D, "CU900")
        Sale.CurrentSale.Save(False)
        Assert.Equal(50D, Customer.Load("CU900").Balance)
        Dim open = ROAList.getList("CU900")
        Assert.Equal(50D, open.Single().AmountDue)

        ' A 20.00 partial payment on 50.00 leaves 30.00 on both the balance and the invoice, and
        ' the tracking row points at that invoice with PaidInFull 'N'.
        Pay(open(0), 20D, False)
        Assert.Equal(30D, Customer.Load("CU900").Balance)
        Assert.Equal(30D, ROAList.getList("CU900").Single().AmountDue)
        Dim track As DBTrackInv = DBTrackInv.LoadList("CU900").Single()
        Assert.Equal(open(0).Invoice, Trim(track.ApplyTo))
        Assert.Equal("N"c, track.PaidInFull)

        Pay(open(0), 10D, False)
        Assert.Equal(20D, ROAList.getList("CU900").Single().AmountDue)
        ' After 20 + 10, 20.00 remains; paying it with inFull True brings the balance to 0 and
        ' removes the invoice from the open list.
        Pay(open(0), 20D, True)
        Assert.Equal(0D, Customer.Load("CU900").Balance)
        Assert.Empty(ROAList.getList("CU900"))
    End Sub

    ''' <summary>
    ''' Each payment is a sale of its own: an on-account payment item, the invoice it applies to and
    ''' a check for the same amount, all set on the current sale before Save.
    ''' </summary>
    Private Shared Sub Pay(invoice As ROAList, amount As Decimal, inFull As Boolean)
        Sale.ResetSale()
        Sale.SetCustomerForSale("CU900")
        OnAccountItem.AddToSale(amount, "payment")
        ' The same ROAList entry from the first query is reused on every call, and AmountApplied
        ' is the amount taken off that invoice.
        Sale.CurrentSale.sROAInvoice = New List(Of ROAInvoice) From {New ROAInvoice(invoice) With {.AmountApplied = amount, .PaidInFull = inFull}}
        Dim check As New Check(amount, "101")
        Sale.CurrentSale.Save(False)
    End Sub
End Class
