Imports Xunit
Imports CAP.Model.Domain

''' <summary>
''' Quote and invoice PDFs of the current sale, read back with pdftotext (poppler-utils). Rows
''' written here use keys starting "PD".
''' </summary>
Public Class PdfTests
    ''' <summary>
    ''' Cancel drops any current sale a previous test left, so only this test's lines reach the
    ''' PDFs.
    ''' </summary>
    Public Sub New()
        TestEnvironment.Ready()
        Sale.Cancel()
    End Sub

    Private Shared Function PdfText(ByVal file As String) As String
        ' Given "-" as its output, pdftotext writes to standard output. -layout keeps columns in
        ' line so the regexes can match a row's fields in order, and backslashes become forward
        ' slashes for the host's paths.
        Dim run As New ProcessStartInfo("pdftotext", "-layout """ & file.Replace("\"c, "/"c) & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(run)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub AQuoteAndAnInvoiceOfASavedSaleShowTheStoreCustomerLinesAndTotals()
        TestEnvironment.Execute("INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('PD1.000.001', 'Pdf', 'A')")
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode) VALUES ('    PDA', 'PDA', 'Blue widget', 12.5, 'A', 'PD1.000.001'), ('    PDB', 'PDB', 'Red gadget', 7.5, 'A', 'PD1.000.001')")
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, FIRSTNAME, LASTNAME) VALUES (9201, 'PDCUST', 'Paula', 'Dean')")
        Sale.SetCustomerForSale("PDCUST")
        Sale.AddItem("PDA")
        Dim current As Sale = Sale.AddItem("PDB")
        ' Paying exactly the total lets Save finish with no change due.
        current.AddCash(current.Total)
        current.Save(False)
        ' The PDF creators take only a file name, so the saved sale is made current again for them
        ' to draw. PDFCreator.Filename then holds the path of the file just written.
        Sale.MakeCurrent(Sale.PreviousSale)

        PDFCreator.CreateQuotePDF("PDQ" & current.Invoice)
        Dim quote As String = PdfText(PDFCreator.Filename)
        PDFCreator.CreateInvoicePDF("PDI" & current.Invoice)
        Dim invoice As String = PdfText(PDFCreator.Filename)
        Sale.Cancel()

        Assert.Contains("QUOTE", quote)
        Assert.Contains("INVOICE", invoice)
        Assert.DoesNotContain("QUOTE", invoice)
        For Each page In {quote, invoice}
            Assert.Contains("Test Store", page)
            Assert.Contains("Paula Dean", page)
            ' Worked totals: 12.50 + 7.50 = 20.00, tax A at 8% adds 1.60, and the total is 21.60.
            ' \S* lets the item key carry a suffix.
            Assert.Matches("PDA\S* +Blue widget +\$12\.50 +\$12\.50", page)
            Assert.Matches("PDB\S* +Red gadget +\$7\.50 +\$7\.50", page)
            Assert.Matches("Subtotal +\$20\.00", page)
            Assert.Matches("Tax 8 +\$1\.60", page)
            Assert.Matches("Total +\$21\.60", page)
        Next
    End Sub

    <Fact>
    Public Sub AnInvoiceDrawsOnlyTheChosenSavingsLine()
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode) VALUES ('    PDS', 'PDS', 'Green widget', 20, 'A', 'PD1.000.001')")
        Dim printer = CAP.Configuration.StationSettings.getInstance().Printer
        ' Discount message style 2 is set in the shared printer settings by reflection. The old
        ' value is put back in Finally, so other tests keep the shipped style.
        Dim message As Reflection.FieldInfo = printer.GetType().GetField("pDiscountMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim style As Object = message.GetValue(printer)
        message.SetValue(printer, "2"c)
        Try
            Sale.AddItem("PDS")
            Sale.CurrentSale.HoldReference = "PDQ9"
            Sale.DiscountSaleByPercent(10)
            PDFCreator.CreateInvoicePDF("PDSAVED")
        Finally
            message.SetValue(printer, style)
        End Try
        Dim invoice As String = PdfText(PDFCreator.Filename)
        Sale.Cancel()

        ' Style 2 draws the saving as a percent, with or without decimals, and not as a dollar
        ' amount.
        Assert.Matches("You saved 10(\.0+)?%", invoice)
        Assert.DoesNotContain("You saved $", invoice)
    End Sub

    <Fact>
    Public Sub AnInvoiceTooLongForOnePageKeepsEveryLineOnInvoicePages()
        TestEnvironment.Execute("INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('PD1.000.002', 'Pdf', 'A')")
        ' Enumerable.Range(10, 15) gives 10 to 24, the same fifteen keys the loop below rings up
        ' at 1.00 each.
        TestEnvironment.Execute("INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode) VALUES " &
                                String.Join(", ", Enumerable.Range(10, 15).Select(Function(i) $"('   PDL{i}', 'PDL{i}', 'Part {i}', 1, 'A', 'PD1.000.002')")))
        For i = 10 To 24
            Sale.AddItem("PDL" & i)
        Next

        PDFCreator.CreateInvoicePDF("PDLONG")
        ' pdftotext ends each page with a form feed, so splitting on character 12 gives one string
        ' per page plus an empty tail, which the filter drops.
        Dim pages As String() = PdfText(PDFCreator.Filename).Split(ChrW(12)).Where(Function(p) p.Trim() <> "").ToArray()
        Sale.Cancel()

        ' Fifteen lines take two pages, and every page must carry the INVOICE heading, not only
        ' the first.
        Assert.Equal(2, pages.Length)
        Assert.All(pages, Sub(p) Assert.Contains("INVOICE", p))
        For i = 10 To 24
            ' The pages are joined, so a line counts on whichever page it fell.
            Assert.Contains("Part " & i, String.Concat(pages))
        Next
    End Sub
End Class
