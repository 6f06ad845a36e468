' Turns sections of a CAP.PresentationModel.StyleSheet.XMLStyleSheet into read-only objects nested
' in StyleSheet, one class per section. Each constructor reads its section from XMLClass, copies
' the strings into private backing properties, and builds a cButton for each button entry from
' that entry, the directory and the font. Each public getter only returns what the constructor
' stored, so these objects do not change unless a caller replaces one of the settable cButton
' properties. Nothing is shared between the classes beyond the font and directory each caller
' passes in. The XMLStyleSheet section a class reads must not be Nothing, or its constructor
' throws NullReferenceException on the first member access.
Imports System
Imports System.IO
Imports System.Data.SqlClient
Imports CAP.DomainModel
Imports System.Xml.Serialization
Imports CAP.ViewModel

Namespace Model.Domain
Partial Public Class StyleSheet

#Region " Printer Output      Properties "


    Partial Public Class cPrinterOutput

        ''' <summary>
        ''' Copies every PrinterOutput value verbatim into its matching field, with no trimming,
        ''' defaulting or Nothing checks. An empty or absent value in the XML object therefore
        ''' reaches the printed output unchanged. XMLClass is passed ByRef but is only read here.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pStoreNum = XMLClass.PrinterOutput.StoreNum
            pStationNum = XMLClass.PrinterOutput.StationNum
            pDiscountPriceAt = XMLClass.PrinterOutput.DiscountPriceAt
            pItemsSold = XMLClass.PrinterOutput.ItemsSold
            pSoldBy = XMLClass.PrinterOutput.SoldBy
            pSubTotal = XMLClass.PrinterOutput.SubTotal
            pTax = XMLClass.PrinterOutput.Tax
            pTotal = XMLClass.PrinterOutput.Total
            ' The change-due label a receipt prints beside the change.
            pChangeDue = XMLClass.PrinterOutput.ChangeDue
            pYouSaved = XMLClass.PrinterOutput.YouSaved
            pSignature = XMLClass.PrinterOutput.Signature
            pPickList = XMLClass.PrinterOutput.PickList
            pPayment = XMLClass.PrinterOutput.Payment
            pLayawayBalance = XMLClass.PrinterOutput.LayawayBalance
            pTendersTypes = XMLClass.PrinterOutput.TendersTypes
            pSalesSummary = XMLClass.PrinterOutput.SalesSummary
            pGrossSalesNonTaxed = XMLClass.PrinterOutput.GrossSalesNonTaxed
            pLessDollarDisc = XMLClass.PrinterOutput.LessDollarDisc
            pLessReturned = XMLClass.PrinterOutput.LessReturned
            pTotalNonTaxed = XMLClass.PrinterOutput.TotalNonTaxed
            pGrossSalesTaxed = XMLClass.PrinterOutput.GrossSalesTaxed
            pTotalTaxed = XMLClass.PrinterOutput.TotalTaxed
            pTotalSales = XMLClass.PrinterOutput.TotalSales
            pSalesTaxCollected = XMLClass.PrinterOutput.SalesTaxCollected
            pTotalSalesTax = XMLClass.PrinterOutput.TotalSalesTax
            pTotalIncome = XMLClass.PrinterOutput.TotalIncome
            pSalesOnAccount = XMLClass.PrinterOutput.SalesOnAccount
            pBalanceOnAccount = XMLClass.PrinterOutput.BalanceOnAccount
            pPaidOut = XMLClass.PrinterOutput.PaidOut
            pReceivedOnAccount = XMLClass.PrinterOutput.ReceivedOnAccount
            pReceivedOnLayaway = XMLClass.PrinterOutput.ReceivedOnLayaway
            pLayawaysRedeemedOrCancelled = XMLClass.PrinterOutput.LayawaysRedeemedOrCancelled
            pTotalInDrawer = XMLClass.PrinterOutput.TotalInDrawer
            pWorkOrder = XMLClass.PrinterOutput.WorkOrder
            pTerms = XMLClass.PrinterOutput.Terms
            pQuote = XMLClass.PrinterOutput.Quote
            pSuspendedAs = XMLClass.PrinterOutput.SuspendedAs
            pPreparedBy = XMLClass.PrinterOutput.PreparedBy
            pReceipt = XMLClass.PrinterOutput.Receipt
            pInvoice = XMLClass.PrinterOutput.Invoice
            pNum = XMLClass.PrinterOutput.Num
            ' Date and To are Visual Basic keywords, so the XML members are named sDate and sTo.
            ' Keep these two pairings intact when renaming either side.
            psDate = XMLClass.PrinterOutput.sDate
            pPage = XMLClass.PrinterOutput.Page
            pSold = XMLClass.PrinterOutput.Sold
            ' Reads sTo into pTo, the counterpart of the sDate to psDate mapping above.
            pTo = XMLClass.PrinterOutput.sTo
            pShip = XMLClass.PrinterOutput.Ship
            pQty = XMLClass.PrinterOutput.Qty
            pItemNum = XMLClass.PrinterOutput.ItemNum
            pDescription = XMLClass.PrinterOutput.Description
            pUnitPrice = XMLClass.PrinterOutput.UnitPrice
            pLine = XMLClass.PrinterOutput.Line
            pItemID = XMLClass.PrinterOutput.ItemID
            pLocBack = XMLClass.PrinterOutput.LocBack
            pLocFront = XMLClass.PrinterOutput.LocFront
            pPulled = XMLClass.PrinterOutput.Pulled
            pLayawaySummary = XMLClass.PrinterOutput.LayawaySummary
            pAmount = XMLClass.PrinterOutput.Amount
            pWhichIs = XMLClass.PrinterOutput.WhichIs
            ' Discount is the last value copied; a new PrinterOutput entry needs both a field and
            ' an assignment here, or it stays unset.
            pDiscount = XMLClass.PrinterOutput.Discount
        End Sub

    End Class

