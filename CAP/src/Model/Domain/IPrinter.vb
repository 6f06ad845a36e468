Imports CAP.PresentationModel.Interfaces

Namespace Model.Domain
''' <summary>
''' A receipt or report printer in a PrinterContainer slot: OposPrinter or WinPrinter.
''' </summary>
Public Interface IPrinter
    ''' <summary>
    ''' Read-only here, so callers can only check the printer's state, and setting it is left to
    ''' each implementing printer.
    ''' </summary>
    ReadOnly Property PrinterOn() As Boolean
    Sub Open()
    Sub Close()
    Sub PrintSale(ByVal pSale As Sale)
    Sub PrintSaleEDCCopy(ByVal pSale As Sale, ByVal LineItem As Boolean, ByVal EDCPrintOption As Boolean)
    Sub PrintSaleLayaway(ByVal pSale As Sale)
    Sub PrintSaleLayawaySig(ByVal pSale As Sale, ByVal LineItem As Boolean)
    Sub PrintSaleOnAccountCopy(ByVal pSale As Sale, ByVal LineItem As Boolean)
    Sub PrintSaleReturnCopy(ByVal pSale As Sale, ByVal LineItem As Boolean)
    Sub PrintSaleTaxExcemptCopy(ByVal pSale As Sale, ByVal LineItem As Boolean)
    Sub PrintGiftRec(ByVal pSale As Sale)
    Sub PrintPickList(ByVal pSale As Sale)
    ''' <summary>
    ''' Unlike the other print methods, a quote is passed only as a reference string, not as a Sale.
    ''' </summary>
    Sub PrintQuote(ByVal referance As String)
    ''' <summary>
    ''' Takes no argument, so what it saves must come from the implementer's own state.
    ''' </summary>
    Sub SaveWorkOrder()
    ''' <summary>
    ''' ByRef lets an implementation replace the caller's report object, not only read it.
    ''' </summary>
    Sub printCashDrawerReport(ByRef IDrawer As ICashDrawerReport)
    Sub printCashDrawerReportSummary(ByRef IDrawer As ICashDrawerReport)
    Sub PrintGrid(ByRef pICustomerSalesHistory As ICustomerSalesHistory)
End Interface
End Namespace
