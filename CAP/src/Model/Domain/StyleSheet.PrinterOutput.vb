Namespace Model.Domain
Partial Public Class StyleSheet


    Partial Public Class cPrinterOutput

        ''' <summary>
        ''' Each caption is kept in a private auto-property, so only code inside cPrinterOutput,
        ''' including its other partial parts, can assign it. Outside callers get only the read-only
        ''' property that follows. A String auto-property starts as Nothing, so each caption returns
        ''' Nothing until it is assigned, and printing code has to allow for that.
        ''' </summary>
        Private Property pStoreNum() As String
        ''' <summary>
        ''' The getter hands back the stored string as it is. No trimming, padding or checking
        ''' happens on the way out, so any width or layout needs are up to the code that prints it.
        ''' Every caption below repeats this pair of members. A new caption needs both the private
        ''' backing property and a getter that returns that same backing property.
        ''' </summary>
        Public ReadOnly Property StoreNum() As String
            Get
                Return pStoreNum
            End Get
        End Property

        ''' <summary>
        ''' Like StoreNum, StationNum holds plain String text. Whatever is assigned, leading zeros
        ''' or spaces included, comes back exactly as it was, because nothing here parses, converts
        ''' or compares it.
        ''' </summary>
        Private Property pStationNum() As String
        ''' <summary>
        ''' The property has a Get and no Set. An outside assignment such as StationNum = "x" fails
        ''' at compile time, and the only way to change the caption is through pStationNum.
        ''' </summary>
        Public ReadOnly Property StationNum() As String
            Get
                Return pStationNum
            End Get
        End Property

        ''' <summary>
        ''' The captions are independent of each other. Assigning pDiscountPriceAt changes no other
        ''' caption, and every getter in this class part reads only its own backing property.
        ''' </summary>
        Private Property pDiscountPriceAt() As String
        Public ReadOnly Property DiscountPriceAt() As String
            Get
                Return pDiscountPriceAt
            End Get
        End Property

        ''' <summary>
        ''' Every backing property is typed String, so a getter that returned a neighbour's value,
        ''' such as ItemsSold returning pSoldBy, would still compile. The link between each getter
        ''' and its backing property is kept by hand.
        ''' </summary>
        Private Property pItemsSold() As String
        Public ReadOnly Property ItemsSold() As String
            Get
                Return pItemsSold
            End Get
        End Property

        Private Property pSoldBy() As String
        Public ReadOnly Property SoldBy() As String
            Get
                Return pSoldBy
            End Get
        End Property

        ''' <summary>
        ''' SubTotal, Tax and Total are three separately stored strings. None is worked out from the
        ''' others here, so nothing in this class keeps their contents consistent with one another.
        ''' </summary>
        Private Property pSubTotal() As String
        Public ReadOnly Property SubTotal() As String
            Get
                Return pSubTotal
            End Get
        End Property

        Private Property pTax() As String
        Public ReadOnly Property Tax() As String
            Get
                Return pTax
            End Get
        End Property

        Private Property pTotal() As String
        Public ReadOnly Property Total() As String
            Get
                Return pTotal
            End Get
        End Property

        ''' <summary>
        ''' ChangeDue is read-only text like the rest. Reading it, or any other getter, has no side
        ''' effect, so printing code may read the same caption any number of times and in any order.
        ''' </summary>
        Private Property pChangeDue() As String
        Public ReadOnly Property ChangeDue() As String
            Get
                Return pChangeDue
            End Get
        End Property

        Private Property pYouSaved() As String
        Public ReadOnly Property YouSaved() As String
            Get
                Return pYouSaved
            End Get
        End Property

        ''' <summary>
        ''' Because .NET strings are immutable, a caller holding the value returned by Signature
        ''' cannot alter what later readers of the property get back.
        ''' </summary>
        Private Property pSignature() As String
        Public ReadOnly Property Signature() As String
            Get
                Return pSignature
            End Get
        End Property

        Private Property pPickList() As String
        Public ReadOnly Property PickList() As String
            Get
                Return pPickList
            End Get
        End Property

        Private Property pPayment() As String
        Public ReadOnly Property Payment() As String
            Get
                Return pPayment
            End Get
        End Property

        ''' <summary>
        ''' LayawayBalance is a String, not a numeric or currency type. No formatting, rounding or
        ''' culture handling is applied when it is read.
        ''' </summary>
        Private Property pLayawayBalance() As String
        Public ReadOnly Property LayawayBalance() As String
            Get
                Return pLayawayBalance
            End Get
        End Property

        ''' <summary>
        ''' TendersTypes is used exactly as spelled. Any code that binds to it by name must match
        ''' this spelling, and the backing name differs only by the leading p.
        ''' </summary>
        Private Property pTendersTypes() As String
        Public ReadOnly Property TendersTypes() As String
            Get
                Return pTendersTypes
            End Get
        End Property

        Private Property pSalesSummary() As String
        Public ReadOnly Property SalesSummary() As String
            Get
                Return pSalesSummary
            End Get
        End Property

        ''' <summary>
        ''' GrossSalesNonTaxed and GrossSalesTaxed are separate captions with no shared state.
        ''' Setting one leaves the other at its own value, which may still be Nothing.
        ''' </summary>
        Private Property pGrossSalesNonTaxed() As String
        Public ReadOnly Property GrossSalesNonTaxed() As String
            Get
                Return pGrossSalesNonTaxed
            End Get
        End Property

        Private Property pLessDollarDisc() As String
        Public ReadOnly Property LessDollarDisc() As String
            Get
                Return pLessDollarDisc
            End Get
        End Property

        Private Property pLessReturned() As String
        Public ReadOnly Property LessReturned() As String
            Get
                Return pLessReturned
            End Get
        End Property

        Private Property pTotalNonTaxed() As String
        Public ReadOnly Property TotalNonTaxed() As String
            Get
                Return pTotalNonTaxed
            End Get
        End Property

        Private Property pGrossSalesTaxed() As String
        Public ReadOnly Property GrossSalesTaxed() As String
            Get
                Return pGrossSalesTaxed
            End Get
        End Property

        Private Property pTotalTaxed() As String
        Public ReadOnly Property TotalTaxed() As String
            Get
                Return pTotalTaxed
            End Get
        End Property

        ''' <summary>
        ''' TotalSales is not derived from GrossSalesTaxed, GrossSalesNonTaxed, LessDollarDisc,
        ''' LessReturned, TotalTaxed or TotalNonTaxed. No sum or difference among these captions is
        ''' computed in this class part.
        ''' </summary>
        Private Property pTotalSales() As String
        Public ReadOnly Property TotalSales() As String
            Get
                Return pTotalSales
            End Get
        End Property

        Private Property pSalesTaxCollected() As String
        Public ReadOnly Property SalesTaxCollected() As String
            Get
                Return pSalesTaxCollected
            End Get
        End Property

        ''' <summary>
        ''' SalesTaxCollected and TotalSalesTax are distinct properties with distinct backing
        ''' stores. Assigning one does not fill in the other.
        ''' </summary>
        Private Property pTotalSalesTax() As String
        Public ReadOnly Property TotalSalesTax() As String
            Get
                Return pTotalSalesTax
            End Get
        End Property

        Private Property pTotalIncome() As String
        Public ReadOnly Property TotalIncome() As String
            Get
                Return pTotalIncome
            End Get
        End Property

        Private Property pSalesOnAccount() As String
        Public ReadOnly Property SalesOnAccount() As String
            Get
                Return pSalesOnAccount
            End Get
        End Property

        Private Property pBalanceOnAccount() As String
        Public ReadOnly Property BalanceOnAccount() As String
            Get
                Return pBalanceOnAccount
            End Get
        End Property

        Private Property pPaidOut() As String
        Public ReadOnly Property PaidOut() As String
            Get
                Return pPaidOut
            End Get
        End Property

        Private Property pReceivedOnAccount() As String
        Public ReadOnly Property ReceivedOnAccount() As String
            Get
                Return pReceivedOnAccount
            End Get
        End Property

        Private Property pReceivedOnLayaway() As String
        Public ReadOnly Property ReceivedOnLayaway() As String
            Get
                Return pReceivedOnLayaway
            End Get
        End Property

        Private Property pLayawaysRedeemedOrCancelled() As String
        Public ReadOnly Property LayawaysRedeemedOrCancelled() As String
            Get
                Return pLayawaysRedeemedOrCancelled
            End Get
        End Property

        ''' <summary>
        ''' TotalInDrawer is stored text, like the captions before it. It is not calculated from
        ''' PaidOut, ReceivedOnAccount, ReceivedOnLayaway or any other value in this class.
        ''' </summary>
        Private Property pTotalInDrawer() As String
        Public ReadOnly Property TotalInDrawer() As String
            Get
                Return pTotalInDrawer
            End Get
        End Property

        Private Property pWorkOrder() As String
        Public ReadOnly Property WorkOrder() As String
            Get
                Return pWorkOrder
            End Get
        End Property

        Private Property pTerms() As String
        Public ReadOnly Property Terms() As String
            Get
                Return pTerms
            End Get
        End Property

        ''' <summary>
        ''' Quote is an ordinary property name here. Each read simply returns pQuote, and nothing in
        ''' this class part assigns any backing property.
        ''' </summary>
        Private Property pQuote() As String
        Public ReadOnly Property Quote() As String
            Get
                Return pQuote
            End Get
        End Property

        Private Property pSuspendedAs() As String
        Public ReadOnly Property SuspendedAs() As String
            Get
                Return pSuspendedAs
            End Get
        End Property

        Private Property pPreparedBy() As String
        Public ReadOnly Property PreparedBy() As String
            Get
                Return pPreparedBy
            End Get
        End Property

        Private Property pReceipt() As String
        Public ReadOnly Property Receipt() As String
            Get
                Return pReceipt
            End Get
        End Property

        Private Property pInvoice() As String
        Public ReadOnly Property Invoice() As String
            Get
                Return pInvoice
            End Get
        End Property

        ''' <summary>
        ''' Num follows the same pair pattern with a very short name. The empty parentheses declare
        ''' no parameters, so callers read it as Num or Num() with the same result.
        ''' </summary>
        Private Property pNum() As String
        Public ReadOnly Property Num() As String
            Get
                Return pNum
            End Get
        End Property

        ''' <summary>
        ''' Here the backing property is psDate and the public name is sDate. Both keep the s
        ''' prefix, unlike the other pairs, where only a p is added.
        ''' </summary>
        Private Property psDate() As String
        ''' <summary>
        ''' Date is a reserved word in Visual Basic because it names the Date type. A property
        ''' called plain Date would have to be written [Date] everywhere it is declared or used.
        ''' </summary>
        Public ReadOnly Property sDate() As String
            Get
                Return psDate
            End Get
        End Property

        Private Property pPage() As String
        Public ReadOnly Property Page() As String
            Get
                Return pPage
            End Get
        End Property

        Private Property pSold() As String
        Public ReadOnly Property Sold() As String
            Get
                Return pSold
            End Get
        End Property

        ''' <summary>
        ''' The backing property is pTo, but the public name is sTo rather than To. The two are
        ''' linked only by the getter's Return, not by a shared name. Renaming either one means
        ''' checking this getter.
        ''' </summary>
        Private Property pTo() As String
        ''' <summary>
        ''' To is a reserved word in Visual Basic, used in For ... To loops and in array bounds. A
        ''' property named plain To would need brackets, written [To].
        ''' </summary>
        Public ReadOnly Property sTo() As String
            Get
                Return pTo
            End Get
        End Property

        Private Property pShip() As String
        Public ReadOnly Property Ship() As String
            Get
                Return pShip
            End Get
        End Property

        Private Property pQty() As String
        Public ReadOnly Property Qty() As String
            Get
                Return pQty
            End Get
        End Property

        ''' <summary>
        ''' ItemNum and ItemID are two separate captions with separate backing properties. Neither
        ''' getter falls back to the other when its own value is Nothing.
        ''' </summary>
        Private Property pItemNum() As String
        Public ReadOnly Property ItemNum() As String
            Get
                Return pItemNum
            End Get
        End Property

        Private Property pDescription() As String
        Public ReadOnly Property Description() As String
            Get
                Return pDescription
            End Get
        End Property

        Private Property pUnitPrice() As String
        Public ReadOnly Property UnitPrice() As String
            Get
                Return pUnitPrice
            End Get
        End Property

        ''' <summary>
        ''' Line returns pLine unchanged. Because the property belongs to the class, code inside
        ''' cPrinterOutput that means this property is read with Line or Me.Line.
        ''' </summary>
        Private Property pLine() As String
        Public ReadOnly Property Line() As String
            Get
                Return pLine
            End Get
        End Property

        Private Property pItemID() As String
        Public ReadOnly Property ItemID() As String
            Get
                Return pItemID
            End Get
        End Property

        ''' <summary>
        ''' LocBack and LocFront are independent strings. Setting one has no effect on the other,
        ''' and reading either returns Nothing until it is assigned.
        ''' </summary>
        Private Property pLocBack() As String
        Public ReadOnly Property LocBack() As String
            Get
                Return pLocBack
            End Get
        End Property

        Private Property pLocFront() As String
        Public ReadOnly Property LocFront() As String
            Get
                Return pLocFront
            End Get
        End Property

        Private Property pPulled() As String
        Public ReadOnly Property Pulled() As String
            Get
                Return pPulled
            End Get
        End Property

        Private Property pLayawaySummary() As String
        Public ReadOnly Property LayawaySummary() As String
            Get
                Return pLayawaySummary
            End Get
        End Property

        ''' <summary>
        ''' Amount, like every caption, is text and not a number. Arithmetic on it would first need
        ''' a conversion, and no such conversion happens in this class.
        ''' </summary>
        Private Property pAmount() As String
        Public ReadOnly Property Amount() As String
            Get
                Return pAmount
            End Get
        End Property

        Private Property pWhichIs() As String
        Public ReadOnly Property WhichIs() As String
            Get
                Return pWhichIs
            End Get
        End Property

        ''' <summary>
        ''' Discount is stored apart from DiscountPriceAt and LessDollarDisc. The three share no
        ''' backing property, so each must be assigned on its own.
        ''' </summary>
        Private Property pDiscount() As String
        Public ReadOnly Property Discount() As String
            Get
                Return pDiscount
            End Get
        End Property

    End Class

End Class
End Namespace