#End Region

#Region " Quote Choice Properties "
    ''' <summary>
    ''' Holds the quote-choice section: a title, a request-reference string and the Suspend, Print
    ''' and Email buttons, all built from the same font and directory.
    ''' </summary>
    Public Class cQuoteChoice
        Private Property pFont As Font
        ''' <summary>
        ''' Returns exactly the font passed to the constructor; the three buttons were built from
        ''' that same argument.
        ''' </summary>
        Public ReadOnly Property sFont As Font
            Get
                Return pFont
            End Get
        End Property
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property
        Private Property pRequestRef As String
        Public ReadOnly Property RequestRef As String
            Get
                Return pRequestRef
            End Get
        End Property
        ''' <summary>
        ''' The buttons are public read-write, unlike the strings, so a caller can swap one after
        ''' construction without going through the XML.
        ''' </summary>
        Public Property Suspend As cButton
        Public Property Print As cButton
        Public Property Email As cButton

        ''' <summary>
        ''' cButton takes its arguments as (entry, directory, font), the reverse of this
        ''' constructor's (XMLClass, font, directory); keep that order when adding buttons. The Me.
        ''' prefix on Suspend and Email makes no difference to what is assigned.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pFont = oFont
            pTitle = XMLClass.QuoteChoice.Title
            pRequestRef = XMLClass.QuoteChoice.RequestRef
            Me.Suspend = New cButton(XMLClass.QuoteChoice.Suspend, directory, oFont)
            Print = New cButton(XMLClass.QuoteChoice.Print, directory, oFont)
            Me.Email = New cButton(XMLClass.QuoteChoice.Email, directory, oFont)
        End Sub
    End Class

#End Region

