' Copies settings from the parsed XML stylesheet into StyleSheet's nested classes. The cMain
' constructor fills labels, colours, tax messages and the preview image from the Common and
' MainView sections. cStandardButtons builds the Accept, Cancel, Clear and Exit buttons from the
' StandardButtons section. cCancelTenders takes its title and grid headers from the cancelTenders
' section. Each class keeps the font it was given and exposes it read-only for callers.
Imports System.IO

Namespace Model.Domain
Partial Public Class StyleSheet
    Partial Public Class cMain

        ''' <summary>
        ''' Most values are copied as they are from the Common section; only the default image path
        ''' is put together here.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            Me.pBackGroundColor = XMLClass.Common.Background.Color
            Me.pcurrencyCode = XMLClass.Common.currencyCode
            Me.pFont = oFont
            Me.pName = XMLClass.Common.Name
            Me.pCashDropQ = XMLClass.Common.CashDropQ
            Me.pOfflineEDCWarning = XMLClass.Common.OfflineEDCWarning
            Me.pReference = XMLClass.Common.Reference
            Me.pDate = XMLClass.Common.oDate
            Me.pSalesCode = XMLClass.Common.SalesCode
            Me.pTotal = XMLClass.Common.Total
            Me.pQty = XMLClass.Common.Qty
            Me.pSL = XMLClass.Common.SL
            Me.pDescription = XMLClass.Common.Description
            Me.pPrice = XMLClass.Common.Price
            Me.pInvoice = XMLClass.Common.Invoice
            Me.pStation = XMLClass.Common.Station
            Me.pStore = XMLClass.Common.Store
            Me.pSubtotal = XMLClass.Common.Subtotal
            Me.pAmount = XMLClass.Common.Amount
            Me.pFrequentBuyerAward = XMLClass.Common.FrequentBuyerAward
            ' The image directory keeps the raw XML location, while the default image adds
            ' directory in front of that same location.
            Me.pImageDirectory = XMLClass.MainView.PreviewImage.Location
            ' The two parts are joined by plain string concatenation, so directory must end with a
            ' path separator or its last folder name runs into the location.
            Me.pDefaultPOSImage = directory + XMLClass.MainView.PreviewImage.Location
            Me.pDefaultPOSImageSubtitle = XMLClass.MainView.PreviewImage.Caption
            Me.pfrmLayawayPullupTitle = XMLClass.Common.frmLayawayPullupTitle
            Me.pfrmChangeDueTitle = XMLClass.Common.frmChangeDueTitle
            Me.pCityTaxMsg = XMLClass.Common.CityTaxMsg
            Me.pStateTaxMsg = XMLClass.Common.StateTaxMsg
            Me.pCountyTaxMsg = XMLClass.Common.CountyTaxMsg
            Me.pfrmPullUpList = XMLClass.Common.frmPullUpList
            Me.pCurrency = XMLClass.Common.Currency
            Me.pBalance = XMLClass.Common.Balance
            Me.pRate = XMLClass.Common.Rate
            Me.pVoid = XMLClass.Common.Void
            Me.pCharges = XMLClass.Common.Charges
            Me.pPayment = XMLClass.Common.Payment
            Me.pPaymentType = XMLClass.Common.PaymentType
            Me.pSave = XMLClass.Common.Save
        End Sub
    End Class

    Public Class cStandardButtons
        ''' <summary>
        ''' Backing field for sFont, set once by the constructor.
        ''' </summary>
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        Public Property Accept As StyleSheet.cButton
        Public Property Cancel As StyleSheet.cButton
        Public Property Clear As StyleSheet.cButton
        Public Property bExit As StyleSheet.cButton

        ''' <summary>
        ''' All four buttons share the same directory and font.
        ''' </summary>
        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            With XMLClass.StandardButtons
                Accept = New StyleSheet.cButton(.Accept, directory, oFont)
                Cancel = New StyleSheet.cButton(.Cancel, directory, oFont)
                Clear = New StyleSheet.cButton(.Clear, directory, oFont)
                bExit = New StyleSheet.cButton(.bExit, directory, oFont)
            End With
            pFont = oFont
        End Sub
    End Class

    Public Class cCancelTenders
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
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
        ''' <summary>
        ''' Backing field for DGVHeader, holding the grid header texts from the XML.
        ''' </summary>
        Private Property pDGVHeader As List(Of String)
        Public ReadOnly Property DGVHeader As List(Of String)
            Get
                Return pDGVHeader
            End Get
        End Property

        Public Sub New(ByRef XMLClass As CAP.PresentationModel.StyleSheet.XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            Me.pFont = oFont
            Me.pTitle = XMLClass.cancelTenders.Title
            ' The list object from the XML is stored as it is, so changes made through DGVHeader
            ' also show in the XML object.
            Me.pDGVHeader = XMLClass.cancelTenders.DGVHeader
        End Sub
    End Class
End Class
End Namespace
