' Prints sales receipts, copies, layaway statements, quotes, work orders, pick lists, gift
' receipts, card payment slips and cash drawer reports on a receipt printer through the POS for
' .NET PosPrinter API. Each IPrinter print routine first checks PrinterOn, which briefly opens and
' claims the device. It then calls Open to claim the device and begin a transaction, and runs a
' fixed sequence of section writers such as the company header, store and station, invoice line,
' items, totals, tenders, messages and barcode. It ends with five line feeds and Close, which
' sends the transaction, cuts the paper and releases the device. The section writers write
' straight to the receipt station and assume the device is already open, so they must run between
' Open and Close. The only state carried between calls is the device handle and the
' reprintNoLineItems flag, which copy routines set before printing and Close restores.
Imports Microsoft.PointOfService

Namespace Model.Domain
''' <summary>
''' Implements IPrinter; the PosPrinter handle is created once in the constructor and reused, while
''' each printed document opens, claims and releases it again.
''' </summary>
Public Class OposPrinter
    Implements IPrinter

    ''' <summary>
    ''' Nothing when the constructor finds no device with the configured name; PrinterOn then
    ''' reports False. Every IPrinter print routine checks PrinterOn before touching it, but Open,
    ''' Close and the section writers do not check it themselves.
    ''' </summary>
    Private Printer As PosPrinter
    ''' <summary>
    ''' Despite its name, True means line items are printed. The copy methods set it to Not
    ''' LineItem for their own receipt; Close sets it back to True, so PrintSale and PrintGiftRec,
    ''' which never set it, always print their lines.
    ''' </summary>
    Private Property reprintNoLineItems As Boolean = True
    ''' <summary>
    ''' UnifiedPOS escape sequences placed in the print data: ESC|bC turns on bold, ESC|cA centers,
    ''' ESC|2C selects double-wide characters, ESC|4C double-wide and double-high, ESC|N returns to
    ''' normal attributes, and ESC|rA and ESC|lA align right and left.
    ''' </summary>
    Const Bold As String = Chr(27) + "|bC"
    Const Center As String = Chr(27) + "|cA"
    Const PrintDouble As String = Chr(27) + "|2C"
    Const PrintDoubleDouble As String = Chr(27) + "|4C"
    Const Normal As String = Chr(27) + "|N"
    Const Right As String = Chr(27) + "|rA"
    Const Left As String = Chr(27) + "|lA"

    ''' <summary>
    ''' Logical device name from configuration, used to look the printer up through PosExplorer.
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' Set to False by Open and by each PrinterOn check.
    ''' </summary>
    Public PrintSignature As Boolean

    ''' <summary>
    ''' Looks the printer up by its logical name; when no device matches, Printer stays Nothing and
    ''' construction still succeeds, so a missing printer shows up later as PrinterOn returning
    ''' False rather than as an exception here.
    ''' </summary>
    Public Sub New(ByRef ConfigPrinter As Configuration.Printer)

        Dim pe As New PosExplorer()

        Name = ConfigPrinter.PrinterName
        Dim devices As DeviceCollection = pe.GetDevices()

        ' get Printer device
        Dim printerDevice As DeviceInfo = pe.GetDevice(DeviceType.PosPrinter, Name)
        If printerDevice Is Nothing Then
            Printer = Nothing
        Else

            'create the Printer object instance
            Printer = CType(pe.CreateInstance(printerDevice), PosPrinter)
        End If


    End Sub

    ''' <summary>
    ''' Opens the device, claims it, enables it and starts a transaction on the receipt station, so
    ''' later PrintNormal, PrintBitmap and PrintBarCode output is collected and printed as one unit
    ''' when Close ends the transaction.
    ''' </summary>
    Public Sub Open() Implements IPrinter.Open


        Printer.Open()

        PrintSignature = False
        ' Claim waits at most 5 milliseconds and throws if the device cannot be claimed in that
        ' time.
        Printer.Claim(5)
        Printer.DeviceEnabled = True
        ' From here until Close, output is buffered as a transaction rather than printed line by
        ' line.
        Printer.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Transaction)

    End Sub

    ''' <summary>
    ''' Prints either a full copy receipt with the EDC signature line or, when EDCPrintOption is
    ''' True, two separate card slips: first the merchant slip, then the customer slip. Each slip
    ''' has its own Open and Close, so each is its own transaction with its own cut. LineItem
    ''' decides whether the full copy lists its items; the two card slips do not read the flag.
    ''' </summary>
    Public Sub PrintSaleEDCCopy(ByVal pSale As Sale, ByVal LineItem As Boolean, ByVal EDCPrintOption As Boolean) Implements IPrinter.PrintSaleEDCCopy

        If PrinterOn Then
            ' False here hides the item lines in NonLayawayNormal; the first Close sets the flag
            ' back to True.
            reprintNoLineItems = Not LineItem

            If Not EDCPrintOption Then
                Call Open()
                Call CompanyPrint()
                Call StoreAndStationPrint()
                Call InvoiceNumberandDateTime(pSale)
                Call LinePrint()
                ' Items when the flag allows them, then totals, tenders, change, savings, sales
                ' code and store message.
                Call NonLayawayNormal(pSale)
                Call SignaturePrint(pSale)       'changes to display signature on receipt
                Call BarcodePrint(pSale)
                Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
                Call Close()

            Else

                ' Opening and closing around each slip makes the printer cut between the merchant
                ' and customer copies.
                Call Open()
                Call CompanyPrint()
                ' Merchant slip with card, authorization and signature details for each printable
                ' tender.
                Call HeartlandEDCRecieptPrint(pSale)
                Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
                Call Close()
                Call Open()
                Call CompanyPrint()

                ' Customer slip for the same sale, without the chip data and result fields, ending
                ' with a CUSTOMER COPY mark.
                Call HeartlandEDCCustomerRecieptPrint(pSale)
                Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
                Call Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the merchant card slip for every tender that has a result code and whose tender type
    ''' is set to print a receipt. It must run between Open and Close. When the station's
    ''' PrintInvoiceNum setting is off it prints nothing at all, not even the date line or APPROVED.
    ''' </summary>
    Public Sub HeartlandEDCRecieptPrint(ByVal pSale As Sale)
        Dim line As String
        Dim count As Integer = 0
        If Configuration.StationSettings.getInstance().Printer.PrintInvoiceNum Then

            ' Sale date and time on one line, separated by the 26 spaces that ColumnPad(26, "",
            ' True) returns.
            line = pSale.SaleDate.ToString("d") + ColumnPad(26, "", True) + pSale.SaleDate.ToString("t") + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, line)
            line = Center + Bold + PrintDouble + "SALE" + vbCrLf + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, line)

            For count = 0 To pSale.lstTender.Count - 1
                ' vbNullString compares equal to an empty string in Visual Basic, so a Nothing or
                ' empty ResultCode skips the tender; And evaluates both sides, so the tender type
                ' is looked up even for tenders that are skipped.
                If pSale.lstTender(count).ResultCode <> vbNullString And Configuration.TenderType.Instance(pSale.lstTender(count).PaymentType).PrintReceipt = True Then
                    ' A two-line gap prints only before tenders that are neither first nor last by
                    ' index. With three tenders at indexes 0, 1 and 2, only index 1 gets it. The
                    ' index counts all tenders, including skipped ones.
                    If (count > 0 And count < pSale.lstTender.Count - 1) Then
                        line = vbCrLf + vbCrLf
                        Printer.PrintNormal(PrinterStation.Receipt, line)
                    End If
                    ' Labels are padded on the right to 15 columns, so ACCT: is followed by ten
                    ' spaces; twelve asterisks precede BogusAccountNum as it is stored.
                    line = Left + ColumnPad(15, "ACCT:", False) + "************" + pSale.lstTender(count).BogusAccountNum + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "Cardholder:", False) + pSale.lstTender(count).NameOnCard + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    ' IIf evaluates both arguments and returns Object, so the line is joined with
                    ' &; an empty Label falls back to PaymentType.
                    line = Left + ColumnPad(15, "APP Name:", False) & IIf(pSale.lstTender(count).Label <> "", pSale.lstTender(count).Label, pSale.lstTender(count).PaymentType) & vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "AID:", False) + pSale.lstTender(count).AID + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    ' At most one cryptogram line prints: ARQC when present, otherwise TC,
                    ' otherwise neither.
                    If pSale.lstTender(count).ARQC <> "" Then
                        line = Left + ColumnPad(15, "ARQC:", False) + pSale.lstTender(count).ARQC + vbCrLf
                        Printer.PrintNormal(PrinterStation.Receipt, line)
                    ElseIf pSale.lstTender(count).TC <> "" Then
                        line = Left + ColumnPad(15, "TC:", False) + pSale.lstTender(count).TC + vbCrLf
                        Printer.PrintNormal(PrinterStation.Receipt, line)
                    End If
                    line = Left + ColumnPad(15, "Result Code:", False) + pSale.lstTender(count).ResultCode + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "Result Text:", False) + pSale.lstTender(count).ResultTxt + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "ENTRY:", False) + pSale.lstTender(count).Entry + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "APPROVAL:", False) + pSale.lstTender(count).HostCode + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    ' The TOTAL shown is this tender's own amount, so a split payment prints one
                    ' TOTAL per printed tender.
                    line = Left + Bold + PrintDouble + ColumnPad(15, "TOTAL", False) + FormatCurrency(pSale.lstTender(count).Amount) + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + "I agree to pay above total amount" + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + "according to card issuer agreement" + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    ' One signature line follows each printed tender block.
                    Call SignaturePrint(pSale)

                End If
            Next
            ' No line feed follows APPROVED; the caller's five line feeds end the line.
            line = Center + Bold + PrintDouble + "APPROVED"
            Printer.PrintNormal(PrinterStation.Receipt, line)

        End If

    End Sub

    ''' <summary>
    ''' Customer counterpart of the merchant slip, with the same PrintInvoiceNum gate, tender filter
    ''' and gap rule. It adds a heading line with the card label and the expiry date, and leaves out
    ''' AID, cryptogram and result fields. It ends with APPROVED and a CUSTOMER COPY line.
    ''' </summary>
    Public Sub HeartlandEDCCustomerRecieptPrint(ByVal pSale As Sale)
        Dim line As String
        Dim count As Integer = 0
        If Configuration.StationSettings.getInstance().Printer.PrintInvoiceNum Then

            line = pSale.SaleDate.ToString("d") + ColumnPad(26, "", True) + pSale.SaleDate.ToString("t") + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, line)
            line = Center + Bold + PrintDouble + "SALE" + vbCrLf + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, line)

            For count = 0 To pSale.lstTender.Count - 1
                If pSale.lstTender(count).ResultCode <> vbNullString And Configuration.TenderType.Instance(pSale.lstTender(count).PaymentType).PrintReceipt = True Then
                    If (count > 0 And count < pSale.lstTender.Count - 1) Then
                        line = vbCrLf + vbCrLf
                        Printer.PrintNormal(PrinterStation.Receipt, line)
                    End If
                    ' Label, or PaymentType when Label is empty, heads each tender block.
                    line = Left & IIf(pSale.lstTender(count).Label <> "", pSale.lstTender(count).Label, pSale.lstTender(count).PaymentType) & vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "ACCT:", False) + "************" + pSale.lstTender(count).BogusAccountNum + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "Cardholder:", False) + pSale.lstTender(count).NameOnCard + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "Exp:", False) + pSale.lstTender(count).ExpDate + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "ENTRY:", False) + pSale.lstTender(count).Entry + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + ColumnPad(15, "APPROVAL:", False) + pSale.lstTender(count).HostCode + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + Bold + PrintDouble + ColumnPad(15, "TOTAL", False) + FormatCurrency(pSale.lstTender(count).Amount) + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + "I agree to pay above total amount" + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    line = Left + "according to card issuer agreement" + vbCrLf + vbCrLf
                    Printer.PrintNormal(PrinterStation.Receipt, line)
                    Call SignaturePrint(pSale)

                End If
            Next
            line = Center + Bold + PrintDouble + "APPROVED" + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, line)

            ' Centered mark that tells the customer slip apart from the merchant slip.
            line = Center + "CUSTOMER COPY"
            Printer.PrintNormal(PrinterStation.Receipt, line)

        End If
    End Sub

    ''' <summary>
    ''' Prints a layaway receipt. The first part lists this sale's items with their effective unit
    ''' price, the sale's totals and tenders, and the store message. A statement of the whole
    ''' layaway, loaded from the sale's HoldReference, follows, and the barcode comes last.
    ''' </summary>
    Public Sub PrintSaleLayaway(ByVal pSale As Sale) Implements IPrinter.PrintSaleLayaway

        If PrinterOn Then

            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()

            ' Loaded before any item prints; printLayaway uses it near the end of the receipt.
            Dim lLayaway As Layaway = New Layaway(pSale.HoldReference)


            ' Items here come from the sale; the layaway's own lines are printed later from
            ' lLayaway.
            Call LayawayLineItemPrintReceived(pSale)
            Call ItemCountPrint(pSale)
            Call LinePrint()
            Call TotalsPrint(pSale)
            Call TendersPrint(pSale)
            Call ChangeDuePrint(pSale)
            Call YouSavedPrint(pSale)
            Call SalesCodePrint()
            Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptMessage + vbCrLf)
            ' Layaway statement printed after the store message and before the barcode.
            Call printLayaway(lLayaway)
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()

        End If
    End Sub

    ''' <summary>
    ''' Same layout as PrintSaleLayaway with a signature line after the layaway statement; LineItem
    ''' is stored in the flag before printing.
    ''' </summary>
    Public Sub PrintSaleLayawaySig(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleLayawaySig

        If PrinterOn Then
            reprintNoLineItems = Not LineItem
            Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Dim lLayaway As Layaway = New Layaway(pSale.HoldReference)
            Call LayawayLineItemPrintReceived(pSale)
            Call ItemCountPrint(pSale)
            Call LinePrint()
            Call TotalsPrint(pSale)
            Call TendersPrint(pSale)
            Call ChangeDuePrint(pSale)
            Call YouSavedPrint(pSale)

            Call SalesCodePrint()
            Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptMessage + vbCrLf)
            Call printLayaway(lLayaway)
            ' EDC signature text, the same setting used by SignaturePrint and SignatureOA.
            Call SignatureLay(pSale)
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()

        End If

    End Sub

    ''' <summary>
    ''' Copy receipt for a sale on account: the PrintSale layout with the EDC signature text added
    ''' after the store message; LineItem False leaves out the item lines.
    ''' </summary>
    Public Sub PrintSaleOnAccountCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleOnAccountCopy

        If PrinterOn Then
            reprintNoLineItems = Not LineItem
            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Call NonLayawayNormal(pSale)
            Call SignatureOA(pSale)       'changes to display signature on receipt
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()
        End If

    End Sub

    ''' <summary>
    ''' Return copy: the PrintSale layout with the store's return signature text; LineItem False
    ''' leaves out the item lines.
    ''' </summary>
    Public Sub PrintSaleReturnCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleReturnCopy
        If PrinterOn Then
            reprintNoLineItems = Not LineItem
            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Call NonLayawayNormal(pSale)
            Call SignatureRet(pSale)       'changes to display signature on receipt
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()
        End If
    End Sub

    ''' <summary>
    ''' Tax-exempt copy: the PrintSale layout with the store's tax-exempt signature text; LineItem
    ''' False leaves out the item lines.
    ''' </summary>
    Public Sub PrintSaleTaxExcemptCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleTaxExcemptCopy
        If PrinterOn Then
            reprintNoLineItems = Not LineItem
            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Call NonLayawayNormal(pSale)
            Call SignatureTax(pSale)       'changes to display signature on receipt
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()
        End If
    End Sub

    ''' <summary>
    ''' Customer receipt for a normal sale. It never sets the flag and relies on Close having left
    ''' it True, so items print unless the sale is handled otherwise by InvoiceNumberandDateTime,
    ''' which can only set it True.
    ''' </summary>
    Public Sub PrintSale(ByVal pSale As Sale) Implements IPrinter.PrintSale
        If PrinterOn Then
            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Call NonLayawayNormal(pSale)
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()
        End If
    End Sub


    ''' <summary>
    ''' Body shared by the sale and copy receipts. Item lines, the item count and a rule print only
    ''' while the flag is True. Totals, tenders, change, savings, sales code and store message
    ''' always print, so a copy without items still shows every amount.
    ''' </summary>
    Private Sub NonLayawayNormal(ByVal pSale As Sale)
        If reprintNoLineItems Then
            Call LineItemPrint(pSale)
            Call ItemCountPrint(pSale)
            Call LinePrint()
        End If
        Call TotalsPrint(pSale)

        Call TendersPrint(pSale)
        Call ChangeDuePrint(pSale)

        Call YouSavedPrint(pSale)

        Call SalesCodePrint()
        Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptMessage + vbCrLf)
    End Sub


    ''' <summary>
    ''' Layaway statement: store layaway message, spacing and rules, every line held by the layaway,
    ''' its totals, each recorded payment, a short underline and the remaining balance.
    ''' </summary>
    Private Sub printLayaway(ByRef lLayaway As Layaway)

        Printer.PrintNormal(PrinterStation.Receipt, "")

        Call LayawayMessage()
        ' EmptyLine(3) feeds four lines and EmptyLine(2) three, because its loop runs from 0 to
        ' num inclusive.
        Call EmptyLine(3)
        Call LinePrint()
        Call EmptyLine(2)
        Call LinePrint()
        ' Lines come from the Layaway object rather than from the sale being printed.
        For Each pLineItem As PresentationModel.LineItem In lLayaway.LineItems
            Call PrintLayawayLine(pLineItem)
        Next
        Call LinePrint()
        Call PrinteLayawayTotals(lLayaway)
        Call PrinteLayawayPayments(lLayaway)
        Call PrintSubTotalUnderline()
        Call PrinteLayawayBalance(lLayaway)

    End Sub

    ''' <summary>
    ''' Prints a work order for whatever Sale.CurrentSale() returns. It shows the header, the time
    ''' of printing, the sale's remarks as the order text, items with prices and totals without
    ''' tenders. The preparer's code, the receipt message and the store's terms follow. Items always
    ''' print because LineItemPrint is called directly rather than through the flag.
    ''' </summary>
    Public Sub SaveWorkOrder() Implements IPrinter.SaveWorkOrder
        Dim sheet As StyleSheet = StyleSheet.getInstance()
        If PrinterOn Then
            Dim CurrentSale As Sale = Sale.CurrentSale()

            Call Open()
            Call CompanyPrint()
            ' The stylesheet's work-order label is upper-cased for the banner.
            Printer.PrintNormal(PrinterStation.Receipt, Center + "***" + sheet.PrinterOutput.WorkOrder.ToUpper + "***" + vbCrLf)
            ' Prints the time of printing, not the sale date.
            Call PrintCurrentDateTime()
            Call EmptyLine()
            ' Label and remarks are sent with no line feed between them, so the remarks follow the
            ' colon on the same line.
            Printer.PrintNormal(PrinterStation.Receipt, Left + sheet.PrinterOutput.WorkOrder + ":")
            Printer.PrintNormal(PrinterStation.Receipt, CurrentSale.Remarks + vbCrLf)
            Call LinePrint()
            Call LineItemPrint(CurrentSale)
            Call LinePrint()
            Call TotalsPrint(CurrentSale)
            Call PreparedBySalesCodePrint()
            Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptMessage + vbCrLf)
            Call EmptyLine(2)
            Printer.PrintNormal(PrinterStation.Receipt, Left + sheet.PrinterOutput.Terms + ":" + vbCrLf)
            Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptTerms + vbCrLf)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()


        End If
    End Sub
    ''' <summary>
    ''' Prints the cash drawer report followed by the lines of SalesSummary.txt when that file
    ''' exists. The name has no folder, so it is resolved against the process's current directory.
    ''' Each line has its English label swapped for the stylesheet's wording before printing.
    ''' </summary>
    Public Sub printCashDrawerReportSummary(ByRef IDrawer As PresentationModel.Interfaces.ICashDrawerReport) Implements IPrinter.printCashDrawerReportSummary
        Dim sheet As StyleSheet = StyleSheet.getInstance()
        If PrinterOn Then

            Call Open()
            Call Me.PrintCashDrawer(IDrawer)

            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf)
            Dim fileName = "SalesSummary.txt"
            ' Without the file, only the drawer report and the trailing feed print.
            If System.IO.File.Exists(fileName) = True Then
                Dim objReader As New System.IO.StreamReader(fileName)
                ' Peek returns -1 at end of file, which ends the loop.
                Do While objReader.Peek() <> -1
                    Dim sline As String = objReader.ReadLine()

                    Printer.PrintNormal(PrinterStation.Receipt, Me.PrintCashDrawerExtraDetails(sline) + vbCrLf)

                Loop
                objReader.Close()
            End If
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Me.Close()

        End If
    End Sub
    ''' <summary>
    ''' Translates one summary line by replacing the first known English label found in it with the
    ''' stylesheet's wording. Branches are tested top to bottom and only one replacement is made per
    ''' line; a line with none of the labels comes back unchanged. Because line is ByRef, the
    ''' caller's variable ends up holding the replaced text as well.
    ''' </summary>
    Private Function PrintCashDrawerExtraDetails(ByRef line As String) As String


        Dim sheet As StyleSheet = StyleSheet.getInstance()

        ' String.Replace returns the changed text, so each branch keeps it in line.
        If line.Contains("Sales Summary") Then
            line = line.Replace("Sales Summary", sheet.PrinterOutput.SalesSummary)
        ElseIf line.Contains("Gross Sales Non-Taxed") Then
            line = line.Replace("Gross Sales Non-Taxed", sheet.PrinterOutput.GrossSalesNonTaxed)
        ElseIf line.Contains("Less Dollar Disc") Then
            line = line.Replace("Less Dollar Disc", sheet.PrinterOutput.LessDollarDisc)
        ElseIf line.Contains("Less Returned") Then
            line = line.Replace("Less Returned", sheet.PrinterOutput.LessReturned)
        ElseIf line.Contains("Total Non-Taxed") Then
            line = line.Replace("Total Non-Taxed", sheet.PrinterOutput.TotalNonTaxed)
        ElseIf line.Contains("Gross Sales Taxed") Then
            line = line.Replace("Gross Sales Taxed", sheet.PrinterOutput.GrossSalesTaxed)
        ElseIf line.Contains("Total Taxed") Then
            line = line.Replace("Total Taxed", sheet.PrinterOutput.TotalTaxed)
        ElseIf line.Contains("Total Sales") Then
            line = line.Replace("Total Sales", sheet.PrinterOutput.TotalSales)
        ElseIf line.Contains("Sales Tax Collected") Then
            line = line.Replace("Sales Tax Collected", sheet.PrinterOutput.SalesTaxCollected)
        ElseIf line.Contains("Total Sales Tax") Then
            line = line.Replace("Total Sales Tax", sheet.PrinterOutput.TotalSalesTax)
        ElseIf line.Contains("Total Income") Then
            line = line.Replace("Total Income", sheet.PrinterOutput.TotalIncome)
        ElseIf line.Contains("Sales on Account") Then
            line = line.Replace("Sales on Account", sheet.PrinterOutput.SalesOnAccount)
        ElseIf line.Contains("Balance on Account") Then
            line = line.Replace("Balance on Account", sheet.PrinterOutput.BalanceOnAccount)
        ElseIf line.Contains("Paid Out") Then
            line = line.Replace("Paid Out", sheet.PrinterOutput.PaidOut)
        ElseIf line.Contains("Received on Account") Then
            line = line.Replace("Received on Account", sheet.PrinterOutput.ReceivedOnAccount)
        ElseIf line.Contains("Received on Layaway") Then
            line = line.Replace("Received on Layaway", sheet.PrinterOutput.ReceivedOnLayaway)
        ElseIf line.Contains("Layaways Redeemed or Cancelled") Then
            line = line.Replace("Layaways Redeemed or Cancelled", sheet.PrinterOutput.LayawaysRedeemedOrCancelled)
        ElseIf line.Contains("Total (in Drawer)") Then
            line = line.Replace("Total (in Drawer)", sheet.PrinterOutput.TotalInDrawer)

        End If
        Return line
    End Function
    ''' <summary>
    ''' Prints the drawer report alone, without the summary file.
    ''' </summary>
    Public Sub printCashDrawerReport(ByRef IDrawer As PresentationModel.Interfaces.ICashDrawerReport) Implements IPrinter.printCashDrawerReport
        If PrinterOn Then
            Call Open()
            Call Me.PrintCashDrawer(IDrawer)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Prints a quote for Sale.CurrentSale(). It shows the header, the time of printing, items and
    ''' totals, the preparer code, the store's quote message and the reference passed in as the name
    ''' the sale was suspended under. No tenders or barcode print.
    ''' </summary>
    Public Sub PrintQuote(referance As String) Implements IPrinter.PrintQuote
        Dim sheet As StyleSheet = StyleSheet.getInstance()
        If PrinterOn Then
            Dim CurrentSale As Sale = Sale.CurrentSale()

            Call Open()
            Call CompanyPrint()
            Printer.PrintNormal(PrinterStation.Receipt, Center + "***" + sheet.PrinterOutput.Quote + "***" + vbCrLf)
            Call PrintCurrentDateTime()
            Call LinePrint()
            Call LineItemPrint(CurrentSale)
            Call LinePrint()
            Call TotalsPrint(CurrentSale)
            Call PreparedBySalesCodePrint()
            Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().QuoteMessage + vbCrLf)
            ' Label and reference share one line; only the reference carries the line feed.
            Printer.PrintNormal(PrinterStation.Receipt, Left + sheet.PrinterOutput.SuspendedAs + ":")
            Printer.PrintNormal(PrinterStation.Receipt, Left + referance + vbCrLf)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()


        End If
    End Sub

    ''' <summary>
    ''' Writes the drawer report body and needs an open device. IDrawer supplies only the start and
    ''' end times; the amounts come from CashDrawer.GetCashDrawer.
    ''' </summary>
    Private Sub PrintCashDrawer(ByRef IDrawer As PresentationModel.Interfaces.ICashDrawerReport)
        Dim sheet As StyleSheet = StyleSheet.getInstance()
        Call PrintCompanyName()

        Printer.PrintNormal(PrinterStation.Receipt, Center + sheet.CashDrawerReport.Title + vbCrLf)
        Call PrintCurrentDateTime()
        Call StoreAndStationPrint()

        ' Times are formatted HH:mm; the date is taken from Now, so it is the printing date.
        Printer.PrintNormal(PrinterStation.Receipt, Center + sheet.CashDrawerResults.From + " " + IDrawer.StartTime.ToString("HH:mm") + " " + sheet.CashDrawerResults.ToR + " " + IDrawer.EndTime.ToString("HH:mm") + " " + sheet.CashDrawerResults.OnR + " " & Now.ToShortDateString() & " " + vbCrLf)

        Call LinePrint()
        Call EmptyLine()
        Call PrinteLineCenter(Center & sheet.PrinterOutput.TendersTypes + vbCrLf)
        Call LinePrint()

        Dim drawer As CashDrawer = CashDrawer.GetCashDrawer
        Dim TotalDrawer As Decimal
        TotalDrawer = 0


        ' Every report entry except On Account is printed and added to the total; the key
        ' comparison ignores case through UCase.
        For Each entry As KeyValuePair(Of String, Decimal) In drawer.report
            If UCase(entry.Key) <> UCase("On Account") Then
                ' Amounts are padded on the left to seven characters, so $5.00 prints as two
                ' spaces then $5.00; longer amounts are not cut.
                Call Me.PrinteLineCenter(Left + String.Format("{0:C2}", entry.Value).PadLeft(7) & "  " & entry.Key & vbCrLf)

                TotalDrawer = TotalDrawer + entry.Value
            End If
        Next

        Call Me.PrinteLineCenter(Left + "______________________" + vbCrLf)
        ' Total of the printed entries, laid out the same way under a rule.
        Call Me.PrinteLineCenter(Left + String.Format("{0:C2}", TotalDrawer).PadLeft(7) & "  " & sheet.PrinterOutput.Total + vbCrLf)

    End Sub

    ''' <summary>
    ''' Company name in bold, centered and double-wide, followed by two blank lines. It is used by
    ''' the drawer report, which prints neither the logo nor the address or contact lines.
    ''' </summary>
    Private Sub PrintCompanyName()
        With Configuration.Registration.Instance
            Printer.PrintNormal(PrinterStation.Receipt, Bold + Center + PrintDouble & .Company + vbCrLf + vbCrLf + vbCrLf)
        End With
    End Sub

    ''' <summary>
    ''' Prepends center alignment to the caller's text; callers supply their own line feed.
    ''' </summary>
    Private Sub PrinteLineCenter(ByVal line As String)
        Printer.PrintNormal(PrinterStation.Receipt, Center + line)
    End Sub


    ''' <summary>
    ''' Short right-aligned underline printed between the layaway payments and the balance.
    ''' </summary>
    Private Sub PrintSubTotalUnderline()
        Printer.PrintNormal(PrinterStation.Receipt, Right + "-------" + vbCrLf)
    End Sub

    Private Sub LayawayMessage()
        Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().LayawayMessage + vbCrLf)
    End Sub

    ''' <summary>
    ''' Lists the sale's items for a layaway receipt. Each line has the quantity right-aligned in 6
    ''' columns, four spaces, the SL or item ID in 9, then the unit price and line total padded to
    ''' 10 each. The unit price is LineTotal divided by Qty, so a LineTotal of 30.00 on Qty 3 prints
    ''' @$10.00. After the items, the customer's ARCode prints indented by nine spaces.
    ''' </summary>
    Private Sub LayawayLineItemPrintReceived(ByRef pSale As Sale)

        Dim lineData As String = ""
        For Each pLineItem As LineItem In pSale.getModelLineItems
            lineData = Left + Normal + ColumnPad(6, pLineItem.Qty, True) + "    "

            ' The station setting chooses the SL, passed through CorrectSL, or the item's ID for
            ' the second column.
            If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
                lineData = lineData + ColumnPad(9, Trim(CorrectSL(pLineItem.SL)), False)
            Else
                lineData = lineData + ColumnPad(9, Trim(pLineItem.Item.ItemID), False)
            End If

            ' currencyCode is passed as a culture name; CreateSpecificCulture throws for a name it
            ' does not recognise.
            lineData = lineData + ColumnPad(10, "@" + (pLineItem.LineTotal / pLineItem.Qty).ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + "   " + ColumnPad(10, pLineItem.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + vbCrLf

            Printer.PrintNormal(PrinterStation.Receipt, lineData)
        Next
        ' ColumnPad(9) with no value returns nine spaces, which serve as the indent.
        lineData = Left + Normal + ColumnPad(9) + pSale.Customer.ARCode + vbCrLf

        Printer.PrintNormal(PrinterStation.Receipt, lineData)


    End Sub

    ''' <summary>
    ''' Balance line: label centered, then the amount due after a right-align sequence, in one
    ''' PrintNormal call.
    ''' </summary>
    Private Sub PrinteLayawayBalance(ByRef l As Layaway)

        Call Printer.PrintNormal(PrinterStation.Receipt, Center + StyleSheet.getInstance().PrinterOutput.LayawayBalance + Right + l.AmountDue.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbCrLf)

    End Sub

    ''' <summary>
    ''' One line per payment: payment date, invoice, payment label and amount. Joining a Date whose
    ''' time is midnight with &amp; gives the date alone, so .Date keeps the time out of the text.
    ''' </summary>
    Private Sub PrinteLayawayPayments(ByRef l As Layaway)
        For Each p As DomainModel.Hold.LayawayPayment In l.Payments
            Call Printer.PrintNormal(PrinterStation.Receipt, Left & p.SaleDate.Date & " " + p.Invoice + " " + StyleSheet.getInstance().PrinterOutput.Payment + " " & Right & p.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbCrLf)
        Next

    End Sub

    ''' <summary>
    ''' Same layout as TotalsPrint, fed from the layaway. It prints the subtotal, one line per tax
    ''' with a positive Amount, then the total bold and double-wide followed by a blank line.
    ''' </summary>
    Private Sub PrinteLayawayTotals(ByRef l As Layaway)
        Dim printLn As String = Right + StyleSheet.getInstance().PrinterOutput.SubTotal + " " + ColumnPad(11, l.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf


        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

        For Each lineTax As Tax In l.Tax
            ' Amount decides whether the tax line prints; Taxs is the figure printed.
            If lineTax.Amount > 0 Then
                printLn = Right + StyleSheet.getInstance().PrinterOutput.Tax + " " & lineTax.Code & " " & lineTax.Rate & "%" + ColumnPad(11, lineTax.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf


                Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            End If
        Next
        printLn = Right + Bold + PrintDouble + StyleSheet.getInstance().PrinterOutput.Total + " " + l.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf
        printLn = printLn + vbCrLf

        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub

    ''' <summary>
    ''' One layaway statement line. An Item is built from the line's SL for its ID and
    ''' sub-description. The quantity column goes through CInt, which rounds half to even, so 2.5
    ''' shows as 2. The extension is Qty times Price using the unrounded quantity.
    ''' </summary>
    Private Sub PrintLayawayLine(ByRef l As PresentationModel.LineItem)
        Dim lineData As String = ""
        Dim layawayItem As Item = New Item(l.SL)
        lineData = Left + Normal + ColumnPad(6, CInt(l.Qty), True) + "    "

        If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
            lineData = lineData + ColumnPad(9, Trim(CorrectSL(l.SL)), False)
        Else
            lineData = lineData + ColumnPad(9, Trim(layawayItem.ItemID), False)
        End If


        Dim unita As Decimal = l.Price

        ' The outer ColumnPad(10) receives text already longer than ten characters and returns it
        ' unchanged; inside it, three spaces separate the unit price from the extension padded to
        ' 10.
        lineData = lineData + ColumnPad(10, "@" + unita.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) + "   " + ColumnPad(10, (l.Qty * unita).ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + vbCrLf, True)

        Printer.PrintNormal(PrinterStation.Receipt, lineData)
        ' Description on its own line, indented by nine spaces.
        Printer.PrintNormal(PrinterStation.Receipt, Left + Normal + ColumnPad(9, "", True) + l.Description + vbCrLf)
        If CAP.Configuration.StationSettings.getInstance().Printer.PrintSubDesc Then
            Printer.PrintNormal(PrinterStation.Receipt, Left + Normal + ColumnPad(9, "", True) + layawayItem.SubDescription + vbCrLf)
        End If
    End Sub

    ''' <summary>
    ''' Sends num + 1 line feeds because the loop runs from 0 to num inclusive: the default of 1
    ''' feeds two, and 0 feeds one.
    ''' </summary>
    Private Sub EmptyLine(Optional ByVal num As Integer = 1)
        Dim i As Integer

        For i = 0 To num
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf)
        Next
    End Sub

    ''' <summary>
    ''' Prints a pick list for the sale: header, sale date and time, then each item as a blank tick
    ''' line, a tab, the quantity and the description, with no prices.
    ''' </summary>
    Public Sub PrintPickList(ByVal pSale As Sale) Implements IPrinter.PrintPickList


        If PrinterOn Then
            Call Open()

            Call CompanyPrint()
            PrinteLineCenter("***" + StyleSheet.getInstance().PrinterOutput.PickList + "***" + vbCrLf)

            ' DateTime here is this class's method, not the System.DateTime type.
            Call DateTime(pSale)
            Call LinePrint()
            PrinteLineCenter(vbCrLf)
            Call PickListLineItemPrints(pSale)
            Call LinePrint()
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()

        End If
    End Sub

    ''' <summary>
    ''' Ends the transaction started in Open, which sends all buffered output to the printer. It
    ''' then clears output, cuts the paper, disables, releases and closes the device. Ending the
    ''' transaction first means the receipt is sent before ClearOutput runs.
    ''' </summary>
    Public Sub Close() Implements IPrinter.Close
        Printer.TransactionPrint(PrinterStation.Receipt, PrinterTransactionControl.Normal)
        Printer.ClearOutput()
        ' CutPaper takes a percentage; 100 requests a full cut.
        Printer.CutPaper(100)
        Printer.DeviceEnabled = False
        Printer.Release()
        Printer.Close()
        ' A copy printed without its lines must not leave the next receipt without them.
        reprintNoLineItems = True
    End Sub

    ''' <summary>
    ''' Builds the receipt header from registration and common settings. Each part is switched by
    ''' its own station setting: name or logo, three address lines, phone plus fax when one is set,
    ''' e-mail and web site. The text is collected in one string and printed once at the end, so a
    ''' logo, which is sent immediately, always comes before the address block.
    ''' </summary>
    Public Sub CompanyPrint()
        Dim printLn As String = ""

        With Configuration.Registration.Instance

            If CAP.Configuration.StationSettings.getInstance().Printer.PrintCompanyName() = True Then
                ' A logo.bmp in the data path replaces the text company name. Its arguments are
                ' the receipt station, bitmap width -11 (as is) and alignment -2 (centered).
                If System.IO.File.Exists(CAP.Configuration.DatabaseSettings.GetDatabaseSetting().DataPath + "\logo.bmp") Then
                    Printer.PrintBitmap(PrinterStation.Receipt, Configuration.DatabaseSettings.GetDatabaseSetting().DataPath + "\logo.bmp", -11, -2)
                Else
                    ' Without a logo the name prints bold, centered and double-wide, followed by a
                    ' blank line.
                    printLn = Bold + Center + PrintDouble + .Company + vbCrLf + vbCrLf
                End If
            End If

            If CAP.Configuration.StationSettings.getInstance().Printer.PrintCompanyAddress() = True Then
                ' All three address lines print whenever the setting is on, so an empty Address2
                ' leaves a blank line.
                printLn = printLn + Normal + Center + .Address + vbCrLf

                printLn = printLn + Normal + Center + .Address2 + vbCrLf

                printLn = printLn + Normal + Center + .City + " " + .State + " " + .ZipCode + vbCrLf

            End If
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintCompanyPhoneNum() = True Then
                printLn = printLn + Normal + Center + Configuration.Common.Instance().Phone + vbCrLf
                ' Fax is skipped when it is blank or only spaces.
                If Trim(Configuration.Common.Instance().Fax) <> "" Then
                    printLn = printLn + Normal + Center + Configuration.Common.Instance.Fax + vbCrLf
                End If
            End If
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintCompanyEmail() = True Then

                printLn = printLn + Normal + Center + Trim(Configuration.Common.Instance().Email) + vbCrLf
            End If
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintCompanyWebSite() Then
                ' No line feed follows the web site; the two added next end that line and leave
                ' one blank line.
                printLn = printLn + Normal + Center + Trim(Configuration.Common.Instance().WebSite)
            End If
            printLn = printLn + vbCrLf + vbCrLf
        End With
        ' With every setting off, this still prints two line feeds.
        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

    End Sub


    ''' <summary>
    ''' Prints store number, station number, both joined by a dash, or nothing, depending on two
    ''' station settings. Each printed form ends with a blank line. With both settings off, an empty
    ''' string is sent.
    ''' </summary>
    Public Sub StoreAndStationPrint()


        Dim printLn As String = ""
        Dim PrinterOutput As StyleSheet.cPrinterOutput

        PrinterOutput = StyleSheet.getInstance().PrinterOutput

        If CAP.Configuration.StationSettings.getInstance().Printer.PrintStoreNum = True Then
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintStationNum Then
                printLn = Center + PrinterOutput.StoreNum +
                    CAP.Configuration.Common.Instance().StoreNumber + "  -  " + PrinterOutput.StationNum & CAP.Configuration.DatabaseSettings.GetDatabaseSetting().Station & vbCrLf + vbCrLf
            Else
                printLn = Center + PrinterOutput.StoreNum +
                    CAP.Configuration.Common.Instance().StoreNumber + vbCrLf + vbCrLf
            End If
        Else
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintStationNum Then
                printLn = Center + PrinterOutput.StationNum & CAP.Configuration.DatabaseSettings.GetDatabaseSetting().Station & vbCrLf + vbCrLf
            End If
        End If


        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

    End Sub

    ''' <summary>
    ''' Current date and time in short formats, centered; used where no sale date applies.
    ''' </summary>
    Private Sub PrintCurrentDateTime()
        Call Printer.PrintNormal(PrinterStation.Receipt, Center + Now.ToString("d") + " " + Now.ToString("t") + vbCrLf)
    End Sub

    ''' <summary>
    ''' Prints a VOID banner for a sale whose Status is V. Then, when PrintInvoiceNum is on, it
    ''' prints the invoice number, eight spaces, the sale date, seven spaces and the sale time. The
    ''' first part has no line feed, so the two calls share one printed line.
    ''' </summary>
    Public Sub InvoiceNumberandDateTime(ByVal pSale As Sale)
        Dim printLn As String

        If pSale.Status = "V" Then
            printLn = Center + Bold + PrintDouble + "*** VOID ***" + vbCrLf + vbCrLf
            Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            ' A voided sale always prints its line items.
            reprintNoLineItems = True
        End If

        If (CAP.Configuration.StationSettings.getInstance.Printer.PrintInvoiceNum()) Then
            printLn = Center + pSale.Invoice + ColumnPad(8, "", True)
            Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            printLn = pSale.SaleDate.ToString("d") + ColumnPad(7, "", True) + pSale.SaleDate.ToString("t") + vbCrLf
            Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
        End If

    End Sub

    ''' <summary>
    ''' Sale date centered and its time right-aligned in one call; used by the pick list. Unlike
    ''' InvoiceNumberandDateTime it ignores the invoice setting.
    ''' </summary>
    Public Sub DateTime(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Center + pSale.SaleDate.ToString("d") + Right + pSale.SaleDate.ToString("t") + vbCrLf
        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

    End Sub


    Public Sub DashedLinePrint()
        Dim printLn As String
        printLn = Center + "----------------------------------------" + vbCrLf
        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub
    ''' <summary>
    ''' Full-width rule of underscores placed between receipt sections.
    ''' </summary>
    Public Sub LinePrint()
        Dim printLn As String
        printLn = Center + "________________________________________" + vbCrLf
        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub

    ''' <summary>
    ''' Prints each item with price, description, optional sub-description and optional notes.
    ''' Columns are the quantity right-aligned in 6, four spaces, the SL or item ID left-aligned in
    ''' 9, then the price. With ListPrice 10.00, SalePrice 8.00, Qty 2 and LineTotal 16.00, the
    ''' first line ends @$10.00 List. The second is indented nine spaces and shows the discount
    ''' label, $8.00 and $16.00 padded to 10. With equal prices, a single line shows @$10.00 and the
    ''' total.
    ''' </summary>
    Public Sub LineItemPrint(ByVal pSale As Sale)
        Dim lineData As String = ""
        For Each pLineItem As LineItem In pSale.getModelLineItems

            ' When the sale price is the list price, one line prints at that price. Otherwise a
            ' second line shows the sale price after the "List" line.
            If (pLineItem.ListPrice <> pLineItem.SalePrice) = False Then
                lineData = Left + Normal + ColumnPad(6, pLineItem.Qty, True) + "    "

                If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
                    lineData = lineData + ColumnPad(9, Trim(CorrectSL(pLineItem.SL)), False)
                Else
                    lineData = lineData + ColumnPad(9, Trim(pLineItem.Item.ItemID), False)
                End If

                lineData = lineData + ColumnPad(10, "@" + (pLineItem.ListPrice).ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + "   " + ColumnPad(10, pLineItem.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + vbCrLf
            Else
                lineData = Left + Normal + ColumnPad(6, pLineItem.Qty, True) + "    "

                If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
                    lineData = lineData + ColumnPad(9, Trim(CorrectSL(pLineItem.SL)), False)
                Else
                    lineData = lineData + ColumnPad(9, Trim(pLineItem.Item.ItemID), False)
                End If

                ' The line total printed is LineTotal as stored, not recomputed from the sale
                ' price.
                lineData = lineData + ColumnPad(10, "@" + (pLineItem.ListPrice).ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + " List" + vbCrLf + ColumnPad(9, "", True) + StyleSheet.getInstance.PrinterOutput.DiscountPriceAt + pLineItem.SalePrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) + ColumnPad(10, pLineItem.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), True) + vbCrLf
            End If

            Printer.PrintNormal(PrinterStation.Receipt, lineData)

            lineData = Left + Normal + ColumnPad(9, "", True) + pLineItem.Description + vbCrLf
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintSubDesc Then
                lineData = lineData + Left + Normal + ColumnPad(9, "", True) + pLineItem.SubDescription + vbCrLf
            End If
            If CAP.Configuration.StationSettings.getInstance().Printer.ExtendedNotes Then
                ' Notes are looked up by the line's SL followed by a space and an ampersand, and
                ' the returned text prints indented by nine spaces.
                Dim itemNotes As String = Notes.LoadNotes("I", pLineItem.SL + " " + "&")
                lineData = lineData + Left + Normal + ColumnPad(9, "", True) + itemNotes + vbCrLf
            End If
            ' Description, sub-description and notes go out in one PrintNormal call.
            Printer.PrintNormal(PrinterStation.Receipt, lineData)
        Next

    End Sub

    Public Sub PickListLineItemPrints(ByVal pSale As Sale)

        Dim lineData As String = ""
        For Each pLineItem As LineItem In pSale.getModelLineItems

            ' The tick mark has no line feed, so the tab, quantity and description follow on the
            ' same line.
            Printer.PrintNormal(PrinterStation.Receipt, ("   ___"))
            lineData = ("" + vbTab) & pLineItem.Qty & " " & pLineItem.Description & vbCrLf + vbCrLf

            Printer.PrintNormal(PrinterStation.Receipt, lineData)
        Next


    End Sub

    ''' <summary>
    ''' Counts line entries, not units, so a line with Qty 3 adds one. It counts getLineItems, while
    ''' the item printers walk getModelLineItems.
    ''' </summary>
    Public Sub ItemCountPrint(ByVal pSale As Sale)
        Dim printLn As String

        printLn = Center & pSale.getLineItems.Count & " " + StyleSheet.getInstance().PrinterOutput.ItemsSold + vbCrLf
        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

    End Sub

    Public Sub RemarksPrint(ByVal pSale As Sale)

        ' Trim turns Nothing into an empty string, so missing or whitespace-only remarks print
        ' nothing.
        If Trim(pSale.Remarks).Length > 0 Then
            Dim printLn As String
            printLn = Center + pSale.Remarks + vbCrLf
            Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
        End If
    End Sub

    ''' <summary>
    ''' Sold-by line with the current user's bs value padded on the right to 8 columns, preceded by
    ''' a blank line; it prints only when PrintSalesCode is on.
    ''' </summary>
    Public Sub SalesCodePrint()
        If CAP.Configuration.StationSettings.getInstance().Printer.PrintSalesCode Then
            Dim printLn As String
            printLn = vbCrLf + Left + StyleSheet.getInstance().PrinterOutput.SoldBy + ": " + ColumnPad(8, SalesCode.CurrentUser().bs, False) + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, printLn)
        End If
    End Sub

    ''' <summary>
    ''' Same as SalesCodePrint with the prepared-by label; used on quotes and work orders.
    ''' </summary>
    Private Sub PreparedBySalesCodePrint()
        If CAP.Configuration.StationSettings.getInstance().Printer.PrintSalesCode Then
            Dim printLn As String
            printLn = vbCrLf + Left + StyleSheet.getInstance().PrinterOutput.PreparedBy + ": " + ColumnPad(8, SalesCode.CurrentUser().bs, False) + vbCrLf
            Printer.PrintNormal(PrinterStation.Receipt, printLn)
        End If
    End Sub

    ''' <summary>
    ''' Prints the subtotal, one line per tax with a positive Amount, and the total in bold
    ''' double-wide, all right-aligned. Amounts above the total are padded to 11 columns and
    ''' followed by a space. A tax line reads the Tax label, code, rate and a percent sign, then the
    ''' Taxs amount.
    ''' </summary>
    Public Sub TotalsPrint(ByVal pSale As Sale)
        Dim printLn As String = Right + StyleSheet.getInstance().PrinterOutput.SubTotal + " " + ColumnPad(11, pSale.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf


        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)

        For Each saleTax As Tax In pSale.lstTaxes
            If saleTax.Amount > 0 Then
                printLn = Right + StyleSheet.getInstance().PrinterOutput.Tax + " " & saleTax.Code & " " & saleTax.Rate & "%" + ColumnPad(11, saleTax.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf

                Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            End If
        Next
        printLn = Right + Bold + PrintDouble + StyleSheet.getInstance().PrinterOutput.Total + " " + pSale.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf

        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub

    ''' <summary>
    ''' Prints each non-zero tender as its PaymentType directly followed by its Reference, then the
    ''' amount. A Tip tender's amount is remembered and added to every later non-tip tender. With
    ''' Tip 2.00 then Visa 20.00 it prints Tip $2.00 and Visa $22.00, while a tender listed before
    ''' the tip prints its own amount. A later Tip replaces the remembered value.
    ''' </summary>
    Public Sub TendersPrint(ByVal pSale As Sale)
        Dim printLn As String
        Dim tipAmount As Decimal
        For Each saleTender As Tender In pSale.lstTender
            ' Zero amounts are skipped; negative amounts still print.
            If saleTender.Amount <> 0 Then
                If saleTender.PaymentType = "Tip" Then
                    tipAmount = saleTender.Amount
                    printLn = Right + saleTender.PaymentType + saleTender.Reference + " " + ColumnPad(11, saleTender.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf
                Else
                    printLn = Right + saleTender.PaymentType + saleTender.Reference + " " + ColumnPad(11, (saleTender.Amount + tipAmount).ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf
                End If
                Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only positive change prints.
    ''' </summary>
    Public Sub ChangeDuePrint(ByVal pSale As Sale)
        If pSale.ChangeDue > 0 Then
            Dim printLn As String = Right + StyleSheet.getInstance().PrinterOutput.ChangeDue + " " + ColumnPad(11, pSale.ChangeDue.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), True) + " " + vbCrLf
            Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
        End If
    End Sub

    ''' <summary>
    ''' Prints a savings line when the sale's Discount is positive, in the form chosen by the
    ''' DiscountMessage setting. Values 1, 2 and 3 give the amount, the percent, or both after the
    ''' YouSaved label. Values 4 to 6 give the same after the Discount label. Any other value prints
    ''' nothing.
    ''' </summary>
    Public Sub YouSavedPrint(ByVal pSale As Sale)
        Dim printLn As String = ""
        If pSale.Discount > 0 Then
            Dim good As Boolean = True
            Select Case CAP.Configuration.StationSettings.getInstance().Printer.DiscountMessage
                Case "1"c
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.YouSaved + " " + pSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf
                Case "2"c
                    ' The percent is Discount over the pre-discount price, SubTotal + Discount,
                    ' rounded to two places with Math.Round's default half-to-even rule. SubTotal
                    ' 90 with Discount 10 gives 10%; SubTotal 20 with Discount 10 gives 33.33%.
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.YouSaved + " " + Math.Round(pSale.Discount / (pSale.SubTotal + pSale.Discount) * 100, 2).ToString() + "% " + vbCrLf
                Case "3"c
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.YouSaved + " " + Math.Round(pSale.Discount / (pSale.SubTotal + pSale.Discount) * 100, 2).ToString() + "% " + StyleSheet.getInstance().PrinterOutput.WhichIs + pSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf
                Case "4"c
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.Discount + " " + pSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf
                Case "5"c
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.Discount + " " + Math.Round(pSale.Discount / (pSale.SubTotal + pSale.Discount) * 100, 2).ToString() + "% " + vbCrLf
                Case "6"c
                    printLn = vbCrLf + Right + StyleSheet.getInstance().PrinterOutput.Discount + " " + Math.Round(pSale.Discount / (pSale.SubTotal + pSale.Discount) * 100, 2).ToString() + "% " + StyleSheet.getInstance().PrinterOutput.WhichIs + pSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + " " + vbCrLf
                Case Else
                    ' An unrecognised setting clears good, so the empty line is never sent.
                    good = False
            End Select
            If good Then
                Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prints the invoice number as a Code 128 barcode with its text below. MapMode is switched to
    ''' twips, so height 400 and width 2000 are about 0.28 and 1.39 inches at 1440 twips per inch;
    ''' alignment -2 centers it. MapMode is then set to dots, whatever it was before.
    ''' </summary>
    Public Sub BarcodePrint(ByVal pSale As Sale)
        Printer.MapMode = MapMode.Twips
        Printer.PrintBarCode(PrinterStation.Receipt, pSale.Invoice, BarCodeSymbology.Code128, 400, 2000, -2, BarCodeTextPosition.Below)
        Printer.MapMode = MapMode.Dots
    End Sub

    ''' <summary>
    ''' Blank line, then the store's EDC signature text. SignatureLay and SignatureOA print this
    ''' same setting, while SignatureRet and SignatureTax print the return and tax-exempt texts.
    ''' </summary>
    Public Sub SignaturePrint(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Left + vbCrLf + CAP.Configuration.StoreSettings.getInstance().PrintEDCSignatureLine40 + vbCrLf

        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub
    Public Sub SignatureLay(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Left + vbCrLf + CAP.Configuration.StoreSettings.getInstance().PrintEDCSignatureLine40 + vbCrLf


        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub
    Public Sub SignatureRet(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Left + vbCrLf + CAP.Configuration.StoreSettings.getInstance().PrintReturnSignatureLine + vbCrLf

        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub
    Public Sub SignatureTax(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Left + vbCrLf + CAP.Configuration.StoreSettings.getInstance().PrintTaxExcemptSignatureLine + vbCrLf


        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub
    Public Sub SignatureOA(ByVal pSale As Sale)
        Dim printLn As String
        printLn = Left + vbCrLf + CAP.Configuration.StoreSettings.getInstance().PrintEDCSignatureLine40 + vbCrLf

        Call Printer.PrintNormal(PrinterStation.Receipt, printLn)
    End Sub

    ''' <summary>
    ''' Pads psValue with spaces to piColumnWidth: on the left when Left is True, which right-aligns
    ''' the text, and on the right otherwise. Values as long as the width or longer come back
    ''' unchanged, never cut, so an overlong field pushes later columns to the right. ColumnPad(6,
    ''' "2", True) gives five spaces then 2. Inside this function the Left parameter hides the
    ''' class's Left escape constant.
    ''' </summary>
    Public Function ColumnPad(ByVal piColumnWidth As Integer, Optional ByVal psValue As String = "", Optional ByVal Left As Boolean = True) As String
        Dim paddingRequiredStr As Integer

        If psValue.Length < piColumnWidth Then
            paddingRequiredStr = piColumnWidth - psValue.Length

            If Left = True Then
                psValue = Space(paddingRequiredStr) + psValue
            Else
                psValue = psValue + Space(paddingRequiredStr)
            End If

        End If

        ColumnPad = psValue

    End Function

    ''' <summary>
    ''' Tests the printer by opening it, claiming it with a 1 millisecond timeout, releasing it and
    ''' closing it; any exception from these calls yields False. The device is closed again
    ''' afterwards, so callers still call Open before printing. Reading the property also clears
    ''' PrintSignature.
    ''' </summary>
    Public ReadOnly Property PrinterOn() As Boolean Implements IPrinter.PrinterOn
        Get
            If Printer IsNot Nothing Then
                Try
                    Printer.Open()
                    PrintSignature = False
                    Printer.Claim(1)
                    Printer.Release()
                    Printer.Close()
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The ID is compared as text with each ITMtype value's number, so "05" matches nothing. Any
    ''' other ID, Nothing included, comes back exactly as given.
    ''' </summary>
    Private Function CorrectSL(ByVal invID As String) As String
        ' Each listed ITMtype value maps to a fixed code that is printed in place of the SL.
        Select Case invID
            Case CStr(LineItem.ITMtype.DP)
                Return "~DPOUT"
            Case CStr(LineItem.ITMtype.None)
                Return "0"
            Case CStr(LineItem.ITMtype.NonStock)
                Return "~NONSTK"
            Case CStr(LineItem.ITMtype.RoA)
                Return "~ROA"
            Case CStr(LineItem.ITMtype.RoAL)
                Return "~ROAL"
            Case CStr(LineItem.ITMtype.DI)
                Return "~DISCNT"
            Case CStr(LineItem.ITMtype.PR)
                Return "~PAYROL"
            Case CStr(LineItem.ITMtype.PO)
                Return "~POUT"
            Case CStr(LineItem.ITMtype.PVC)
                Return "~VCOUPN"
            Case CStr(LineItem.ITMtype.PSC)
                Return "~SCOUPN"
            Case CStr(LineItem.ITMtype.PVD)
                Return "~VDSCNT"
            Case CStr(LineItem.ITMtype.RoALtax)
                Return "~ROALTX"
            Case Else
                Return invID
        End Select

    End Function

    Public Sub PrintGrid(ByRef pICustomerSalesHistory As PresentationModel.Interfaces.ICustomerSalesHistory) Implements IPrinter.PrintGrid

    End Sub
    ''' <summary>
    ''' Gift receipt: header, store and station, invoice line, the items with no prices, sales code,
    ''' store message and barcode. No totals or tenders print.
    ''' </summary>
    Public Sub PrintGiftRec(ByVal pSale As Sale) Implements IPrinter.PrintGiftRec
        If PrinterOn Then
            Call Open()
            Call CompanyPrint()
            Call StoreAndStationPrint()
            Call InvoiceNumberandDateTime(pSale)
            Call LinePrint()
            Call GiftRec(pSale)
            Call BarcodePrint(pSale)
            Printer.PrintNormal(PrinterStation.Receipt, vbCrLf + vbCrLf + vbCrLf + vbCrLf + vbCrLf)
            Call Close()
        End If

    End Sub
    ''' <summary>
    ''' Items and count print only while the flag is True, as in NonLayawayNormal.
    ''' </summary>
    Private Sub GiftRec(ByVal pSale As Sale)
        If reprintNoLineItems Then
            Call LineItemGiftRec(pSale)
            Call ItemCountPrint(pSale)
            Call LinePrint()
        End If

        Call SalesCodePrint()
        Printer.PrintNormal(PrinterStation.Receipt, Left + Configuration.StoreSettings.getInstance().ReciptMessage + vbCrLf)
    End Sub

    ''' <summary>
    ''' Lists each item as the quantity right-aligned in 6 and the SL or item ID left-aligned in 9,
    ''' with no price, then the description, optional sub-description and notes as LineItemPrint
    ''' does.
    ''' </summary>
    Public Sub LineItemGiftRec(ByVal pSale As Sale)
        Dim lineData As String = ""

        For Each pLineItem As LineItem In pSale.getModelLineItems

            If (pLineItem.ListPrice < pLineItem.SalePrice) = False Then
                lineData = Left + Normal + ColumnPad(6, pLineItem.Qty, True) + "    "
                If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
                    lineData = lineData + ColumnPad(9, Trim(CorrectSL(pLineItem.SL)), False)
                Else
                    lineData = lineData + ColumnPad(9, Trim(pLineItem.Item.ItemID), False)
                End If
            Else
                lineData = Left + Normal + ColumnPad(6, pLineItem.Qty, True) + "    "
                If CAP.Configuration.StationSettings.getInstance.Printer.PrintSLorItemID = True Then
                    lineData = lineData + ColumnPad(9, Trim(CorrectSL(pLineItem.SL)), False)
                Else
                    lineData = lineData + ColumnPad(9, Trim(pLineItem.Item.ItemID), False)
                End If
            End If

            ' This text ends without a line feed, so the description that follows continues on the
            ' same printed line after its nine-space indent.
            Printer.PrintNormal(PrinterStation.Receipt, lineData)
            lineData = Left + Normal + ColumnPad(9, "", True) + pLineItem.Description + vbCrLf
            If CAP.Configuration.StationSettings.getInstance().Printer.PrintSubDesc Then
                lineData = lineData + Left + Normal + ColumnPad(9, "", True) + pLineItem.SubDescription + vbCrLf
            End If
            If CAP.Configuration.StationSettings.getInstance().Printer.ExtendedNotes Then
                Dim itemNotes As String = Notes.LoadNotes("I", pLineItem.SL + " " + "&")
                lineData = lineData + Left + Normal + ColumnPad(9, "", True) + itemNotes + vbCrLf
            End If
            Printer.PrintNormal(PrinterStation.Receipt, lineData)
        Next


    End Sub

End Class
End Namespace
