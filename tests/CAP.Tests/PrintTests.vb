Imports System.IO
Imports System.Reflection
Imports Xunit
Imports CAP.Model.Domain
Imports CAP.PresentationModel.Interfaces

''' <summary>
''' Receipts, lists and reports through PrinterFunctions to the printer in registry slot PRINTER0:
''' a Windows printer (the system's default printer: CUPS with cups-pdf, read back with pdftotext)
''' or an OPOS printer (the POS for .NET stand-in, read back from its journal). PrinterContainer is
''' built from the registry once per process, so each test writes the slot as the program's setup
''' does and clears the built container; Dispose leaves no printer configured.
''' </summary>
Public Class PrintTests
    Implements IDisposable

    ''' <summary>
    ''' Folder where cups-pdf leaves each printed job as a PDF. CUPS_PDF_OUT overrides the default
    ''' path.
    ''' </summary>
    Private Shared ReadOnly PdfFolder As String = If(Environment.GetEnvironmentVariable("CUPS_PDF_OUT"), "/var/spool/cups-pdf/out")
    ''' <summary>
    ''' File the OPOS printer writes its journal to. The constructor names it to the printer through
    ''' POSPRINTER_JOURNAL.
    ''' </summary>
    Private Shared ReadOnly Journal As String = Path.Combine(TestEnvironment.Root, "pos-journal.txt")
    ''' <summary>
    ''' xUnit builds this class anew for each test, so this shared flag limits the inserts and the
    ''' clerk to one run per process.
    ''' </summary>
    Private Shared itemsWritten As Boolean

    Public Sub New()
        TestEnvironment.Ready()
        If Not itemsWritten Then
            ' The SalesHead1 row is added only when that table is empty.
            TestEnvironment.Execute("INSERT INTO Departments (DeptCode, Department, TaxCode) VALUES ('PR1.000.001', 'Print test', 'A');" &
                "INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode, LocBack, RecordNum) VALUES ('   77011', 'PR1', 'Blue teapot', 12.5, 'A', 'PR1.000.001', 'B7', 77011);" &
                "INSERT INTO Invt1 (SL, ItemID, Description, Price, TaxCode, DeptCode, LocBack, RecordNum) VALUES ('   77012', 'PR2', 'Green mug', 4, 'A', 'PR1.000.001', 'C3', 77012);" &
                "INSERT INTO SalesHead1 (SaleID, Invoice, SaleDate) SELECT 0, '0000000', '20000101' WHERE NOT EXISTS (SELECT 1 FROM SalesHead1);")
            ' A clerk whose fifty permission flags are all Y, logged in before every test.
            Dim clerk As New CAP.DBSalesCode With {.SalesCode = "PR", .Store = 1, .ShortCut = "PR", .FullName = "Pat Rint", .Password = "4321", .Permission = New String("Y"c, 50)}
            clerk.Save()
            itemsWritten = True
        End If
        SalesCode.LoginUser("PR", "4321")
        ' PRReceipt is named as the OPOS device on offer. A name not listed, as NoSuchPrinter
        ' below, leaves the printer off. The journal is deleted so JournalJobs reads only this
        ' test's jobs.
        Environment.SetEnvironmentVariable("POSPRINTER_DEVICES", "PRReceipt")
        Environment.SetEnvironmentVariable("POSPRINTER_JOURNAL", Journal)
        File.Delete(Journal)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clearing the slot and the built container leaves no printer for later tests. The sale is
        ' reset and the clerk logged out for the same reason.
        UsePrinter("", "")
        Sale.ResetSale()
        SalesCode.Logout()
    End Sub

    ''' <summary>Writes slot PRINTER0; the next print builds the container from it.</summary>
    Private Shared Sub UsePrinter(name As String, type As String)
        SaveSetting("CAP Settings", "PRINTER0", "PrinterName", name)
        SaveSetting("CAP Settings", "PRINTER0", "PrinterType", type)
        ' Nulling the private shared mPrinterContainer by reflection makes the next
        ' PrinterContainer.Instance build again from the slot just written. Without this, the
        ' first printer built would stay for the whole process.
        GetType(PrinterContainer).GetField("mPrinterContainer", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>The two items on a fresh current sale.</summary>
    Private Shared Function TwoItemSale() As Sale
        ' The sale is reset first so no earlier lines join these two. The totals are 12.50 + 4.00
        ' = 16.50, plus 8% tax of 1.32, giving 17.82.
        Sale.ResetSale()
        Sale.AddItem("PR1")
        Return Sale.AddItem("PR2")
    End Function

    ''' <summary>A two-item sale paid with 20.00 cash and saved, which prints its receipt.</summary>
    Private Shared Function SaveTwoItemSale() As String
        Dim current As Sale = TwoItemSale()
        ' 20.00 cash over the 17.82 total leaves 2.18 change.
        current.AddCash(20D)
        current.Save()
        Return current.Invoice
    End Function

    ''' <summary>Runs a print job and returns the text of the PDF it gave: laid out as printed, or raw with every string drawn.</summary>
    Private Shared Function PrintedPdf(job As Action, Optional mode As String = "-layout") As String
        ' Files already in the folder are noted first, so only a PDF made by this job is read.
        Dim before As New HashSet(Of String)(Directory.GetFiles(PdfFolder))
        job()
        Dim deadline As Date = Now.AddSeconds(60)
        Do
            ' Polls every 300 ms for up to 60 seconds. A new PDF that pdftotext cannot read gives
            ' a non-zero exit and is tried again on the next pass.
            Threading.Thread.Sleep(300)
            For Each f In Directory.GetFiles(PdfFolder, "*.pdf")
                If Not before.Contains(f) Then
                    Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", mode & " """ & f & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                    Dim text As String = p.StandardOutput.ReadToEnd()
                    p.WaitForExit()
                    If p.ExitCode = 0 Then Return text
                End If
            Next
        Loop Until Now > deadline
        Throw New TimeoutException("no PDF in " & PdfFolder)
    End Function

    ''' <summary>The journal's print jobs, each the text of its lines from one Open to its cut.</summary>
    Private Shared Function JournalJobs() As List(Of String)
        ' Each job starts with this tab-separated TransactionPrint line. Splitting on it puts the
        ' text before the first job at index 0, which is removed, and leaves one entry per job in
        ' print order.
        Dim jobs = File.ReadAllText(Journal).Split({"TransactionPrint" & vbTab & "Receipt" & vbTab & "Transaction"}, StringSplitOptions.None).ToList()
        jobs.RemoveAt(0)
        Return jobs
    End Function

    Private Shared Function Money(value As Decimal) As String
        ' Uses the en-US currency form whatever the thread's culture, so 20 becomes $20.00 as the
        ' report lines are matched.
        Return value.ToString("C", Globalization.CultureInfo.CreateSpecificCulture("en-US"))
    End Function

    <Fact>
    Public Sub WindowsPrinterPrintsTheReceiptAndThenOnlyTheGiftReceipt()
        UsePrinter("PDF", "Win")
        Dim invoice As String = Nothing
        ' The invoice number is captured inside the job so the gift receipt can be checked against
        ' the same sale.
        Dim receipt As String = PrintedPdf(Sub() invoice = SaveTwoItemSale())
        Assert.Contains("Test Store", receipt)
        Assert.Contains("1 Main Street", receipt)
        ' The item key 77011 prints as 7701.1. Each row shows quantity, key, description, unit
        ' price and extended price.
        Assert.Matches("1\s+7701\.1\s+Blue teapot\s+\$12\.50\s+\$12\.50", receipt)
        Assert.Matches("1\s+7701\.2\s+Green mug\s+\$4\.00\s+\$4\.00", receipt)
        Assert.Matches("Subtotal\s+\$16\.50", receipt)
        Assert.Matches("Tax 8\s+\$1\.32", receipt)
        Assert.Matches("Total\s+\$17\.82", receipt)
        Assert.Matches("Cash\s+\$20\.00", receipt)

        Dim saved As Sale = Sale.Load(invoice)
        ' The saved sale is loaded back and made current before its gift receipt prints.
        Sale.MakeCurrent(saved)
        Dim gift As String = PrintedPdf(Sub() Assert.True(PrinterFunctions.PrintGiftRec(saved)))
        Assert.Contains(invoice, gift)
        Assert.Matches("Blue teapot\s+\$12\.50", gift)
        Assert.Contains("Green mug", gift)
        ' A gift receipt has no totals: with the receipt's page handler still attached they came back.
        Assert.DoesNotContain("Subtotal", gift)
        Assert.DoesNotContain("$20.00", gift)
    End Sub

    <Fact>
    Public Sub AWindowsLayawayReceiptPrintsItsTotalsOnceAfterTheLastItem()
        UsePrinter("PDF", "Win")
        Park.Start()
        Sale.ResetSale()
        ' Eleven laid-away items fill the first page and the twelfth goes on the second.
        For i = 1 To 12
            ' Each LineItem joins the current sale as it is built, at 1.00 apiece in department
            ' PRK.000.001.
            Dim row As New LineItem("PRK.000.001", 1D, 0D, "Row " & i, "A"c)
        Next
        Sale.CurrentSale.Customer = Customer.Load("PK1")
        Dim lay As New Layaway(New LayawayLoad().Reference, 10D)
        ' The receipt reads its unit prices back from text in the style sheet's currency, as a US till does.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        ' The thread culture is put back in Finally, since later tests on this thread would
        ' otherwise run as en-US.
        Try
            Dim receipt As String = PrintedPdf(Sub() PrinterContainer.Instance().Printer(0).PrintSaleLayaway(Sale.CurrentSale))
            ' Splitting the text on form feeds makes index 1 the second page, where the twelfth
            ' row must land.
            Assert.Contains("Row 12", receipt.Split(ControlChars.FormFeed)(1))
            ' Exactly one Layaway balance line shows the totals are drawn once, not on each page.
            Assert.Single(Text.RegularExpressions.Regex.Matches(receipt, "Layaway balance"))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub AWindowsQuoteDrawsOnlyTheChosenSavingsLine()
        UsePrinter("PDF", "Win")
        Dim printer = CAP.Configuration.StationSettings.getInstance().Printer
        Dim message As FieldInfo = printer.GetType().GetField("pDiscountMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim style As Object = message.GetValue(printer)
        ' Style 2 is set on the shared printer settings and put back in Finally, as in the PDF
        ' test of the same rule.
        message.SetValue(printer, "2"c)
        Try
            TwoItemSale()
            Sale.CurrentSale.HoldReference = "PRQ9"
            Sale.DiscountSaleByPercent(10)
            ' -raw output lists every string drawn, so a dollar savings line anywhere on the page
            ' would still be caught.
            Dim quote As String = PrintedPdf(Sub() PrinterFunctions.PrintQuote("PRQ9"), "-raw")
            Assert.Matches("You saved 10(\.0+)?%", quote)
            Assert.DoesNotContain("You saved $", quote)
        Finally
            message.SetValue(printer, style)
        End Try
    End Sub

    <Fact>
    Public Sub WindowsPrinterPrintsListsAndTheCashDrawerReport()
        UsePrinter("PDF", "Win")
        ' Waiting for the receipt PDF of this save first keeps it from being taken as the pick
        ' list's PDF. The function is passed as the job and its result is dropped.
        PrintedPdf(AddressOf SaveTwoItemSale)
        TwoItemSale()
        Dim pickList As String = PrintedPdf(Sub() PrinterFunctions.PrintPickList(Sale.CurrentSale))
        Assert.Contains("PICK LIST", pickList)
        ' The pick list row shows quantity, the full key 77011, description, the item's LocBack
        ' B7, then 1.
        Assert.Matches("1\s+77011\s+Blue teapot\s+B7\s+1", pickList)
        ' The quote is printed under reference PRQ1, which it shows in its Suspended as line.
        Dim quote As String = PrintedPdf(Sub() PrinterFunctions.PrintQuote("PRQ1"))
        Assert.Contains("QUOTE", quote)
        Assert.Contains("Suspended as: PRQ1", quote)
        Assert.Matches("Green mug\s+\$4\.00\s+\$4\.00", quote)
        Dim workOrder As String = PrintedPdf(Sub() PrinterFunctions.SaveWorkOrder())
        Assert.Contains("WORK ORDER", workOrder)
        ' The work order carries the same two-item sale, so its total is 17.82.
        Assert.Matches("Total\s+\$17\.82", workOrder)

        Dim drawer As CashDrawer = CashDrawer.GetCashDrawer()
        ' CashDrawerReport fills drawer.report, keyed by tender name. The printed report is
        ' checked against those values.
        drawer.CashDrawerReport(False, False, Now, Now)
        Dim report As String = PrintedPdf(Sub() PrinterFunctions.printCashDrawerReport(New DrawerView))
        Assert.Contains("CASH DRAWER REPORT", report)
        ' This holds at least the 20.00 cash of the sale saved above. Sales from earlier tests in
        ' the same database can add more.
        Assert.True(drawer.report("CASH") >= 20D)
        Assert.Matches(Text.RegularExpressions.Regex.Escape(Money(drawer.report("CASH"))) & "\s+CASH", report)
        ' The report's Total is the sum of every tender except ON ACCOUNT.
        Assert.Matches(Text.RegularExpressions.Regex.Escape(Money(drawer.report.Where(Function(t) t.Key <> "ON ACCOUNT").Sum(Function(t) t.Value))) & "\s+Total", report)
    End Sub

    <Fact>
    Public Sub OposPrinterJournalsTheReceiptACopyAndAGiftReceipt()
        UsePrinter("PRReceipt", "OPOS")
        ' The store email is set only around the save, so it shows on this receipt and not on
        ' later jobs or tests.
        CAP.Configuration.Common.Instance().Email = "shop@example.com"
        Dim saved As Sale = Sale.Load(SaveTwoItemSale())
        CAP.Configuration.Common.Instance().Email = Nothing
        PrinterContainer.Instance().Printer(0).PrintSaleOnAccountCopy(saved, True)
        Assert.True(PrinterFunctions.PrintGiftRec(saved))

        Dim jobs As List(Of String) = JournalJobs()
        ' Three jobs: the receipt from the save, the on-account copy, then the gift receipt.
        Assert.Equal(3, jobs.Count)
        Dim receipt As String = jobs(0)
        Assert.Contains("Test Store", receipt)
        Assert.Contains("Springfield IL 62701", receipt)
        Assert.Contains("shop@example.com", receipt)
        ' OPOS rows put the unit price after @, unlike the Windows layout.
        Assert.Matches("1\s+7701\.1\s+@\$12\.50\s+\$12\.50", receipt)
        Assert.Contains("Blue teapot", receipt)
        Assert.Contains("Green mug", receipt)
        Assert.Matches("Subtotal\s+\$16\.50", receipt)
        ' Matched with exact spacing. The line shows tax code A and its 8% rate, and 1.32 is 8% of
        ' 16.50.
        Assert.Contains("Tax A 8%      $1.32", receipt)
        Assert.Contains("Total $17.82", receipt)
        Assert.Matches("Cash\s+\$20\.00", receipt)
        ' 20.00 - 17.82 = 2.18.
        Assert.Matches("Change due\s+\$2\.18", receipt)
        Assert.DoesNotContain("Blue teapot", jobs(1))
        ' The copy printed without lines must not take them off the gift receipt after it.
        Assert.Contains("Blue teapot", jobs(2))
        Assert.Contains("Green mug", jobs(2))
        ' The gift receipt keeps descriptions but no prices or totals.
        Assert.DoesNotContain("$12.50", jobs(2))
        Assert.DoesNotContain("Subtotal", jobs(2))
        ' With no printer set up nothing prints.
        UsePrinter("", "")
        ' Each call here must return without an exception, and PrintGiftRec still reports True.
        Assert.True(PrinterFunctions.PrintGiftRec(saved))
        PrinterFunctions.PrintQuote("PRQ1")
        PrinterFunctions.SaveWorkOrder()
        PrinterFunctions.PrintCashDrawerReportSummary(New DrawerView)
        PrinterFunctions.printCashDrawerReport(New DrawerView)
        PrinterFunctions.printGrid(Nothing)
    End Sub

    <Fact>
    Public Sub OposPrinterJournalsListsAndTheCashDrawerSummary()
        UsePrinter("PRReceipt", "OPOS")
        SaveTwoItemSale()
        TwoItemSale()
        PrinterFunctions.PrintPickList(Sale.CurrentSale)
        PrinterFunctions.PrintQuote("PRQ1")
        PrinterFunctions.SaveWorkOrder()
        Dim drawer As CashDrawer = CashDrawer.GetCashDrawer()
        drawer.CashDrawerReport(False, False, Now, Now)
        ' PrintCashDrawerReportSummary reads SalesSummary.txt from the working directory. The
        ' journal shows its labels with the second word lower-cased. The file is deleted in
        ' Finally so no other test sees it.
        File.WriteAllLines("SalesSummary.txt", {"Total Sales     100.00", "Paid Out          5.00"})
        Try
            PrinterFunctions.PrintCashDrawerReportSummary(New DrawerView)
        Finally
            File.Delete("SalesSummary.txt")
        End Try

        Dim jobs As List(Of String) = JournalJobs()
        ' Five jobs: jobs(0) is the receipt from the save, then the pick list, quote, work order
        ' and summary in call order.
        Assert.Equal(5, jobs.Count)
        Assert.Contains("***PICK LIST***", jobs(1))
        ' In the journal the pick list has a blank ___ line, and its row text carries literal
        ' <TAB>, <CR> and <LF> markers.
        Assert.Contains(vbTab & "   ___" & vbLf, jobs(1))
        Assert.Contains(vbTab & "<TAB>1 Blue teapot<CR><LF>", jobs(1))
        Assert.Contains("***QUOTE***", jobs(2))
        Assert.Contains("PRQ1", jobs(2))
        Assert.Contains("Green mug", jobs(2))
        Assert.Contains("***WORK ORDER***", jobs(3))
        Assert.Contains("Total $17.82", jobs(3))
        Assert.Contains("Cash drawer report", jobs(4))
        ' C2 formats with the current culture and PadLeft(7) right-aligns the result, so $20.00
        ' becomes " $20.00" before two spaces and CASH.
        Assert.Contains(String.Format("{0:C2}", drawer.report("CASH")).PadLeft(7) & "  CASH", jobs(4))
        Assert.Contains("Total sales     100.00", jobs(4))
        Assert.Contains("Paid out          5.00", jobs(4))
    End Sub

    <Fact>
    Public Sub ASaleOnAccountPrintsItsSignedCopy()
        UsePrinter("PRReceipt", "OPOS")
        TestEnvironment.Execute("INSERT INTO Names (NameID, arcode, LASTNAME) VALUES (7701, 'PRACCT', 'Ames')")
        ' Both settings are private, so they are read, overridden and put back by reflection. The
        ' store setting is set to Yes for the signed copy this test expects.
        Dim setting As PropertyInfo = GetType(CAP.Configuration.StoreSettings).GetProperty("pPrintSignCopyChargeOnAccountReci", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim store = CAP.Configuration.StoreSettings.getInstance()
        Dim shipped As Object = setting.GetValue(store)
        setting.SetValue(store, "Yes")
        Dim printer = CAP.Configuration.StationSettings.getInstance().Printer
        Dim message As FieldInfo = printer.GetType().GetField("pDiscountMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim style As Object = message.GetValue(printer)
        message.SetValue(printer, "2"c)
        Try
            Dim current As Sale = TwoItemSale()
            Sale.SetCustomerForSale("PRACCT")
            Sale.DiscountSaleByPercent(10)
            ' The OnAccount is built for the balance left after the 5.00 card payment.
            current.AddTender(New Tender With {.PaymentType = "VISA", .Amount = 5D})
            Dim charge As New OnAccount(current.Total - 5D, "PRACCT")
            Assert.True(PrinterFunctions.PrintSale(current))
            ' The receipt, the card copy, then the copy the customer signs.
            Dim jobs As List(Of String) = JournalJobs()
            Assert.Equal(3, jobs.Count)
            Assert.Matches(" 10(\.0+)?% ", jobs(0))
            ' 12.50 less 10% is 11.25, the discounted unit price of the teapot.
            Assert.Matches("Discount price at\s*\$11\.25", jobs(0))
        Finally
            setting.SetValue(store, shipped)
            message.SetValue(printer, style)
        End Try
    End Sub

    <Fact>
    Public Sub AnUnknownOposDeviceLeavesThePrintersOffAndPrintSaleFalse()
        ' No OPOS device has this name, so the printer never comes on and the journal file is
        ' never created.
        UsePrinter("NoSuchPrinter", "OPOS")
        Assert.False(PrinterFunctions.PrintSale(TwoItemSale()))
        Assert.False(PrinterContainer.Instance().Printer(0).PrinterOn)
        Assert.False(CAP.Configuration.Printer.PrinterOn)
        Assert.False(File.Exists(Journal))
    End Sub

    ''' <summary>The cash drawer screen as the report reads it: the whole day.</summary>
    Private Class DrawerView
        Implements ICashDrawerReport
        Public Property ChooseTimeOrAllDay As Boolean Implements ICashDrawerReport.ChooseTimeOrAllDay
        Public Property ChooseSalesCodeOrStation As Boolean Implements ICashDrawerReport.ChooseSalesCodeOrStation
        Public Property PrintSaleSummary As Boolean Implements ICashDrawerReport.PrintSaleSummary
        ''' <summary>
        ''' The report window runs from midnight today to 23:00, and the three flags stay False.
        ''' </summary>
        Public Property StartTime As Date = Today Implements ICashDrawerReport.StartTime
        Public Property EndTime As Date = Today.AddHours(23) Implements ICashDrawerReport.EndTime
        Public Property lableTop As String Implements ICashDrawerReport.lableTop
        Public Property lableSubTotal As String Implements ICashDrawerReport.lableSubTotal
        Public Property lableTotal As String Implements ICashDrawerReport.lableTotal
        ''' <summary>
        ''' Show does nothing, so no screen is involved.
        ''' </summary>
        Public Sub Show() Implements ICashDrawerReport.Show
        End Sub
    End Class
End Class
