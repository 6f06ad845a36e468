' Sends each kind of printed output (sales and gift receipts, layaway and signature copies, pick
' lists, quotes, work orders, cash drawer reports and history grids) to a printer chosen per job
' from stored settings. On first use a single lazily created instance reads the configured
' printers from the sections PRINTER0, PRINTER1 and so on. It also reads, for each job type, an
' index stored under the key "ArrayLocation". Each shared print method gets that instance and the
' PrinterContainer instance, checks that slot 0 holds a printer, then calls the printer at that
' job's index. PrintSale also decides which extra signature copies to print from the sale's
' tenders, line items and taxes and from store settings.
Imports CAP.Model.Domain
Imports CAP.PresentationModel
Imports CAP.PresentationModel.Interfaces

Namespace Model.Domain

    Public Class PrinterFunctions

        ''' <summary>
        ''' The one instance, created by getInstance and then reused by every shared print method.
        ''' </summary>
        Private Shared Property pPrinterFunctions As PrinterFunctions
        ''' <summary>
        ''' PrinterName and PrinterType are filled in step by SetupPrinterList, so index n in both
        ''' comes from the same PRINTERn section.
        ''' </summary>
        Private Property PrinterName As List(Of String)

        Private Property PrinterType As List(Of String)

        ''' <summary>
        ''' This and the Integer properties below each hold an index into PrinterContainer.Printer
        ''' for one job type. An unset setting leaves 0, so that job goes to the printer in slot 0.
        ''' </summary>
        Private Property Balance As Integer

        Private Property CashSales As Integer

        Private Property ChargeSales As Integer

        Private Property EDCCopy As Integer

        Private Property Graphs As Integer

        Private Property History As Integer

        Private Property Layaway As Integer

        Private Property Lists As Integer

        Private Property OnAccountReceived As Integer

        Private Property PackingList As Integer

        Private Property PickList As Integer

        Private Property PO As Integer

        Private Property Quote As Integer

        Private Property Reports As Integer

        Private Property SecondCopy As Integer

        Private Property SwitchPrinter As Integer

        Private Property Tags As Integer

        Private Property ThirdCopy As Integer

        Private Property Ticket As Integer

        Private Property WorkOrder As Integer

        ''' <summary>
        ''' Lock object that keeps getInstance from building two instances when threads race on
        ''' first use.
        ''' </summary>
        Private Shared classLocker As New Object()

        ''' <summary>
        ''' Checks for the instance twice. The outer check skips the lock once the instance exists.
        ''' The inner check, made under the lock, stops a second thread that was waiting from
        ''' building another instance.
        ''' </summary>
        Public Shared Function getInstance() As PrinterFunctions
            If pPrinterFunctions Is Nothing Then
                SyncLock (classLocker)
                    If pPrinterFunctions Is Nothing Then
                        pPrinterFunctions = New PrinterFunctions()
                    End If
                End SyncLock
            End If
            Return pPrinterFunctions
        End Function

        ''' <summary>
        ''' Runs once, from getInstance. It builds the printer list first, then reads each job's
        ''' slot index. CInt throws on text that is not numeric, so one bad ArrayLocation value
        ''' makes construction and getInstance fail. A decimal string is rounded, so "1.6" gives
        ''' slot 2.
        ''' </summary>
        Private Sub New()
            SetupPrinterList()

            Dim s As String = GetSetting("CAP Settings", "Balance PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Balance = CInt(s)
            Else
                ' Nothing converted to Integer is 0, so a blank or missing setting routes this job
                ' to Printer(0). Each Else branch below works the same way.
                Balance = Nothing
            End If
            s = GetSetting("CAP Settings", "Cash Sales PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                CashSales = CInt(s)
            Else
                CashSales = Nothing
            End If
            s = GetSetting("CAP Settings", "Charge Sales PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                ChargeSales = CInt(s)
            Else
                ChargeSales = Nothing
            End If
            s = GetSetting("CAP Settings", "EDC Copy PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                EDCCopy = CInt(s)
            Else
                EDCCopy = Nothing
            End If
            s = GetSetting("CAP Settings", "Graphs PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Graphs = CInt(s)
            Else
                Graphs = Nothing
            End If
            s = GetSetting("CAP Settings", "History PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                History = CInt(s)
            Else
                History = Nothing
            End If
            s = GetSetting("CAP Settings", "Layaway PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Layaway = CInt(s)
            Else
                Layaway = Nothing
            End If
            s = GetSetting("CAP Settings", "Lists PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Lists = CInt(s)
            Else
                Lists = Nothing
            End If
            s = GetSetting("CAP Settings", "OnAccount Received PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                OnAccountReceived = CInt(s)
            Else
                OnAccountReceived = Nothing
            End If
            s = GetSetting("CAP Settings", "Packing List PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                PackingList = CInt(s)
            Else
                PackingList = Nothing
            End If
            s = GetSetting("CAP Settings", "Pick List PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                PickList = CInt(s)
            Else
                PickList = Nothing
            End If
            s = GetSetting("CAP Settings", "PO PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                PO = CInt(s)
            Else
                PO = Nothing
            End If
            s = GetSetting("CAP Settings", "Quote PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Quote = CInt(s)
            Else
                Quote = Nothing
            End If
            s = GetSetting("CAP Settings", "Reports PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Reports = CInt(s)
            Else
                Reports = Nothing
            End If
            s = GetSetting("CAP Settings", "Second Copy PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                SecondCopy = CInt(s)
            Else
                SecondCopy = Nothing
            End If
            s = GetSetting("CAP Settings", "Switch Printer at Tender Screen to PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                SwitchPrinter = CInt(s)
            Else
                SwitchPrinter = Nothing
            End If
            s = GetSetting("CAP Settings", "Tags PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Tags = CInt(s)
            Else
                Tags = Nothing
            End If
            s = GetSetting("CAP Settings", "Third Copy PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                ThirdCopy = CInt(s)
            Else
                ThirdCopy = Nothing
            End If
            s = GetSetting("CAP Settings", "TicketPrinter PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                Ticket = CInt(s)
            Else
                Ticket = Nothing
            End If
            s = GetSetting("CAP Settings", "Work Order PRINTER", "ArrayLocation")
            If Trim(s) <> "" Then
                WorkOrder = CInt(s)
            Else
                WorkOrder = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Reads PRINTER0, PRINTER1 and so on in order and stops at the first section whose
        ''' PrinterName is empty. With PRINTER0 and PRINTER2 set but PRINTER1 blank, only PRINTER0
        ''' is listed. Both lists are replaced each time this runs.
        ''' </summary>
        Private Sub SetupPrinterList()
            Dim i As Integer = 0
            PrinterName = New List(Of String)
            PrinterType = New List(Of String)
            Do While True
                Dim defaultText As String = "PRINTER" & i
                Dim PrinterNameSub As String = GetSetting("CAP Settings", defaultText, "PrinterName")
                Dim PrinterTypeSub As String = GetSetting("CAP Settings", defaultText, "PrinterType")

                ' Only the name ends the scan, so an entry with a name but an empty type is still
                ' added.
                If PrinterNameSub = "" Then
                    Exit Sub
                End If

                PrinterName.Add(PrinterNameSub)
                PrinterType.Add(PrinterTypeSub)
                i = i + 1
            Loop

        End Sub

        ''' <summary>
        '''   Prints the Gift Recipt
        ''' </summary>
        Public Shared Function PrintGiftRec(pSale As Sale) As Boolean

            ' Uses the CashSales slot both for the on check and for printing the gift receipt.
            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            ' If slot 0 is Nothing, no printer is set up: nothing prints and the function still
            ' returns True, as in PrintSale.
            If printers.Printer(0) IsNot Nothing Then
                'Check to see if the Sales printer is on
                If Not printers.Printer(printerFunctions.CashSales).PrinterOn Then
                    ' The only False result. It means a printer is set up but the sales printer is
                    ' off, and nothing was printed.
                    Return False
                End If
            End If

            ' The slot-0 check is repeated here because the on check above is skipped when no
            ' printer is set up.
            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.CashSales).PrintGiftRec(pSale)

            Return True
        End Function

        ''' <summary>
        ''' Returns False only when a printer is set up and the CashSales printer is off. Otherwise
        ''' it returns True, whether a layaway receipt, a normal receipt with copies, or nothing at
        ''' all was printed.
        ''' </summary>
        Public Shared Function PrintSale(pSale As Sale) As Boolean
            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim _layaway As Layaway
            Dim tender As Tender
            Dim printerFunctions As PrinterFunctions
            printerFunctions = PrinterFunctions.getInstance()

            ' This one store setting is passed to every signature copy printed below.
            Dim PrintNoLineItems As Boolean = False
            If CAP.Configuration.StoreSettings.getInstance.PrintSignCopyNoLineItems Then
                PrintNoLineItems = True
            Else
                PrintNoLineItems = False
            End If

            Dim boolPrintReceipt As Boolean
            Dim boolHASCHARGEBLICK As Boolean
            Dim boolHasOnAccount As Boolean
            Dim boolReturnItems As Boolean
            Dim boolTaxExcempt As Boolean


            ' boolPrintReceipt starts False, so when slot 0 is empty it is never set, nothing
            ' prints, and the method still returns True.
            If printers.Printer(0) IsNot Nothing Then
                'Check to see if the Sales printer is on
                If printers.Printer(printerFunctions.CashSales).PrinterOn Then
                    If pSale.HoldReference IsNot Nothing Then
                        ' A hold reference starting with "Internal" is handled like a sale with no
                        ' hold and gets the normal receipt path.
                        If pSale.HoldReference.StartsWith("Internal") Then
                            boolPrintReceipt = True
                        Else
                            _layaway = New Layaway(pSale.HoldReference)
                            If _layaway IsNot Nothing Then
                                ' A layaway sale prints its receipt and optional signature copy on
                                ' the Layaway slot. It then skips every copy in the receipt block
                                ' below: card, on-account, return and tax-exempt.
                                boolPrintReceipt = False
                                'Print the orginal layaway receipt
                                printers.Printer(printerFunctions.Layaway).PrintSaleLayaway(pSale)
                                ' Any setting value other than exactly "No" turns the layaway
                                ' signature copy on. The same test guards the on-account, return
                                ' and tax-exempt copies below.
                                If Not CAP.Configuration.StoreSettings.getInstance.PrintSignCopyLayawayReci = "No" Then
                                    'Print the signture copy.
                                    printers.Printer(printerFunctions.Layaway).PrintSaleLayawaySig(pSale, PrintNoLineItems)
                                End If
                            Else
                                boolPrintReceipt = True
                            End If

                        End If
                    Else
                        boolPrintReceipt = True
                    End If
                Else
                    Return False
                End If
            End If

            If boolPrintReceipt Then
                ' Each flag is cleared before the scans below set it.
                boolHASCHARGEBLICK = False
                boolHasOnAccount = False
                boolReturnItems = False
                boolTaxExcempt = False

                'Depending on config, print Return Recipt and/or On Account
                'First, Figure out what reciepts we need to print.
                For Each tender In pSale.lstTender
                    ' Every tender is looked at, so an "ON ACCOUNT" tender sets boolHasOnAccount
                    ' whether it comes before or after a card tender.
                    ' Both "MASTERCARD" and "MASTER CARD" count as card tenders.
                    If tender.PaymentType = "EDC" Or tender.PaymentType = "EBT" Or tender.PaymentType = "JCB" Or tender.PaymentType = "VISA" Or tender.PaymentType = "DISCOVER" Or tender.PaymentType = "MASTERCARD" Or tender.PaymentType = "MASTER CARD" Then
                        boolHASCHARGEBLICK = True
                    ElseIf tender.PaymentType = "ON ACCOUNT" Then
                        boolHasOnAccount = True
                    End If
                Next

                ' The return copy is considered only when its setting allows it. One line item
                ' with a negative quantity, such as Qty -1, is enough to print it.
                If Not CAP.Configuration.StoreSettings.getInstance.PrintSignCopyReturnReci = "No" Then
                    For Each _lineItem In pSale.getLineItems
                        If _lineItem.Qty < 0 Then boolReturnItems = True
                    Next
                End If

                If Not CAP.Configuration.StoreSettings.getInstance.PrintSignCopyTaxExcemptReci = "No" Then
                    For Each _Tax In pSale.lstTaxes
                        ' The tax code is compared as text, so a code that converts to "0" marks
                        ' the sale as tax exempt.
                        If CStr(_Tax.Code) = "0" Then boolTaxExcempt = True
                    Next
                End If

                'Print the orginal Receipt
                printers.Printer(printerFunctions.CashSales).PrintSale(pSale)

                ' Any card tender prints the EDC copy on the EDCCopy slot. The last argument is
                ' True once any tender has a ResultCode and a TenderType whose PrintReceipt is
                ' set. The loop stops at the first such tender.
                If boolHASCHARGEBLICK Then
                    Dim boolCHARGEBLICKPrintReceipt As Boolean = False
                    For Each tender In pSale.lstTender
                        If tender.ResultCode <> Nothing And CAP.Configuration.TenderType.Instance(tender.PaymentType).PrintReceipt Then
                            boolCHARGEBLICKPrintReceipt = True
                            Exit For
                        End If
                    Next
                    printers.Printer(printerFunctions.EDCCopy).PrintSaleEDCCopy(pSale, PrintNoLineItems, boolCHARGEBLICKPrintReceipt)
                End If

                ' Unlike the return and tax-exempt copies, this setting is checked after the
                ' tender scan. The copy needs both the setting and an ON ACCOUNT tender.
                If Not CAP.Configuration.StoreSettings.getInstance.PrintSignCopyChargeOnAccountReci = "No" Then
                    If boolHasOnAccount Then
                        printers.Printer(printerFunctions.OnAccountReceived).PrintSaleOnAccountCopy(pSale, PrintNoLineItems)
                    End If
                End If


                ' Return and tax-exempt copies print on the CashSales slot, after the original
                ' receipt and any EDC and on-account copies.
                If boolReturnItems Then
                    printers.Printer(printerFunctions.CashSales).PrintSaleReturnCopy(pSale, PrintNoLineItems)
                End If

                If boolTaxExcempt Then
                    printers.Printer(printerFunctions.CashSales).PrintSaleTaxExcemptCopy(pSale, PrintNoLineItems)
                End If

            End If

            ' Reached both after printing and when no printer is set up.
            Return True
        End Function

        Public Shared Sub PrintPickList(ByRef pSale As Sale)

            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            'prints pick list; with no printer set up (slot 0 empty) nothing prints, as in PrintSale
            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.PickList).PrintPickList(pSale)
        End Sub


        Public Shared Sub PrintCashDrawerReportSummary(ByRef IDrawer As ICashDrawerReport)

            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            ' Cash drawer reports, both summary and full, use the Lists printer slot rather than
            ' Reports. Here and below, with no printer set up (slot 0 empty) nothing prints.
            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.Lists).printCashDrawerReportSummary(IDrawer)
        End Sub

        ''' <summary>
        ''' Passes only the quote reference string to the printer in the Quote slot.
        ''' </summary>
        Public Shared Sub PrintQuote(ByVal referance As String)

            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.Quote).PrintQuote(referance)
        End Sub

        ''' <summary>
        ''' Calls SaveWorkOrder with no arguments on the WorkOrder slot's printer. When no printer
        ''' is set up, nothing is saved.
        ''' </summary>
        Public Shared Sub SaveWorkOrder()
            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.WorkOrder).SaveWorkOrder()
        End Sub

        ''' <summary>
        ''' The full report goes to the same Lists slot as the summary.
        ''' </summary>
        Public Shared Sub printCashDrawerReport(ByRef IDrawer As ICashDrawerReport)
            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.Lists).printCashDrawerReport(IDrawer)
        End Sub

        ''' <summary>
        ''' The customer sales history grid goes to the Reports slot. Nothing prints if slot 0 is
        ''' empty.
        ''' </summary>
        Public Shared Sub printGrid(ByRef pICustomerSalesHistory As CAP.PresentationModel.Interfaces.ICustomerSalesHistory)
            Dim printers As PrinterContainer = PrinterContainer.Instance()
            Dim printerFunctions As PrinterFunctions = PrinterFunctions.getInstance()

            If printers.Printer(0) IsNot Nothing Then printers.Printer(printerFunctions.Reports).PrintGrid(pICustomerSalesHistory)
        End Sub

    End Class
End Namespace