#Region " Registration Properties "
    ''' <summary>
    ''' Holds the registration section's five strings and the font; it builds no buttons, so
    ''' directory is not read.
    ''' </summary>
    Public Class cRegistration
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                Return pFont
            End Get
        End Property
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property
        Private Property pUserName As String
        Public ReadOnly Property UserName As String
            Get
                Return pUserName
            End Get
        End Property
        ''' <summary>
        ''' Password, like Key below, is only the string found in the style sheet's Registration
        ''' section; this class neither checks it nor changes it.
        ''' </summary>
        Private Property pPassword As String
        Public ReadOnly Property Password As String
            Get
                Return pPassword
            End Get
        End Property
        Private Property pKey As String
        Public ReadOnly Property Key As String
            Get
                Return pKey
            End Get
        End Property
        Private Property pStation As String
        Public ReadOnly Property Station As String
            Get
                Return pStation
            End Get
        End Property

        ''' <summary>
        ''' Stores each Registration string as read, so a value that is Nothing in the XML object
        ''' stays Nothing here.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pFont = oFont
            pTitle = XMLClass.Registration.Title
            pUserName = XMLClass.Registration.UserName
            pPassword = XMLClass.Registration.Password
            pKey = XMLClass.Registration.Key
            pStation = XMLClass.Registration.Station
        End Sub
    End Class
#End Region

#Region " ROA Button Properties "
    ''' <summary>
    ''' Holds the ROA section: an OpenInvoice button plus six strings read only through getters.
    ''' </summary>
    Public Class cROA
        ''' <summary>
        ''' Settable, unlike the strings, so callers can replace the button after construction.
        ''' </summary>
        Public Property OpenInvoice As cButton
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                Return pFont
            End Get
        End Property
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property
        Private Property pARCode As String
        Public ReadOnly Property ARCode As String
            Get
                Return pARCode
            End Get
        End Property
        Private Property pBalance As String
        Public ReadOnly Property Balance As String
            Get
                Return pBalance
            End Get
        End Property
        Private Property pName As String
        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property
        Private Property pPayAmount As String
        Public ReadOnly Property PayAmount As String
            Get
                Return pPayAmount
            End Get
        End Property
        Private Property pReference As String
        Public ReadOnly Property Reference As String
            Get
                Return pReference
            End Get
        End Property

        ''' <summary>
        ''' OpenInvoice is built before the strings are copied; the steps are independent, so the
        ''' order has no effect on the result.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pFont = oFont
            OpenInvoice = New cButton(XMLClass.ROA.OpenInvoice, directory, oFont)
            pTitle = XMLClass.ROA.Title
            pARCode = XMLClass.ROA.ARCode
            pBalance = XMLClass.ROA.Balance
            pName = XMLClass.ROA.Name
            pPayAmount = XMLClass.ROA.PayAmount
            pReference = XMLClass.ROA.Reference
        End Sub
    End Class

#End Region

#Region " Selecting Return Properties "
    ''' <summary>
    ''' Holds the return-selection title and six option strings, Op then Op1 through Op5; unlike its
    ''' neighbours it keeps no font and builds no buttons.
    ''' </summary>
    Public Class cSelReturn
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property
        ''' <summary>
        ''' Op is the first of the six options and carries no number; Op1 through Op5 follow it.
        ''' </summary>
        Private Property pOp As String
        Public ReadOnly Property Op As String
            Get
                Return pOp
            End Get
        End Property
        Private Property pOp1 As String
        Public ReadOnly Property Op1 As String
            Get
                Return pOp1
            End Get
        End Property
        Private Property pOp2 As String
        Public ReadOnly Property Op2 As String
            Get
                Return pOp2
            End Get
        End Property
        Private Property pOp3 As String
        Public ReadOnly Property Op3 As String
            Get
                Return pOp3
            End Get
        End Property
        Private Property pOp4 As String
        Public ReadOnly Property Op4 As String
            Get
                Return pOp4
            End Get
        End Property
        Private Property pOp5 As String
        Public ReadOnly Property Op5 As String
            Get
                Return pOp5
            End Get
        End Property

        ''' <summary>
        ''' Maps the lower-case XML members op through op5 one-to-one onto Op through Op5, in order;
        ''' neither oFont nor directory is read.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pTitle = XMLClass.SelReturn.Title
            pOp = XMLClass.SelReturn.op
            pOp1 = XMLClass.SelReturn.op1
            pOp2 = XMLClass.SelReturn.op2
            pOp3 = XMLClass.SelReturn.op3
            pOp4 = XMLClass.SelReturn.op4
            pOp5 = XMLClass.SelReturn.op5
        End Sub
    End Class
