' Renders the current sale as a quote or invoice PDF with PDFsharp and saves it under the data
' path, named after the given reference. A Create call adds one page and draws, at fixed point
' positions, the header, customer block, remarks box and item grid. LineItems then draws as many
' rows as fit, the sold-by, message and reference lines are stacked below those rows, and the
' totals block is drawn. If LineItems reports overflow, the same Create method calls itself for
' the next page, and TempNum tells the new page which rows were already drawn. All state lives in
' shared properties: the document, page, graphics, base font and current font. Drawing and
' measuring therefore depend on which section last set oFont, and one build must finish before
' another starts.
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports PdfSharp.Drawing.Layout

Namespace Model.Domain
    Public Class PDFCreator

        ''' <summary>
        ''' The page being drawn now. Each Create call replaces it, and its width sets the right
        ''' edge of the item and remarks boxes and the centring of the logo.
        ''' </summary>
        Public Shared Property e As PdfPage
        ''' <summary>
        ''' Drawing surface for the current page. Every section draws through it, and LineHeight and
        ''' LineWidth measure with it.
        ''' </summary>
        Public Shared Property gfx As XGraphics

        ''' <summary>
        ''' Full path of the last saved PDF, set only when the final page has been drawn.
        ''' </summary>
        Public Shared Property Filename As String

        ''' <summary>
        ''' Base font built by SetUpInitialFont from the style sheet at size 9. Most sections copy
        ''' its type, colour and size into a fresh font, so they must run after it is set.
        ''' </summary>
        Private Shared Property pFont As DomainModel.Font
        ''' <summary>
        ''' The XFont in effect now. Sections replace it before drawing, and LineHeight and
        ''' LineWidth measure with whatever it holds, so a measurement taken before a section sets
        ''' its own font uses the previous section's font.
        ''' </summary>
        Private Shared Property oFont As XFont

        'Declare the variables

        Private Shared Property TempNum As Int32 = 0

        ''' <summary>
        ''' Set by LineItems for each row it looks at. It ends True when a row would not fit above
        ''' the limit, which makes the Create method recurse for another page.
        ''' </summary>
        Private Shared Property MorePages As Boolean = False

        Private Shared Property ItemsComplete As Boolean = False

        ''' <summary>
        ''' Reference given to the Create call, kept so the recursive call for the next page and
        ''' SuspendedAs print the same value.
        ''' </summary>
        Private Shared Property pReferance As String


        ''' <summary>
        ''' One-based number of the page being drawn, printed in the header. The value 1 makes the
        ''' Create methods start a new document, and it is set back to 1 after saving.
        ''' </summary>
        Private Shared Property PageNum As Int32 = 1

        ''' <summary>
        ''' The document being built. It is made new on page 1 only, so each page rebuild adds its
        ''' page to the same document, which is saved once every line has fit.
        ''' </summary>
        Private Shared Property pdf As PdfDocument

        ''' <summary>
        ''' PDFsharp 6's core build finds no fonts until told where: Windows fonts under Windows,
        ''' elsewhere the machine's fonts through MachineFontResolver.
        ''' </summary>
        Shared Sub New()
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                PdfSharp.Fonts.GlobalFontSettings.FontResolver = New MachineFontResolver()
            Else
                PdfSharp.Fonts.GlobalFontSettings.UseWindowsFontsUnderWindows = True
            End If
        End Sub

        ''' <summary>
        ''' Builds one quote page and recurses for further pages. SetUpInitialFont runs first
        ''' because the other sections read pFont, and LineItems runs before the footer lines
        ''' because its returned y is where they start. Each page repeats the header, remarks box
        ''' and totals; only the item rows differ.
        ''' </summary>
        Public Shared Sub CreateQuotePDF(referance As String)
            ' Page 1 starts the shared document; later pages are added to it.
            If PageNum = 1 Then pdf = New PdfDocument

            'Move the passed on item to the class
            pReferance = referance

            ' AddPage appends to the shared document, so on a recursive call the new page follows
            ' the earlier ones.
            e = pdf.AddPage()

            ' A new graphics object for the new page; nothing draws on the previous page after
            ' this.
            gfx = XGraphics.FromPdfPage(e)

            'Set the initial font settings for the font

            SetUpInitialFont()

            'Print the company name and logo

            CompanyNameLogo()

            'Print out the Document Type Be it an Invoice/Quote/Sale

            DocumentType(StyleSheet.getInstance.PrinterOutput.Quote)

            'Print out the Store and Station Numbers

            StoreStation()

            'Print out the new short date format

            ShortDate()

            'Print out the SoldTo address or the BillTo Address based on the document type for now just putting on sold to

            SoldTo()

            'Print out the Remarks of the sale

            PrintComments()

            'Draw the confines of the items to be pritend on the invoice

            ItemOutline()

            'Print out the line items on the invoice

            Dim y As Int32 = LineItems(1)

            'Out the sold by portion

            SoldBy(y)

            'Print out the thanks for your business or the quotation is good till or the not deposit message

            MessageQuo(y)

            'Print out the suspeded as number

            SuspendedAs(y, pReferance)

            'Print out the totals for the Invoice

            Total()

            ' MorePages holds the overflow result LineItems left for this page, so the recursion
            ' goes one level deeper for each extra page.
            If MorePages Then
                PageNum += 1
                CreateQuotePDF(pReferance)
            Else
                ' Clearing the row counter and page number here lets the next document start
                ' fresh: page 1 creates a new PdfDocument, and rows are drawn again from the
                ' first.
                TempNum = 0
                PageNum = 1

                'save Document.

                Filename = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & referance & ".pdf"
                ' The reference becomes the file name, joined to the data path with a backslash,
                ' so it must be text that is valid in a file name.
                pdf.Save(Filename)
            End If
        End Sub

        ''' <summary>
        ''' Same page-building sequence as CreateQuotePDF. Only the title label and the message line
        ''' differ; the message comes from the store's invoice message instead of the quote message.
        ''' </summary>
        Public Shared Sub CreateInvoicePDF(referance As String)

            'This area deals with the pdf functions of the software

            ' Page 1 starts the shared document; later pages are added to it.
            If PageNum = 1 Then pdf = New PdfDocument

            'Move the passed on item to the class
            pReferance = referance

            e = pdf.AddPage()

            gfx = XGraphics.FromPdfPage(e)

            'Set the initial font settings for the font

            SetUpInitialFont()

            'Print the company name and logo

            CompanyNameLogo()

            'Print out the Document Type Be it an Invoice/Quote/Sale

            ' The invoice is titled with the Invoice label.
            DocumentType(StyleSheet.getInstance.PrinterOutput.Invoice)

            'Print out the Store and Station Numbers

            StoreStation()

            'Print out the new short date format

            ShortDate()

            'Print out the SoldTo address or the BillTo Address based on the document type for now just putting on sold to

            SoldTo()

            'Print out the Remarks of the sale

            PrintComments()

            'Draw the confines of the items to be pritend on the invoice

            ItemOutline()

            'Print out the line items on the invoice

            Dim y As Int32 = LineItems(1)

            'Out the sold by portion

            SoldBy(y)

            'Print out the thanks for your business or the quotation is good till or the not deposit message

            MessageInvoice(y)

            'Print out the suspeded as number

            SuspendedAs(y, pReferance)

            'Print out the totals for the Invoice

            Total()

            ' This uses the same paging rule as the quote: on overflow PageNum advances and
            ' CreateInvoicePDF rebuilds using the shared TempNum (it rebuilt as a quote before).
            If MorePages Then
                PageNum += 1
                CreateInvoicePDF(pReferance)
            Else
                TempNum = 0
                PageNum = 1

                'save Document.

                Filename = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & referance & ".pdf"
                pdf.Save(Filename)
            End If
        End Sub

        ''' <summary>
        ''' Draws the totals block at the lower right from a fixed top of 667. The rows are the
        ''' subtotal, one row per tax with a positive taxed basis, the total, then one row per
        ''' tender with a positive amount. Labels sit in a 90-wide column at x 435 and amounts in a
        ''' 60-wide column at x 525. Each row is drawn separately, and y moves down by the label's
        ''' measured height.
        ''' </summary>
        Private Shared Sub Total()
            oFont = SetFont(pFont)
            Dim tf As New XTextFormatter(gfx)
            Dim ssheet = StyleSheet.getInstance
            Dim y As Int32 = 667

            Dim rectLabel As XRect = New XRect(435, y, 90, 75)
            Dim rectAmount As XRect = New XRect(525, y, 60, 75)
            tf.Alignment = XParagraphAlignment.Right
            Dim labels As String = ""
            Dim amounts As String = ""
            Dim currsale As Sale = Sale.CurrentSale()
            'Sub Total from this Sale Model
            labels &= ssheet.PrinterOutput.SubTotal & vbCrLf
            ' The currency code setting is passed to CreateSpecificCulture as a culture name, so
            ' it must be one .NET accepts, for example en-US. That culture supplies the currency
            ' symbol, separators and decimals for the C format.
            amounts &= currsale.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) & vbCrLf

            'Print out the things to the central graphix
            gfx.DrawString(labels, oFont, XBrushes.Black, rectLabel, XStringFormats.TopLeft)
            gfx.DrawString(amounts, oFont, XBrushes.Black, rectAmount, XStringFormats.TopLeft)

            'next line please..

            y += LineHeight(labels)
            labels = ""
            amounts = ""
            rectLabel = New XRect(435, y, 90, 75)
            rectAmount = New XRect(525, y, 60, 75)

            ' A tax whose taxed basis is zero or negative gets no row, and y does not move for it.
            For Each tax In currsale.lstTaxes
                If tax.Amount > 0 Then
                    labels &= ssheet.PrinterOutput.Tax & " " & tax.Rate & vbCrLf
                    ' Taxs is the tax charged; Amount is the taxed basis.
                    amounts &= tax.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) & vbCrLf

                    gfx.DrawString(labels, oFont, XBrushes.Black, rectLabel, XStringFormats.TopLeft)
                    gfx.DrawString(amounts, oFont, XBrushes.Black, rectAmount, XStringFormats.TopLeft)


                    'next line please..

                    y += LineHeight(labels)
                    labels = ""
                    amounts = ""
                    rectLabel = New XRect(435, y, 90, 75)
                    rectAmount = New XRect(525, y, 60, 75)
                End If
            Next

            ' The total row comes directly under the last tax row drawn, or under the subtotal
            ' when no tax row was drawn.
            labels &= ssheet.PrinterOutput.Total & vbCrLf
            amounts &= currsale.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) & vbCrLf

            'Print out the things to the central graphix
            gfx.DrawString(labels, oFont, XBrushes.Black, rectLabel, XStringFormats.TopLeft)
            gfx.DrawString(amounts, oFont, XBrushes.Black, rectAmount, XStringFormats.TopLeft)

            'next line please..

            y += LineHeight(labels)
            labels = ""
            amounts = ""
            rectLabel = New XRect(435, y, 90, 75)
            rectAmount = New XRect(525, y, 60, 75)

            ' Tender rows continue down from the total, one per payment with a positive amount,
            ' each labelled with its payment type.
            For Each pay In currsale.lstTender
                If pay.Amount > 0 Then
                    labels &= pay.PaymentType & vbCrLf
                    amounts &= pay.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)) & vbCrLf

                    gfx.DrawString(labels, oFont, XBrushes.Black, rectLabel, XStringFormats.TopLeft)
                    gfx.DrawString(amounts, oFont, XBrushes.Black, rectAmount, XStringFormats.TopLeft)


                    'next line please..

                    y += LineHeight(labels)

                    labels = ""
                    amounts = ""
                    rectLabel = New XRect(435, y, 90, 75)
                    rectAmount = New XRect(525, y, 60, 75)
                End If

            Next

        End Sub

        ''' <summary>
        ''' Prints the reference line under the message when the station prints sales codes, the
        ''' same setting that gates SoldBy. y is ByRef, so the caller's position moves by 15 plus
        ''' the text height only when the line is drawn; otherwise it is unchanged.
        ''' </summary>
        Private Shared Sub SuspendedAs(ByRef y As Int32, referance As String)
            'Store Settings and Station Settings Use Suspended As or Sales Code as Sold by Coloums

            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                ' A copy of the base font with an empty emphasis list, which SetFont turns into a
                ' font with no style, so this line drops any bold or italic the style sheet sets.
                Dim tFont As DomainModel.Font = New DomainModel.Font()
                tFont.Color = pFont.Color
                tFont.Emphasis = New List(Of String)
                tFont.Size = pFont.Size
                tFont.Type = pFont.Type

                oFont = SetFont(tFont)

                ' Drawn at the left margin, x 15, at the running y that LineItems returned.
                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.SuspendedAs & ": " & referance, oFont, XBrushes.Black, 15, y)

                'Next Line Please..


                y += 15 + LineHeight(StyleSheet.getInstance.PrinterOutput.SuspendedAs & ": " & referance)
            End If
        End Sub

        ''' <summary>
        ''' Draws the store's invoice message at the running y and moves y down by 15 plus its
        ''' height. No setting turns it off, unlike SoldBy and SuspendedAs.
        ''' </summary>
        Private Shared Sub MessageInvoice(ByRef y As Int32)

            Dim tFont As DomainModel.Font = New DomainModel.Font()
            tFont.Color = pFont.Color
            tFont.Emphasis = New List(Of String)
            tFont.Size = pFont.Size
            tFont.Type = pFont.Type

            'Remarks

            oFont = SetFont(tFont)

            gfx.DrawString(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage, oFont, XBrushes.Black, 15, y)

            'Next Line Please..

            y += 15 + LineHeight(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage)

        End Sub

        ''' <summary>
        ''' Quote counterpart of MessageInvoice, drawing the store's quote message with the same
        ''' plain font and the same y step.
        ''' </summary>
        Private Shared Sub MessageQuo(ByRef y As Int32)
            Dim tFont As DomainModel.Font = New DomainModel.Font()
            tFont.Color = pFont.Color
            tFont.Emphasis = New List(Of String)
            tFont.Size = pFont.Size
            tFont.Type = pFont.Type

            'Remarks

            oFont = SetFont(tFont)

            gfx.DrawString(Configuration.StoreSettings.getInstance.QuoteMessage, oFont, XBrushes.Black, 15, y)

            'Next Line Please..

            y += 15 + LineHeight(Configuration.StoreSettings.getInstance.QuoteMessage)
        End Sub

        ''' <summary>
        ''' Prints the sold-by label and the current user's bs value when the station prints sales
        ''' codes, moving the caller's y down by 15 plus the text height. With the setting off, y
        ''' stays where LineItems left it.
        ''' </summary>
        Private Shared Sub SoldBy(ByRef y As Int32)
            'Store Settings and Station Settings Use Suspended As or Sales Code as Sold by Coloums

            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim tFont As DomainModel.Font = New DomainModel.Font()
                tFont.Color = pFont.Color
                tFont.Emphasis = New List(Of String)
                tFont.Size = pFont.Size
                tFont.Type = pFont.Type

                oFont = SetFont(tFont)

                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.SoldBy & " " & SalesCode.CurrentUser.bs, oFont, XBrushes.Black, 15, y)

                'Next Line Please..


                y += 15 + LineHeight(StyleSheet.getInstance.PrinterOutput.SoldBy & " " & SalesCode.CurrentUser.bs)
            End If

        End Sub


        ''' <summary>
        ''' Draws the item grid: an outer box from y 310 to 775 spanning the page less 10 points
        ''' each side, a silver 15-point header band, and centred column titles. The five columns
        ''' span x 10–62, 62–174, 174–436, 436–522 and 522–597, which match the rectangles LineItems
        ''' draws rows into, so changing a column here needs the same change there.
        ''' </summary>
        Private Shared Sub ItemOutline()
            'All the items will be printed in this section
            Dim pen As XPen = New XPen(XColors.Black, 1)

            ' Outer box first, then the silver fill, then the band outline again so its border
            ' shows over the fill.
            gfx.DrawRectangle(pen, 10, 310, e.Width.Point - 20, 465)
            'Add the Backing paper..
            gfx.DrawRectangle(XBrushes.Silver, 10, 310, e.Width.Point - 20, 15)
            'Add the Vertical Columns
            gfx.DrawRectangle(pen, 10, 310, e.Width.Point - 20, 15)

            Dim tf As New XTextFormatter(gfx)
            Dim ssheet = StyleSheet.getInstance
            'Set the font for all other areas
            oFont = SetFont(pFont)

            'Start with the 1st column of the sale MSRP

            tf.Alignment = XParagraphAlignment.Center

            ' The XTextFormatter centres each title inside its rectangle, and each rectangle is
            ' then outlined to form the column dividers.
            Dim rect As XRect = New XRect(10, 310, 52, 15)
            tf.DrawString(ssheet.PrinterOutput.Qty.ToUpper, oFont, XBrushes.Black, rect, XStringFormats.TopLeft)
            gfx.DrawRectangle(XPens.Black, rect)

            rect = New XRect(62, 310, 112, 15)
            tf.DrawString(ssheet.PrinterOutput.ItemNum.ToUpper, oFont, XBrushes.Black, rect, XStringFormats.TopLeft)
            gfx.DrawRectangle(XPens.Black, rect)


            rect = New XRect(174, 310, 262, 15)
            tf.DrawString(ssheet.PrinterOutput.Description.ToUpper, oFont, XBrushes.Black, rect, XStringFormats.TopLeft)
            gfx.DrawRectangle(XPens.Black, rect)

            rect = New XRect(436, 310, 86, 15)
            tf.DrawString(ssheet.PrinterOutput.UnitPrice.ToUpper, oFont, XBrushes.Black, rect, XStringFormats.TopLeft)
            gfx.DrawRectangle(XPens.Black, rect)

            rect = New XRect(522, 310, 75, 15)
            tf.DrawString(ssheet.PrinterOutput.Total.ToUpper, oFont, XBrushes.Black, rect, XStringFormats.TopLeft)
        End Sub


        ''' <summary>
        ''' Builds pFont from the style sheet's main font and makes it the current font. It copies
        ''' colour, type and each emphasis entry but fixes the size at 9 points. It must run before
        ''' the other sections on every page, since they derive their fonts from pFont.
        ''' </summary>
        Private Shared Sub SetUpInitialFont()

            Dim ssheet = StyleSheet.getInstance
            'Size and style of font.

            pFont = New DomainModel.Font()
            pFont.Color = ssheet.Main.cFont.Color
            pFont.Emphasis = New List(Of String)


            ' Emphasis is copied item by item into a new list, so later changes to pFont.Emphasis
            ' leave the style sheet's list alone.
            For Each str As String In ssheet.Main.cFont.Emphasis
                pFont.Emphasis.Add(str)
            Next

            ' The style sheet's own size is not used here. The title and company name sizes are
            ' offsets from this 9, giving 31 and 14.
            pFont.Size = 9
            pFont.Type = ssheet.Main.cFont.Type

            'Set font variables with informtion.
            oFont = SetFont(pFont)

        End Sub

        ''' <summary>
        ''' Draws the remarks box from y 232, 75 points tall, and the sale's remarks as one string
        ''' at (15, 237). It sets no font, so the text uses the plain font SoldTo left in oFont;
        ''' moving this call before SoldTo would change its style.
        ''' </summary>
        Private Shared Sub PrintComments()

            'Remarks

            Dim currsale As Sale = Sale.CurrentSale()
            'Draw the confines of the comments field
            Dim pen As XPen = New XPen(XColors.Black, 1)

            gfx.DrawRectangle(pen, 10, 232, e.Width.Point - 20, 75)


            ' A missing remark is written back into the sale as an empty string before DrawString
            ' receives it, so the sale object itself is changed.
            If currsale.Remarks Is Nothing Then currsale.Remarks = ""

            gfx.DrawString(currsale.Remarks, oFont, XBrushes.Black, 15, 237)
        End Sub


        ''' <summary>
        ''' Draws the sold-to label in the base font at (10, 150), then the customer's details
        ''' beside it in a plain font, one line under another. Each detail line is shown only when
        ''' its station setting is on. When the sale has no customer, only the label is drawn.
        ''' </summary>
        Private Shared Sub SoldTo()
            oFont = SetFont(pFont)
            Dim ssheet = StyleSheet.getInstance
            Dim y As Int32 = 150
            gfx.DrawString(ssheet.PrinterOutput.Sold.ToUpper & " " & ssheet.PrinterOutput.sTo.ToUpper & ":", oFont, XBrushes.Black, 10, y)
            ' Values start 20 points past the label's width, measured from the page edge; since
            ' the label starts at x 10, that is 10 points after it ends. For example, a 40-point
            ' label puts the values at x 60.
            Dim x As Int32 = LineWidth(ssheet.PrinterOutput.Sold.ToUpper & " " & ssheet.PrinterOutput.sTo.ToUpper & ":")
            x += 20

            Dim tFont As DomainModel.Font = New DomainModel.Font()
            tFont.Color = pFont.Color
            tFont.Emphasis = New List(Of String)
            tFont.Size = pFont.Size
            tFont.Type = pFont.Type
            'Set font variables with informtion.
            oFont = SetFont(tFont)

            Dim currSale As Sale = Sale.CurrentSale()

            If currSale.Customer IsNot Nothing Then
                Dim str As String = ""
                If Configuration.StationSettings.getInstance.Printer.ShipToARCode Then
                    gfx.DrawString(currSale.Customer.ARCode, oFont, XBrushes.Black, x, y)
                    y += LineHeight(currSale.Customer.ARCode)
                End If

                ' The first name is kept in str and drawn only together with the last name. With
                ' the last-name setting off, it stays in str and is printed ahead of the next line
                ' that is drawn.
                If Configuration.StationSettings.getInstance.Printer.ShipToFirstName Then
                    str &= Trim(currSale.Customer.FirstName) & " "
                End If
                If Configuration.StationSettings.getInstance.Printer.ShipToLastName Then
                    str &= Trim(currSale.Customer.LastName) & vbCrLf
                    gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                    y += LineHeight(str)
                    str = ""
                End If

                ' The phone line is skipped when the phone is missing or blank. The extension is
                ' appended after a space even when it is empty.
                If Configuration.StationSettings.getInstance.Printer.ShipToPhone Then
                    If currSale.Customer.Phone IsNot Nothing Then
                        If Trim(currSale.Customer.Phone) <> "" Then
                            str &= currSale.Customer.Phone & " " & currSale.Customer.PhoneExtn & vbCrLf

                            gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                            y += LineHeight(str)
                            str = ""
                        End If
                    End If
                End If

                If Configuration.StationSettings.getInstance.Printer.ShipToPhone Then
                    str &= currSale.Customer.Business & vbCrLf
                    gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                    y += LineHeight(str)
                    str = ""
                End If

                If Configuration.StationSettings.getInstance.Printer.ShipToAddress Then
                    str &= currSale.Customer.Street & vbCrLf
                    gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                    y += LineHeight(str)
                    str = ""

                    ' Trim returns an empty string for Nothing, so a missing second street line is
                    ' skipped, just like a blank one.
                    If Trim(currSale.Customer.Street2) <> "" Then
                        str &= currSale.Customer.Street2 & vbCrLf
                        gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                        y += LineHeight(str)
                        str = ""
                    End If

                    'city, state zip...
                    str &= Trim(currSale.Customer.City) & ", " & Trim(currSale.Customer.State) & " " & Trim(currSale.Customer.Zip) & vbCrLf
                    ' City, state and zip are trimmed and joined as City, State Zip on one line,
                    ' with the trimmed country on the next.
                    gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                    y += LineHeight(str)
                    str = ""

                    'Country
                    str &= Trim(currSale.Customer.Country) & vbCrLf
                    gfx.DrawString(str, oFont, XBrushes.Black, x, y)
                    y += LineHeight(str)
                    str = ""
                End If
            End If

        End Sub

        ''' <summary>
        ''' Height of the text in the current oFont, turned into whole points by the implicit
        ''' narrowing conversion. Callers use it to step y down one line.
        ''' </summary>
        Private Shared Function LineHeight(line As String) As Int32
            Return gfx.MeasureString(line, oFont).Height
        End Function

        ''' <summary>
        ''' Width of the text in the current oFont, in whole points; used to place values after a
        ''' label.
        ''' </summary>
        Private Shared Function LineWidth(line As String) As Int32
            Return gfx.MeasureString(line, oFont).Width
        End Function

        ''' <summary>
        ''' Draws the page and date rows at the right of the header. The labels sit at x 430 in the
        ''' base font, the date at y 105 and the page at y 90 above it. The values use a plain font
        ''' at 430 plus the date label's width plus 10, so both values line up after the date label.
        ''' </summary>
        Private Shared Sub ShortDate()


            Dim currsale As Sale = Sale.CurrentSale()

            Dim tFont As DomainModel.Font = New DomainModel.Font()
            tFont.Color = pFont.Color
            tFont.Emphasis = New List(Of String)
            tFont.Size = pFont.Size
            tFont.Type = pFont.Type

            Dim ssheet = StyleSheet.getInstance
            'Size and style of font.
            oFont = SetFont(pFont)

            gfx.DrawString(ssheet.PrinterOutput.sDate.ToUpper & ":", oFont, XBrushes.Black, 430, 105)

            Dim x As Int32 = LineWidth(ssheet.PrinterOutput.sDate.ToUpper & ":")
            gfx.DrawString(ssheet.PrinterOutput.Page.ToUpper & ":", oFont, XBrushes.Black, 430, 90)

            'Print the value to the screen
            'Set font variables with informtion.
            oFont = SetFont(tFont)

            ' SaleDate.ToString uses the current culture's date format, not the currency culture
            ' used for amounts.
            gfx.DrawString(currsale.SaleDate.ToString, oFont, XBrushes.Black, 430 + x + 10, 105)

            ' PageNum is converted to its digits implicitly, so each page of a multi-page document
            ' shows its own number.
            gfx.DrawString(PageNum, oFont, XBrushes.Black, 430 + x + 10, 90)

        End Sub

        ''' <summary>
        ''' Builds the store and station line for (430, 75). The station part is added only when
        ''' both settings are on, and the line is drawn only when the station setting is on. With
        ''' store alone the text is built but not drawn; with station alone an empty string is
        ''' drawn.
        ''' </summary>
        Private Shared Sub StoreStation()

            oFont = SetFont(pFont)

            Dim str As String = ""
            If Configuration.StationSettings.getInstance.Printer.PrintStoreNum Then str = StyleSheet.getInstance.PrinterOutput.StoreNum & Configuration.Common.Instance.StoreNumber
            If Configuration.StationSettings.getInstance.Printer.PrintStationNum Then
                If Configuration.StationSettings.getInstance.Printer.PrintStoreNum Then
                    str &= "  -  " & StyleSheet.getInstance.PrinterOutput.StationNum & Configuration.DatabaseSettings.GetDatabaseSetting.Station
                End If
            End If

            If Configuration.StationSettings.getInstance.Printer.PrintStationNum Then
                gfx.DrawString(str, oFont, XBrushes.Black, 430, 75)
            End If

        End Sub

        ''' <summary>
        ''' Draws the document title, upper-cased and trimmed, at (430, 30) in the base font
        ''' enlarged by size points. With the default 22 on the base 9, the title is 31 points.
        ''' </summary>
        Private Shared Sub DocumentType(word As String, Optional size As Int32 = 22)

            Dim tFont As DomainModel.Font = New DomainModel.Font()
            tFont.Color = pFont.Color
            ' This assigns the same list object, not a copy, so the title keeps the base emphasis;
            ' adding to tFont.Emphasis here would also change pFont.
            tFont.Emphasis = pFont.Emphasis
            tFont.Size = pFont.Size + size
            tFont.Type = pFont.Type
            'Set font variables with informtion.
            oFont = SetFont(tFont)


            gfx.DrawString(Trim(word.ToUpper), oFont, XBrushes.Black, 430, 30)

        End Sub

        ''' <summary>
        ''' Draws the optional logo near the top, then the company block down the left from y 10.
        ''' The name uses the base size plus 5; the address, phone and fax, web site and email use
        ''' the base font. Each group is gated by its own station setting. y is local, and the later
        ''' sections use fixed positions, so how many lines print here does not move them.
        ''' </summary>
        Private Shared Sub CompanyNameLogo()

            'Set a KVP for this area. Like In WPF Documents
            Dim y As Int32 = 10

            Dim Reg As Configuration.Registration = Configuration.Registration.Instance

            'Get the information set 

            'Now print out the Items

            If System.IO.File.Exists(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\logo.bmp") Then

                Dim img As XImage = XImage.FromFile(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\logo.bmp")

                ' Centres on the image's full pixel width and then shifts 10 to the left, while
                ' the image is drawn at 0.75 scale. For example, on a 612-point page a 200-pixel
                ' logo starts at 306 - 100 - 10 = 196 and is 150 points wide.
                Dim middle As Single = ((e.Width.Point / 2) - (img.PixelWidth / 2)) - 10

                gfx.DrawImage(img, middle, 10, img.PixelWidth * 0.75, img.PixelHeight * 0.75)
            End If

            'The Store Name or || Company name
            Dim label As String = Reg.Company & vbCrLf

            ' No colour is set on this font. SetFont reads only type, size and emphasis, and the
            ' text is drawn with the black brush like everything else.
            Dim tFont As DomainModel.Font = New DomainModel.Font()

            tFont.Emphasis = New List(Of String)
            For Each str As String In pFont.Emphasis
                tFont.Emphasis.Add(str)
            Next

            ' Base 9 plus 5 gives a 14-point company name, keeping the base emphasis through the
            ' copied list.
            tFont.Size = pFont.Size + 5
            tFont.Type = pFont.Type
            'Set font variables with informtion.
            oFont = SetFont(tFont)
            If Configuration.StationSettings.getInstance.Printer.PrintCompanyName Then
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""
            End If


            ' Back to the base font for the remaining lines and for the LineHeight measurements
            ' below.
            oFont = SetFont(pFont)

            ' When the address setting is on, the first address line, the second address line and
            ' the city line are each drawn on their own line.
            If Configuration.StationSettings.getInstance.Printer.PrintCompanyAddress Then
                label = Reg.Address & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""

                label &= Reg.Address2 & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""

                'Now print out the Items
                label &= Reg.City & " " & Reg.State & " " & Reg.ZipCode & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""
            End If

            ' Phone and fax come from the common settings, not the registration, and are printed
            ' on separate lines.
            If Configuration.StationSettings.getInstance.Printer.PrintCompanyPhoneNum Then
                'Now print out the Items

                label &= Configuration.Common.Instance.Phone & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""

                label &= Configuration.Common.Instance.Fax & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""
            End If
            If Configuration.StationSettings.getInstance.Printer.PrintCompanyWebSite Then

                'Now print out the Items

                label &= Trim(Configuration.Common.Instance.WebSite) & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""
            End If

            If Configuration.StationSettings.getInstance.Printer.PrintCompanyEmail Then
                'Now print out the Items

                label &= Trim(Configuration.Common.Instance.Email) & vbCrLf
                gfx.DrawString(label, oFont, XBrushes.Black, 10, y)
                y += LineHeight(label)
                label = ""
            End If


        End Sub

        ''' <summary>
        ''' Turns the domain font into an XFont. It records which of the four known words appear in
        ''' Emphasis but picks the branch by the list's Count, so entries it does not recognise
        ''' still count. With a Count above 3, all four styles are applied whatever the words are.
        ''' Colour is not read.
        ''' </summary>
        Private Shared Function SetFont(value As DomainModel.Font) As XFont
            'Bold, Italic, Regular, Strikeout, Underline
            Dim boldone As Boolean = False
            Dim italices As Boolean = False
            Dim strikeout As Boolean = False
            Dim underline As Boolean = False
            ' The size goes through Decimal and then Double for the XFont constructor.
            Dim sizer As Decimal = CType(value.Size, Decimal)

            ' Matching is exact string equality against Bold, Italic, Strikeout and Underline; any
            ' other word sets no flag.
            For Each em As String In value.Emphasis
                If em = "Bold" Then
                    boldone = True
                ElseIf em = "Italic" Then
                    italices = True
                ElseIf em = "Strikeout" Then
                    strikeout = True
                ElseIf em = "Underline" Then
                    underline = True
                End If

            Next

            If value.Emphasis.Count > 3 Then
                Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.BoldItalic Or XFontStyleEx.Strikeout Or XFontStyleEx.Underline)
            ElseIf value.Emphasis.Count > 2 Then
                ' Three entries: bold plus italic adds strikeout if present, else underline. For
                ' example, {Bold, Strikeout, Underline} is bold without italic and gives Bold,
                ' Underline and Strikeout.
                If boldone Then
                    If italices Then
                        If strikeout Then
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.BoldItalic Or XFontStyleEx.Strikeout)
                        Else
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.BoldItalic Or XFontStyleEx.Underline)
                        End If
                    Else
                        Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Bold Or XFontStyleEx.Underline Or XFontStyleEx.Strikeout)
                    End If
                Else
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Italic Or XFontStyleEx.Strikeout Or XFontStyleEx.Underline)
                End If
            ElseIf value.Emphasis.Count > 1 Then
                ' Two entries: for example, {Italic, Underline} is not bold, is italic and has no
                ' strikeout, so it gives Italic with Underline.
                If boldone Then
                    If italices Then
                        Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.BoldItalic)
                    Else
                        If strikeout Then
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Bold Or XFontStyleEx.Strikeout)
                        Else
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Bold Or XFontStyleEx.Underline)
                        End If
                    End If

                Else
                    If italices Then
                        If strikeout Then
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Italic Or XFontStyleEx.Strikeout)
                        Else
                            Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Italic Or XFontStyleEx.Underline)
                        End If

                    Else
                        Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Underline Or XFontStyleEx.Strikeout)
                    End If
                End If
            ElseIf value.Emphasis.Count > 0 Then
                ' One entry gives the style it names, or Regular when the word is not one of the
                ' four.
                If boldone Then
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Bold)
                ElseIf italices Then
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Italic)
                ElseIf strikeout Then
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Strikeout)
                ElseIf underline Then
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Underline)
                Else
                    Return New XFont(value.Type, Convert.ToDouble(sizer), XFontStyleEx.Regular)
                End If
            Else
                ' An empty list, as in the plain copies the sections make, uses the constructor
                ' without a style argument.
                Return New XFont(value.Type, Convert.ToDouble(sizer))
            End If

        End Function

        ''' <summary>
        ''' Replaces an SL equal to the numeric text of one of these ITMtype values with a fixed tag
        ''' for the item column, since CStr of an enum gives its number. None becomes 0, and any
        ''' other SL is returned unchanged.
        ''' </summary>
        Private Shared Function CorrectInvID(ID As String) As String

            Select Case ID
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
                    Return ID
            End Select

        End Function

        ''' <summary>
        ''' Discount as a percentage of the amount before discount, taking SubTotal as already net
        ''' of Discount. For example, SubTotal 90 and Discount 10 give 10 / 100 * 100 = 10. It
        ''' returns 0 when that sum is zero so the division cannot fail. The result is an unrounded
        ''' Decimal, and the callers print it without formatting.
        ''' </summary>
        Private Shared Function DiscountPercent(currsale As Sale) As Decimal
            Dim gross As Decimal = currsale.SubTotal + currsale.Discount
            If gross = 0 Then Return 0
            Return currsale.Discount / gross * 100
        End Function

        ''' <summary>
        ''' Draws the item rows that fit on this page, the item count and the discount message, and
        ''' returns the y below them for the footer lines. It first works out y, the space the
        ''' footer needs, from measured heights. A row is drawn only while its top plus that space
        ''' stays at or below 637. Rows printed on earlier pages are skipped, and MorePages tells
        ''' the caller whether any row did not fit.
        ''' </summary>
        Private Shared Function LineItems(Optional num As Int32 = 0) As Int32

            Dim tf As New XTextFormatter(gfx)
            Dim ssheet = StyleSheet.getInstance
            Dim tFont As New DomainModel.Font()
            Dim y As Int32
            ' num 0 reserves the sold-by height and num 1 the prepared-by height, each plus the
            ' invoice message height; any other value starts from 0. These are measured with the
            ' font ItemOutline left in oFont, before this method sets its own.
            If num = 0 Then
                y = LineHeight(StyleSheet.getInstance.PrinterOutput.SoldBy) + LineHeight(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage)
            ElseIf num = 1 Then
                y = LineHeight(StyleSheet.getInstance.PrinterOutput.PreparedBy) + LineHeight(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage)
            End If
            Dim currsale As Sale = Sale.CurrentSale
            ' The item-count line and, for a discounted sale, the discount line are reserved too.
            ' For example, heights of 11 each give y = 11 + 11 + 5 + 11 = 38 with no discount, so
            ' a row may start at posY 599 at most.
            y += 5 + LineHeight(StyleSheet.getInstance.PrinterOutput.ItemsSold)


            ' changed for the codes that placed in Value Coupons or Hold/Errors need to be posted.
            If currsale.Discount > 0 Then y += 5 + LineHeight(currsale.Discount)

            'Set font variables with informtion.
            tFont.Color = pFont.Color
            tFont.Emphasis = New List(Of String)
            tFont.Size = pFont.Size
            tFont.Type = pFont.Type

            'Set font variables with informtion.
            oFont = SetFont(tFont)

            'Start with the 1st column of the sale MSRP
            tf.Alignment = XParagraphAlignment.Center
            ' The first row sits 3 points under the header band, which ends at 310 + 15 = 325. The
            ' row rectangles repeat the column x ranges of ItemOutline, with the total column 60
            ' wide and a 15 by 7 cell at x 582 for the tax mark.
            Dim posY As Int32 = 328
            Dim rectQty As XRect = New XRect(10, posY, 52, 15)
            Dim rectItm As XRect = New XRect(62, posY, 112, 15)
            Dim rectDsc As XRect = New XRect(174, posY, 262, 15)
            Dim rectThw As XRect = New XRect(436, posY, 86, 15)
            Dim rectTtl As XRect = New XRect(522, posY, 60, 15)
            Dim rectTax As XRect = New XRect(582, posY, 15, 7)


            ' Once a hold reference is printed, this stays True for the rest of the rows. Later
            ' rows then show line totals in the price column and get no N mark.
            Dim holdReferencePrinted As Boolean = False

            'Print section
            Dim StartLine As Int32 = 0


            ' StartLine is the row's index in the sale. It advances for every row, drawn or not,
            ' so it can be compared with TempNum across pages.
            For Each line In currsale.getModelLineItems
                ' The check uses only the row's starting position, so a row with a
                ' sub-description, discount line or notes can extend below it. After the first row
                ' that fails, posY stops changing, so every later row fails too and MorePages ends
                ' True.
                If posY + y > 637 Then

                    MorePages = True

                Else

                    MorePages = False

                    ' TempNum counts the rows already drawn for this document. With 20 rows
                    ' printed on earlier pages, StartLine 0 to 19 are skipped and row 20 is the
                    ' first on this page.
                    If TempNum > StartLine Then

                    Else
                        tf.Alignment = XParagraphAlignment.Left
                        gfx.DrawString(line.Qty, oFont, XBrushes.Black, rectQty, XStringFormats.TopLeft)

                        tf.Alignment = XParagraphAlignment.Left
                        ' With PrintSLorItemID on, the SL is shown after CorrectInvID turns
                        ' special type codes into tags; otherwise the item's ItemID is shown.
                        If Configuration.StationSettings.getInstance.Printer.PrintSLorItemID Then
                            gfx.DrawString(CorrectInvID(line.SL), oFont, XBrushes.Black, rectItm, XStringFormats.TopLeft)
                        Else
                            gfx.DrawString(line.Item.ItemID, oFont, XBrushes.Black, rectItm, XStringFormats.TopLeft)
                        End If

                        ' A hold reference that does not start with Internal replaces every row's
                        ' description with the reference itself.
                        If currsale.HoldReference IsNot Nothing Then
                            If Not currsale.HoldReference.StartsWith("Internal") Then
                                gfx.DrawString(currsale.HoldReference, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)
                                holdReferencePrinted = True
                            Else
                                gfx.DrawString(line.Description, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)
                            End If
                        Else
                            gfx.DrawString(line.Description, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)
                        End If


                        ' The sub-description goes one description-height lower, at x 172. Only
                        ' the description rectangle moves, so the price and total stay on the
                        ' row's first line unless the discount branch below rebuilds the
                        ' rectangles.
                        If Configuration.StationSettings.getInstance.Printer.PrintSubDesc Then
                            posY += gfx.MeasureString(line.Description, oFont).Height
                            rectDsc = New XRect(172, posY, 262, 15)

                            gfx.DrawString(line.SubDescription, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)
                        End If

                        tf.Alignment = XParagraphAlignment.Right
                        ' The price column shows the line total when a hold reference has been
                        ' printed or discount details are off. Otherwise it shows the list price,
                        ' with a second row for a discounted line.
                        If holdReferencePrinted Or Not Configuration.StoreSettings.getInstance.PrintDiscountDetails Then
                            gfx.DrawString(line.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, rectThw, XStringFormats.TopLeft)
                        Else
                            ' A discounted line takes two rows. The list price goes on the first;
                            ' then all rectangles move down one price-height, and the
                            ' DiscountPriceAt label and sale price go on the second, where the
                            ' line total also lands.
                            If Not line.ListPrice = line.SalePrice Then
                                gfx.DrawString(line.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, rectThw, XStringFormats.TopLeft)

                                posY += gfx.MeasureString(line.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont).Height
                                rectQty = New XRect(10, posY, 52, 15)
                                rectItm = New XRect(62, posY, 112, 15)
                                rectDsc = New XRect(174, posY, 262, 15)
                                rectThw = New XRect(436, posY, 86, 15)
                                rectTtl = New XRect(522, posY, 60, 15)
                                rectTax = New XRect(582, posY, 15, 7)
                                tf.Alignment = XParagraphAlignment.Left

                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.DiscountPriceAt, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)
                                tf.Alignment = XParagraphAlignment.Right
                                gfx.DrawString(line.SalePrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, rectThw, XStringFormats.TopLeft)
                            Else
                                gfx.DrawString(line.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, rectThw, XStringFormats.TopLeft)
                            End If
                        End If

                        ' N marks a row whose line tax is zero or negative, unless a hold
                        ' reference has been printed.
                        If Not holdReferencePrinted Then
                            If Not line.LineTax > 0 Then
                                gfx.DrawString("N", oFont, XBrushes.Black, rectTax, XStringFormats.TopLeft)
                            End If
                        End If
                        gfx.DrawString(line.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, rectTtl, XStringFormats.TopLeft)

                        'next line please..

                        posY += 5 + gfx.MeasureString(line.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont).Height


                        ' Maybe more than one line of string
                        ' extended notes

                        If Configuration.StationSettings.getInstance.Printer.ExtendedNotes Then
                            'print out the extended notes if they are there
                            'If we have notes now print out the amount here.

                            rectDsc = New XRect(230, posY, 350, 20)

                            Dim stpr As String = Notes.LoadNotes("I", line.SL & " &")

                            gfx.DrawString(stpr, oFont, XBrushes.Black, rectDsc, XStringFormats.TopLeft)

                            posY += 5 + gfx.MeasureString(stpr, oFont).Height
                        End If


                        'Print out the remaining
                        rectQty = New XRect(10, posY, 52, 15)
                        rectItm = New XRect(62, posY, 112, 15)
                        rectDsc = New XRect(174, posY, 262, 15)
                        rectThw = New XRect(436, posY, 86, 15)
                        rectTtl = New XRect(522, posY, 60, 15)
                        rectTax = New XRect(582, posY, 15, 7)

                        ' Counts this row as printed for the whole document, so the next page
                        ' skips it. It is reset to 0 only after saving.
                        TempNum += 1

                    End If
                End If

                StartLine += 1

            Next

            ' Leaves 15 points after the last drawn row before the count line.
            posY += 15

            ' The count covers every line item in the sale, not only those on this page, and it is
            ' drawn on every page.
            gfx.DrawString(currsale.getModelLineItems.Count & " " & StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont, XBrushes.Black, 15, posY)

            posY += 5 + gfx.MeasureString(currsale.getModelLineItems.Count & " " & StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont).Height

            ' The discount message depends on the hold reference. With none, a plain saved-amount
            ' line is drawn; with one not starting with Internal, the station's DiscountMessage
            ' choice is used; with one starting with Internal, nothing is printed.
            If currsale.Discount > 0 Then
                If currsale.HoldReference IsNot Nothing Then
                    If Not currsale.HoldReference.StartsWith("Internal") Then

                        Dim result As Boolean = True

                        ' Choices 1 to 3 give the saved amount, the saved percent, and the saved
                        ' percent with amount; choices 4 to 6 give the same three with the
                        ' Discount label. Any other value prints nothing and leaves posY
                        ' unchanged.
                        Select Case Configuration.StationSettings.getInstance.Printer.DiscountMessage
                            Case "1"c
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved & " " & currsale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, 15, posY)
                            Case "2"c
                                'Only show the discount percetage.
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved & " " & DiscountPercent(currsale) & "%", oFont, XBrushes.Black, 15, posY)
                            Case "3"c
                                'Show both the Percentage and the Name
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved & " " & DiscountPercent(currsale) & "% " & StyleSheet.getInstance.PrinterOutput.WhichIs & currsale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, 15, posY)
                            Case "4"c
                                'Only show the Dollar amount
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.Discount & " " & currsale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, 15, posY)
                            Case "5"c
                                'Only Show the Percentage
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.Discount & " " & DiscountPercent(currsale) & "%", oFont, XBrushes.Black, 15, posY)
                            Case "6"c
                                'Show both from both Items
                                gfx.DrawString(StyleSheet.getInstance.PrinterOutput.Discount & " " & DiscountPercent(currsale) & "% " & StyleSheet.getInstance.PrinterOutput.WhichIs & currsale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, 15, posY)
                            Case Else
                                'Configure Issue
                                result = False
                        End Select

                        If result Then
                            posY += 5 + gfx.MeasureString(StyleSheet.getInstance.PrinterOutput.YouSaved, oFont).Height
                        End If
                    End If

                Else
                    'Rim line item or Value line level
                    gfx.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved & " " & currsale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, XBrushes.Black, 15, posY)
                    ' Steps down by the measured height of the discount amount plus 5, the same
                    ' step that was reserved for it at the top.
                    posY += 5 + gfx.MeasureString(currsale.Discount, oFont).Height
                End If
            End If
            ItemsComplete = True

            ' The caller passes this y to SoldBy, the message and SuspendedAs, which add their own
            ' lines below it.
            Return posY
        End Function


    End Class

End Namespace
