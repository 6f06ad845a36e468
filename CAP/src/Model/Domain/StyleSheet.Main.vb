' Turns a parsed XMLStyleSheet into read-only domain objects for grid cell styles, buttons and
' main settings. Each constructor copies values out of the XML model into private properties, and
' public ReadOnly properties hand those values back. Data flows one way, from the XML model into
' these objects when they are constructed, and nothing here writes back to it. The button classes
' build image paths by joining a directory string to file names from the XML. They also take a
' font object that the caller has already built.
Imports CAP.PresentationModel.StyleSheet

Namespace Model.Domain
Partial Public Class StyleSheet

    Partial Public Class cDGV

        Partial Public Class cRowDefCellStyle

            ''' <summary>
            ''' Fills the default row cell style from XMLClass.DGV.RowDefCellStyle. XMLClass, its
            ''' DGV and that style are dereferenced without checks, so a Nothing anywhere on that
            ''' path raises a NullReferenceException here.
            ''' </summary>
            Public Sub New(ByRef XMLClass As XMLStyleSheet)
                ' These empty lists are replaced by the assignments below. After construction the
                ' list properties hold whatever the XML model returns, including Nothing if it has
                ' no list there.
                pBackColor = New List(Of Integer)
                pSelectionBackColor = New List(Of Integer)
                pForeColor = New List(Of Integer)
                pForeSelectColor = New List(Of Integer)
                pPadding = New List(Of Integer)

                ' Lists are assigned as the XML model returns them, with no copy made here, so
                ' edits through these properties reach the same List objects.
                pBackColor = XMLClass.DGV.RowDefCellStyle.BackColor
                pSelectionBackColor = XMLClass.DGV.RowDefCellStyle.SelectionBackColor
                pForeColor = XMLClass.DGV.RowDefCellStyle.ForeColor
                pForeSelectColor = XMLClass.DGV.RowDefCellStyle.ForeSelectColor
                pAllignment = XMLClass.DGV.RowDefCellStyle.Allignment
                pWrapStyle = XMLClass.DGV.RowDefCellStyle.WrapStyle
                pPadding = XMLClass.DGV.RowDefCellStyle.Padding

            End Sub

        End Class

        ''' <summary>
        ''' Holds the row header cell style. Its members mirror the default row style, but they are
        ''' filled from XMLClass.DGV.RowHeadDefCellStyle.
        ''' </summary>
        Public Class cRowHeadDefCellStyle

            ''' <summary>
            ''' Each public ReadOnly property returns its private backing property. Within this
            ''' class only the constructor sets them, so the values stay fixed after construction.
            ''' </summary>
            Private Property pBackColor As List(Of Integer)
            ''' <summary>
            ''' ReadOnly only prevents replacing the list itself. Callers can still add, remove or
            ''' change entries in the List that is returned.
            ''' </summary>
            Public ReadOnly Property BackColor As List(Of Integer)
                Get
                    Return pBackColor
                End Get
            End Property

            Private Property pSelectionBackColor As List(Of Integer)
            Public ReadOnly Property SelectionBackColor As List(Of Integer)
                Get
                    Return pSelectionBackColor
                End Get
            End Property

            Private Property pForeColor As List(Of Integer)
            Public ReadOnly Property ForeColor As List(Of Integer)
                Get
                    Return pForeColor
                End Get
            End Property

            Private Property pForeSelectColor As List(Of Integer)
            Public ReadOnly Property ForeSelectColor As List(Of Integer)
                Get
                    Return pForeSelectColor
                End Get
            End Property

            ''' <summary>
            ''' Copied as an Integer with no range check, so any value the XML model holds passes
            ''' through unchanged.
            ''' </summary>
            Private Property pAllignment As Integer
            Public ReadOnly Property Allignment As Integer
                Get
                    Return pAllignment
                End Get
            End Property

            ''' <summary>
            ''' A plain Boolean copied from the XML model. It is False only if the model holds
            ''' False.
            ''' </summary>
            Private Property pWrapStyle As Boolean
            Public ReadOnly Property WrapStyle As Boolean
                Get
                    Return pWrapStyle
                End Get
            End Property

            Private Property pPadding As List(Of Integer)
            Public ReadOnly Property Padding As List(Of Integer)
                Get
                    Return pPadding
                End Get
            End Property

            ''' <summary>
            ''' Same precondition as the default row style: XMLClass, DGV and RowHeadDefCellStyle
            ''' must all be non-null.
            ''' </summary>
            Public Sub New(ByRef XMLClass As XMLStyleSheet)
                pBackColor = New List(Of Integer)
                pSelectionBackColor = New List(Of Integer)
                pForeColor = New List(Of Integer)
                pForeSelectColor = New List(Of Integer)
                ' Overwritten just below by the XML model's lists, as in the default row style
                ' constructor.
                pPadding = New List(Of Integer)

                pBackColor = XMLClass.DGV.RowHeadDefCellStyle.BackColor
                pSelectionBackColor = XMLClass.DGV.RowHeadDefCellStyle.SelectionBackColor
                pForeColor = XMLClass.DGV.RowHeadDefCellStyle.ForeColor
                pForeSelectColor = XMLClass.DGV.RowHeadDefCellStyle.ForeSelectColor
                pAllignment = XMLClass.DGV.RowHeadDefCellStyle.Allignment
                pWrapStyle = XMLClass.DGV.RowHeadDefCellStyle.WrapStyle
                pPadding = XMLClass.DGV.RowHeadDefCellStyle.Padding

            End Sub

        End Class

    End Class

    ''' <summary>
    ''' Holds paths for three background images, plus caption, image and font, for a button. The
    ''' paths are combined at construction, so readers get ready-to-use strings.
    ''' </summary>
    Public Class cButton
        Private Property pBG As String
        Public ReadOnly Property BG As String
            Get
                Return pBG
            End Get
        End Property

        Private Property pBGHover As String
        Public ReadOnly Property BGHover As String
            Get
                Return pBGHover
            End Get
        End Property

        Private Property pBGClick As String
        Public ReadOnly Property BGClick As String
            Get
                Return pBGClick
            End Get
        End Property

        Private Property pCaption As String
        Public ReadOnly Property Caption As String
            Get
                Return pCaption
            End Get
        End Property

        Private Property pImage As String
        Public ReadOnly Property Image As String
            Get
                Return pImage
            End Get
        End Property

        Private Property pFont As DomainModel.Font
        Public ReadOnly Property Font As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' Builds from a standard button entry. Only the three background names get the directory
        ''' prefix, while Image is stored exactly as the XML gives it. The &amp; operator inserts no
        ''' separator, so directory must end with one. For example, "Images\" and "ok.png" give
        ''' "Images\ok.png", but "Images" would give "Imagesok.png".
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet.cStandardButtons.sButton, ByVal directory As String, ByVal oFont As DomainModel.Font)
            pBG = directory & XMLClass.Background
            pBGHover = directory & XMLClass.Hover
            pBGClick = directory & XMLClass.Click
            pCaption = XMLClass.Caption
            pImage = XMLClass.Image
            ' The font is taken from the caller, not from the XML entry, so all buttons built with
            ' the same oFont share it.
            pFont = oFont
        End Sub

        ''' <summary>
        ''' Builds from a button template. Unlike the constructor above, this one also prefixes
        ''' Image with the directory. If the template's Image is Nothing, VB's &amp; treats it as
        ''' empty, so Image becomes the bare directory string.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet.ButtonTemplate, ByVal directory As String, ByVal oFont As DomainModel.Font)
            pBG = directory & XMLClass.Background
            pBGHover = directory & XMLClass.Hover
            pBGClick = directory & XMLClass.Click
            pCaption = XMLClass.Caption
            pImage = directory & XMLClass.Image
            pFont = oFont
        End Sub

    End Class

    ''' <summary>
    ''' A reduced button that keeps only the three backgrounds and the font. The template's Caption
    ''' and Image are ignored.
    ''' </summary>
    Public Class cButtonNoImageNoCaption
        Private Property pBG As String
        Public ReadOnly Property BG As String
            Get
                Return pBG
            End Get
        End Property

        Private Property pBGHover As String
        Public ReadOnly Property BGHover As String
            Get
                Return pBGHover
            End Get
        End Property

        Private Property pBGClick As String
        Public ReadOnly Property BGClick As String
            Get
                Return pBGClick
            End Get
        End Property

        Private Property pFont As DomainModel.Font
        Public ReadOnly Property Font As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' Uses the same directory-prefix rule as cButton, so directory needs its trailing
        ''' separator here too.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet.ButtonTemplate, ByVal directory As String, ByVal oFont As DomainModel.Font)
            pBG = directory & XMLClass.Background
            pBGHover = directory & XMLClass.Hover
            pBGClick = directory & XMLClass.Click
            pFont = oFont
        End Sub
    End Class

    Partial Public Class cMain

        ''' <summary>
        ''' Each public ReadOnly property in cMain returns its private backing property unchanged.
        ''' The backing properties are Private, so only code inside cMain can set them.
        ''' </summary>
        Private Property pImageDirectory As String
        Public ReadOnly Property ImageDirectory As String
            Get
                Return pImageDirectory
            End Get
        End Property

        ''' <summary>
        ''' Returned as stored. Unlike the button paths, no directory is joined to it in this class.
        ''' </summary>
        Private Property pDefaultPOSImage As String
        Public ReadOnly Property DefaultPOSImage As String
            Get
                Return pDefaultPOSImage
            End Get
        End Property

        Private Property pDefaultPOSImageSubtitle As String
        Public ReadOnly Property DefaultPOSImageSubtitle As String
            Get
                Return pDefaultPOSImageSubtitle
            End Get
        End Property

        ''' <summary>
        ''' Returned by reference, so callers can change entries in the list even though the
        ''' property itself is ReadOnly.
        ''' </summary>
        Private Property pBackGroundColor As List(Of Integer)
        Public ReadOnly Property BackGroundColor As List(Of Integer)
            Get
                Return pBackGroundColor
            End Get
        End Property

        ''' <summary>
        ''' Backed by pFont but exposed under the name cFont, so callers must read cFont, not Font.
        ''' </summary>
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property cFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' Held as plain text. Nothing in this class checks or converts the code.
        ''' </summary>
        Private Property pcurrencyCode As String
        Public ReadOnly Property currencyCode As String
            Get
                Return pcurrencyCode
            End Get
        End Property

        Private Property pFrequentBuyerAward As String
        Public ReadOnly Property FrequentBuyerAward As String
            Get
                Return pFrequentBuyerAward
            End Get
        End Property

        Private Property pfrmPullUpList As String
        Public ReadOnly Property frmPullUpList As String
            Get
                Return pfrmPullUpList
            End Get
        End Property

        Private Property pfrmLayawayPullupTitle As String
        Public ReadOnly Property frmLayawayPullupTitle As String
            Get
                Return pfrmLayawayPullupTitle
            End Get
        End Property

        Private Property pfrmChangeDueTitle As String
        Public ReadOnly Property frmChangeDueTitle As String
            Get
                Return pfrmChangeDueTitle
            End Get
        End Property

        ''' <summary>
        ''' Name and the properties after it are plain strings with no defaults, so any value left
        ''' unset reads as Nothing.
        ''' </summary>
        Private Property pName As String
        Public ReadOnly Property Name As String
            Get
                Return pName
            End Get
        End Property

        Private Property pReference As String
        Public ReadOnly Property Reference As String
            Get
                Return pReference
            End Get
        End Property

        ''' <summary>
        ''' Backed by pDate but exposed as oDate. It is a String, so no date parsing or formatting
        ''' happens here.
        ''' </summary>
        Private Property pDate As String
        Public ReadOnly Property oDate As String
            Get
                Return pDate
            End Get
        End Property

        Private Property pSalesCode As String
        Public ReadOnly Property SalesCode As String
            Get
                Return pSalesCode
            End Get
        End Property

        ''' <summary>
        ''' Total, like Qty, Price, Subtotal, Amount, Balance and Rate below, is a String. No
        ''' numeric conversion happens in this class, so callers receive the text exactly as stored.
        ''' </summary>
        Private Property pTotal As String
        Public ReadOnly Property Total As String
            Get
                Return pTotal
            End Get
        End Property

        Private Property pQty As String
        Public ReadOnly Property Qty As String
            Get
                Return pQty
            End Get
        End Property

        Private Property pSL As String
        Public ReadOnly Property SL As String
            Get
                Return pSL
            End Get
        End Property

        Private Property pDescription As String
        Public ReadOnly Property Description As String
            Get
                Return pDescription
            End Get
        End Property

        Private Property pPrice As String
        Public ReadOnly Property Price As String
            Get
                Return pPrice
            End Get
        End Property

        Private Property pInvoice As String
        Public ReadOnly Property Invoice As String
            Get
                Return pInvoice
            End Get
        End Property

        Private Property pStation As String
        Public ReadOnly Property Station As String
            Get
                Return pStation
            End Get
        End Property

        Private Property pStore As String
        Public ReadOnly Property Store As String
            Get
                Return pStore
            End Get
        End Property

        Private Property pSubtotal As String
        Public ReadOnly Property Subtotal As String
            Get
                Return pSubtotal
            End Get
        End Property

        Private Property pAmount As String
        Public ReadOnly Property Amount As String
            Get
                Return pAmount
            End Get
        End Property

        ''' <summary>
        ''' The state, city and county tax messages are separate strings, so each can be set or left
        ''' as Nothing on its own.
        ''' </summary>
        Private Property pStateTaxMsg As String
        Public ReadOnly Property StateTaxMsg As String
            Get
                Return pStateTaxMsg
            End Get
        End Property

        Private Property pCityTaxMsg As String
        Public ReadOnly Property CityTaxMsg As String
            Get
                Return pCityTaxMsg
            End Get
        End Property

        Private Property pCountyTaxMsg As String
        Public ReadOnly Property CountyTaxMsg As String
            Get
                Return pCountyTaxMsg
            End Get
        End Property

        Private Property pBalance As String
        Public ReadOnly Property Balance As String
            Get
                Return pBalance
            End Get
        End Property

        ''' <summary>
        ''' Kept apart from currencyCode, so the two strings can hold different text.
        ''' </summary>
        Private Property pCurrency As String
        Public ReadOnly Property Currency As String
            Get
                Return pCurrency
            End Get
        End Property

        Private Property pRate As String
        Public ReadOnly Property Rate As String
            Get
                Return pRate
            End Get
        End Property

        ''' <summary>
        ''' Stored as text only. Nothing in this class decides when it is shown.
        ''' </summary>
        Private Property pOfflineEDCWarning As String
        Public ReadOnly Property OfflineEDCWarning As String
            Get
                Return pOfflineEDCWarning
            End Get
        End Property

        Private Property pCashDropQ As String
        Public ReadOnly Property CashDropQ As String
            Get
                Return pCashDropQ
            End Get
        End Property

        ''' <summary>
        ''' Exposed under the name Void, which VB allows as a property name.
        ''' </summary>
        Private Property pVoid As String
        Public ReadOnly Property Void As String
            Get
                Return pVoid
            End Get
        End Property

        Private Property pCharges As String
        Public ReadOnly Property Charges As String
            Get
                Return pCharges
            End Get
        End Property

        Private Property pPayment As String
        Public ReadOnly Property Payment As String
            Get
                Return pPayment
            End Get
        End Property

        Private Property pPaymentType As String
        Public ReadOnly Property PaymentType As String
            Get
                Return pPaymentType
            End Get
        End Property

        ''' <summary>
        ''' Last of the text properties. Like the others it has no fallback value.
        ''' </summary>
        Private Property pSave As String
        Public ReadOnly Property Save As String
            Get
                Return pSave
            End Get
        End Property

    End Class

End Class
End Namespace