#End Region

#Region " Serial Code Properties "
    ''' <summary>
    ''' Holds the serial-code section: the bReturn, Help and AutoSel buttons, three strings read
    ''' from the XML's label members, and a HelpSite string.
    ''' </summary>
    Public Class cSertialCode
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                Return pFont
            End Get
        End Property
        Public Property bReturn As cButton
        Public Property Help As cButton
        Public Property AutoSel As cButton
        ''' <summary>
        ''' The backing names are spelled pLable while the public getters use Label; both spellings
        ''' must be kept consistent when editing the pairs.
        ''' </summary>
        Private Property pLableSerialCode As String
        Public ReadOnly Property LabelSerialCode As String
            Get
                Return pLableSerialCode
            End Get
        End Property
        Private Property pLableNeeded As String
        Public ReadOnly Property LabelNeeded As String
            Get
                Return pLableNeeded
            End Get
        End Property
        Private Property pLableCurrent As String
        Public ReadOnly Property LabelCurrent As String
            Get
                Return pLableCurrent
            End Get
        End Property
        ''' <summary>
        ''' HelpSite is passed through as read from the XML, with no check of its form.
        ''' </summary>
        Private Property pHelpSite As String
        Public ReadOnly Property HelpSite As String
            Get
                Return pHelpSite
            End Get
        End Property

        ''' <summary>
        ''' Builds the three buttons first, then copies the strings; the XML members
        ''' labelSerialCode, labelNeeded and labelCurrent feed LabelSerialCode, LabelNeeded and
        ''' LabelCurrent.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pFont = oFont
            bReturn = New cButton(XMLClass.SerialCode.bReturn, directory, oFont)
            Help = New cButton(XMLClass.SerialCode.Help, directory, oFont)
            AutoSel = New cButton(XMLClass.SerialCode.AutoSel, directory, oFont)
            pLableSerialCode = XMLClass.SerialCode.labelSerialCode
            pLableNeeded = XMLClass.SerialCode.labelNeeded
            pLableCurrent = XMLClass.SerialCode.labelCurrent
            pHelpSite = XMLClass.SerialCode.HelpSite
        End Sub
    End Class

#End Region

#Region " Ship To Properties "
    ''' <summary>
    ''' Holds the ship-to section: a title, a save-address string and the Nex and Prev buttons.
    ''' </summary>
    Public Class cShipTo
        Private Property pFont As Font
        Public ReadOnly Property sFont As Font
            Get
                Return pFont
            End Get
        End Property
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property
        Private Property pSaveAddress As String
        Public ReadOnly Property SaveAddress As String
            Get
                Return pSaveAddress
            End Get
        End Property
        ''' <summary>
        ''' Nex and Prev are public read-write, so callers may replace them; the strings are fixed
        ''' once the constructor has run.
        ''' </summary>
        Public Property Nex As cButton
        Public Property Prev As cButton

        ''' <summary>
        ''' Builds Prev before Nex, though neither depends on the other; the font is stored first so
        ''' sFont matches what both buttons received.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, oFont As Font, directory As String)
            pFont = oFont
            Prev = New cButton(XMLClass.ShipTo.Prev, directory, oFont)
            Nex = New cButton(XMLClass.ShipTo.Nex, directory, oFont)
            pTitle = XMLClass.ShipTo.Title
            pSaveAddress = XMLClass.ShipTo.SaveAddress
        End Sub
    End Class

#End Region

#Region " Suspend Properties "
    Partial Public Class cSuspend
        ''' <summary>
        ''' Declares this class's PickList, PrintGrid and Dele buttons as public read-write
        ''' properties; this class has no constructor, so nothing here assigns them.
        ''' </summary>
        Public Property PickList As cButton
        Public Property PrintGrid As cButton
        Public Property Dele As cButton
        ''' <summary>
        ''' Private, with no getter in this class, so code outside it cannot read this font.
        ''' </summary>
        Private Property pFont As Font
    End Class
#End Region

End Class
End Namespace
