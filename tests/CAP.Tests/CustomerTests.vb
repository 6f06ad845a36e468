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
        TestEnvironment.Execute("INSERT INTO AIDEF (DefinitionID, Description) VALUES (71, 'Card Number')")
        Dim c As New Customer With {.FirstName = "Cal", .LastName = "Cooper", .Business = "Cooper Co", .Street = "12 Elm St",
                                    .City = "Springfield", .State = "IL", .Zip = "62701", .FreqBuyer = "Y"}
        c.SaveNew("walk-in")
        Assert.Contains(vbTab & c.ARCode & vbTab & "Cooper" & vbTab, File.ReadAllText(Path.Combine(TestEnvironment.DataPath, "NamesAdded.txt")))
        Dim ship As New Address With {.ARCode = c.ARCode, .FullName = "Cal Cooper", .Line1 = "9 Dock Rd", .Line2 = "Shelbyville, IL", .Line3 = "", .Line4 = ""}
        Assert.False(ship.AddressInDB())
        ship.Save()
        Assert.True(ship.AddressInDB())
        c.AdditionalInformation.Single(Function(i) i.DefinitionID = 71).Info = DBCustomerAdditionalInfo.EncryptCard("4111111111111111", c.ARCode, c.LastName, c.Business)
        c.Save()
        Call New Notes(c.ARCode, "Pays by card", "N"c).Save()

        Dim back As Customer = Customer.Load(c.ARCode)
        Assert.Equal({"12 Elm St", "9 Dock Rd"}, back.Address.Select(Function(a) Trim(a.Line1)))
        Dim card As String = back.AdditionalInformation.Single(Function(i) i.DefinitionID = 71).Info
        Assert.DoesNotContain("4111", card)
        Assert.Equal("4111111111111111", DBCustomerAdditionalInfo.DecryptCard(card, back.ARCode, back.LastName, back.Business))
        Assert.NotNull(back.FrequentBuyerO)
        Assert.Equal("Pays by card", Trim(Notes.LoadCustomerNotes(c.ARCode).Text))
        Assert.Equal(c.ARCode, Customer.Load(c.CustomerID).ARCode)
    End Sub

    <Fact>
    Public Sub ADeletedCustomerIsNotLoaded()
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, DeleteFLAG) VALUES (801, 'CU801', 'Gone', 'D')")
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME, DeleteFLAG) VALUES (802, 'CU802', 'Here', '')")
        Assert.Equal("Empty", Customer.Load("CU801").ARCode)
        Dim active = Customer.LoadAllActive().Select(Function(x) Trim(x.ARCode)).ToList()
        Assert.DoesNotContain("CU801", active)
        Assert.Contains("CU802", active)
    End Sub
End Class
