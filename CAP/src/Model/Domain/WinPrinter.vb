' Lays out and prints the shop's paper documents with GDI+: sales receipts and their signature
' copies, layaway and gift receipts, quotes, pick lists, work orders, cash drawer reports, and a
' previewed grid of customer history rows. Each printing method stores what its pages need in
' fields, attaches its own PrintPage handler to the single shared PrintDocument, prints (the grid
' shows a preview dialog instead) and detaches the handler. Most page handlers draw fixed-position
' header blocks, then a list helper that skips the rows counted in TempNum or TempNum2 and sets
' MorePages when the page fills. The handler turns MorePages into HasMorePages and, after the last
' page, resets the counters and PageNum. Helpers share the current font field oFont and replace it
' through SetFont, so a helper that draws without setting it uses whatever font the previous
' helper left.
Imports CAP.PresentationModel
Imports CAP.PresentationModel.Interfaces
Imports CAP.CustomExceptions
Imports System.Drawing

#Region "Printer Class"

Namespace Model.Domain

    Public Class WinPrinter
        Implements IPrinter

#Region "Fields"

        ''' <summary>
        ''' One PrintDocument serves every job. Each job adds its page handler, prints, and removes
        ''' the handler again, so the next job draws only its own pages.
        ''' </summary>
        Private Printer As Drawing.Printing.PrintDocument
        ''' <summary>
        ''' Base font description built once in the constructor. Helpers copy its colour, size and
        ''' family into local Font descriptions, add offsets such as +5 for titles or +22 for the
        ''' document type, and turn the result into oFont through SetFont.
        ''' </summary>
        Private pFont As CAP.DomainModel.Font
        ''' <summary>
        ''' GDI+ font used by every DrawString and MeasureString in the class. Nearly every helper
        ''' replaces it through SetFont before drawing, so a measurement depends on which helper ran
        ''' last; LineItems, for instance, measures its reserved space with the font that
        ''' MessageSize or MessageQuoSize left behind.
        ''' </summary>
        Private oFont As Drawing.Font
        ''' <summary>
        ''' Page number drawn by ShortDate and InvoiceDate. A handler raises it by one when it asks
        ''' for another page and puts it back to 1 after the last page, so the next job starts again
        ''' at 1.
        ''' </summary>
        Private PageNum As Integer = 1
        ''' <summary>
        ''' Set by the list helpers (Grid, ListPickListItems, LineItems, LineItemsNoPrice,
        ''' PrintLayawayItems) while they walk their rows; page handlers read it afterwards to
        ''' decide HasMorePages. In all of these except Grid only the loop body assigns it, so an
        ''' empty list leaves the flag at whatever value it already held.
        ''' </summary>
        Private MorePages As Boolean = False
        ''' <summary>
        ''' Number of rows already drawn on earlier pages of the current job. List helpers skip
        ''' indexes below it and add one for each row they draw (Grid assigns the index after the
        ''' row just handled, which comes to the same thing). Each handler that uses it sets it back
        ''' to 0 on its final page, so the next job starts from the first row.
        ''' </summary>
        Private TempNum As Integer = 0
        ''' <summary>
        ''' Same counter for the layaway rows drawn by PrintLayawayItems; the layaway handlers
        ''' compare it with the layaway's item count to know when every row is out and the layaway
        ''' totals may follow.
        ''' </summary>
        Private TempNum2 As Integer = 0
        ''' <summary>
        ''' Sale handed to the current job. The layaway handlers read its HoldReference and
        ''' LayawayStart prints it, while LineItems, Total, TotalY, SoldTo and the date helpers read
        ''' Sale.CurrentSale instead.
        ''' </summary>
        Private oSale As Sale
        ''' <summary>
        ''' Set True at the end of every LineItems or LineItemsNoPrice call. The layaway handlers
        ''' draw the sale-line section only while it is False and otherwise start the layaway rows
        ''' at 438. The receipt, copy, layaway, gift and work order handlers clear it after their
        ''' last page; the quote, grid and pick-list handlers leave it as it is.
        ''' </summary>
        Private ItemsComplete As Boolean = False
        ''' <summary>
        ''' Line items of the sale passed to PrintPickList, read by every pick-list page of that
        ''' job.
        ''' </summary>
        Private Property lstLineItems As List(Of LineItem)
        ''' <summary>
        ''' Reference text passed to PrintQuote; SuspendedAs prints it on each quote page when the
        ''' station prints sales codes.
        ''' </summary>
        Private Property pReferance As String
        ''' <summary>
        ''' Drawer report passed in by either cash drawer method. Only its StartTime and EndTime are
        ''' read, by CashDrawerReportFromTo; the tender amounts come from CashDrawer.GetCashDrawer.
        ''' </summary>
        Private pIDrawer As ICashDrawerReport
        Private SigCopy As Boolean = False
        ''' <summary>
        ''' Flag passed in by the copy jobs. NormalSale reads True as "draw no sale rows" and prints
        ''' only the totals, while PrintSaleLayawaySig hands it to LineItems as a number.
        ''' </summary>
        Private SigLineItem As Boolean = False

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Prepares the one PrintDocument that every job uses, together with the base font. The
        ''' font takes the style sheet's main colour, family and emphasis but a fixed 9-point size,
        ''' and its Emphasis is a new list filled item by item, so later edits to either list leave
        ''' the other alone.
        ''' </summary>
        Sub New(ByRef ConfigPrinter As CAP.Configuration.Printer)
            Printer = New Drawing.Printing.PrintDocument
            ' Type.GetType("Mono.Runtime") returns Nothing on the .NET Framework, so there the
            ' unit handler is never attached and pages draw in the default 1/100 inch units.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then AddHandler Printer.PrintPage, AddressOf MonoPageUnits
            Dim GlobalStyle As StyleSheet = StyleSheet.getInstance()
            pFont = New CAP.DomainModel.Font
            pFont.Color = GlobalStyle.Main.cFont.Color
            pFont.Emphasis = New List(Of String)
            For Each item In GlobalStyle.Main.cFont.Emphasis
                pFont.Emphasis.Add(item)
            Next
            ' Every other text size in the class is an offset from this 9, so changing it scales
            ' titles, headers and rows together.
            pFont.Size = 9
            pFont.Type = GlobalStyle.Main.cFont.Type
            oFont = SetFont(pFont)
        End Sub

        ''' <summary>
        ''' Under Mono, libgdiplus places text on a printer page in points while it draws lines and
        ''' boxes in the 1/100 inch units these layouts use, so text drawn in a box lands outside
        ''' the box's clip and is lost. Drawing each printed page in points scaled to 1/100 inch
        ''' puts both on one grid (fonts come out at 0.72 of their size). Added first, this runs
        ''' before every job's page handler; a preview draws on a bitmap and is left alone.
        ''' </summary>
        Private Sub MonoPageUnits(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
            If Printer.PrintController.IsPreview Then Return
            e.Graphics.PageUnit = GraphicsUnit.Point
            e.Graphics.ScaleTransform(0.72F, 0.72F)
        End Sub

#End Region

#Region "Destructor"

        ''' <summary>
        ''' Has no body: each job begins and finishes its work inside its own Printer.Print call, so
        ''' there is nothing held open to release here.
        ''' </summary>
        Public Sub Close() Implements IPrinter.Close

        End Sub

#End Region

#Region "Open Method"

        ''' <summary>
        ''' Has no body: the constructor already builds the document and font, and each job attaches
        ''' its handler when it is called.
        ''' </summary>
        Public Sub Open() Implements IPrinter.Open

        End Sub

#End Region

#Region "Print Grid"

        ''' <summary>
        ''' History data for the grid, set by PrintGrid and read by PrintGrid_PrintPage and Grid on
        ''' every page of the preview.
        ''' </summary>
        Private Property lICustomerSalesHistory As ICustomerSalesHistory

        ''' <summary>
        ''' Shows the grid in a modal print preview rather than printing at once. The preview, and
        ''' any print started from its dialog, raises PrintPage while the handler is attached;
        ''' ShowDialog returns only when the dialog closes, so removing the handler afterwards
        ''' cannot cut a rendering short.
        ''' </summary>
        Public Sub PrintGrid(ByRef pICustomerSalesHistory As ICustomerSalesHistory) Implements IPrinter.PrintGrid

            AddHandler Printer.PrintPage, AddressOf PrintGrid_PrintPage
            lICustomerSalesHistory = pICustomerSalesHistory

            Dim pPrintPreview As New PrintPreviewDialog
            pPrintPreview.Document = Printer
            pPrintPreview.ShowDialog()
            ' Detaching matters because the same PrintDocument serves every job; left attached,
            ' this handler would also draw over the next job's pages.
            RemoveHandler Printer.PrintPage, AddressOf PrintGrid_PrintPage
        End Sub

        ''' <summary>
        ''' Lays out one grid page: the sale date at the left, the company name and the list title
        ''' stacked at x 400, then the grid itself from just below the title.
        ''' </summary>
        Private Sub PrintGrid_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' YDate leaves y at 20, so the company name starts on the same line as the date;
            ' CompanyName and SubTitle each return the y below their own text.
            Dim y As Integer = 20

            'Calculate Location Print
            YDate(y, e)

            'Calculate Location Print
            y = CompanyName(y, e)
            y = SubTitle(y, e, lICustomerSalesHistory.Title)

            'Calculate Location Print
            Grid(y, e)

            ' Grid sets MorePages when a row no longer fits and leaves TempNum on that row, so the
            ' next page resumes there; after the last page TempNum and PageNum are reset for the
            ' next grid.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

#End Region

#Region "Draw Square Text"

        ''' <summary>
        ''' Draws one grid cell: the text wraps and clips to the Len by Hei rectangle at (x, y)
        ''' under the given alignment, using the current oFont, and Box adds a one-unit black
        ''' border. The ByRef parameters are only read.
        ''' </summary>
        Private Sub DrawSquareText(ByRef x As Integer, ByRef y As Integer, ByRef Len As Integer, ByRef Hei As Integer, ByRef line As String, ByRef Alignment As StringFormat, ByRef Box As Boolean, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            'define rectangle to hold text
            Dim rect As New Rectangle(x, y, Len, Hei)

            'Draw the string in the rectangle
            e.Graphics.DrawString(line, oFont, Brushes.Black, rect, Alignment)

            'draw a border around the rectangle
            'this is useful for debugging alignmnet and sizing
            If Box Then e.Graphics.DrawRectangle(Pens.Black, rect)

        End Sub

#End Region

#Region "Find Best Columns"

        ''' <summary>
        ''' Works out the grid's column widths. Each column starts at its header's measured width
        ''' plus 10, each row of a known type can widen a column to its text width plus 10, and then
        ''' every width is scaled so the total equals the paper width less 10. Example: widths 100,
        ''' 200 and 100 on paper 850 wide give a ratio of 840 / 400 = 2.1 and widths 210, 420 and
        ''' 210.
        ''' </summary>
        Private Function FindBestW(ByRef header As List(Of String), ByRef rows As List(Of Object), ByRef e As System.Drawing.Printing.PrintPageEventArgs) As List(Of Integer)

            Dim nCol As New List(Of Integer)
            'Find Headers
            For Each item As String In header
                Dim Temp As Integer
                Temp = CInt(e.Graphics.MeasureString(item, oFont).Width + 10)
                nCol.Add(Temp)
            Next

            'Check Items agenst Headers and get best Length
            For Each item As Object In rows
                ' Rows are plain Objects, so the field reads are late-bound and resolved at run
                ' time. The header list must hold at least as many entries as the fields read for
                ' the row's type (nine for SalesHistory, six for AccountHistory, five for
                ' Suspend), or indexing nCol raises ArgumentOutOfRangeException; rows of other
                ' types change nothing.
                If TypeOf (item) Is SalesHistory Then

                    Dim Temp As Integer
                    ' The test compares the bare text width with a width that already includes
                    ' padding: a 95-wide column (85 plus 10) ignores a date 92 wide but becomes
                    ' 108 for one 98 wide.
                    If nCol(0) < e.Graphics.MeasureString(item.sDate, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.sDate, oFont).Width)
                        nCol(0) = Temp + 10
                    End If

                    If nCol(1) < e.Graphics.MeasureString(item.Description, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Description, oFont).Width)
                        nCol(1) = Temp + 10
                    End If

                    If nCol(2) < e.Graphics.MeasureString(item.Qty, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Qty, oFont).Width)
                        nCol(2) = Temp + 10
                    End If

                    If nCol(3) < e.Graphics.MeasureString(item.Price, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Price, oFont).Width)
                        nCol(3) = Temp + 10
                    End If

                    If nCol(4) < e.Graphics.MeasureString(item.Total, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Total, oFont).Width)
                        nCol(4) = Temp + 10
                    End If

                    If nCol(5) < e.Graphics.MeasureString(item.Invoice, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Invoice, oFont).Width)
                        nCol(5) = Temp + 10
                    End If

                    If nCol(6) < e.Graphics.MeasureString(item.SL, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.SL, oFont).Width)
                        nCol(6) = Temp + 10
                    End If

                    If nCol(7) < e.Graphics.MeasureString(item.ItemID, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.ItemID, oFont).Width)
                        nCol(7) = Temp + 10
                    End If

                    If nCol(8) < e.Graphics.MeasureString(item.SubDescription, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.SubDescription, oFont).Width)
                        nCol(8) = Temp + 10
                    End If

                ElseIf TypeOf (item) Is AccountHistory Then

                    Dim Temp As Integer
                    If nCol(0) < e.Graphics.MeasureString(item.sDate, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.sDate, oFont).Width)
                        nCol(0) = Temp + 10
                    End If

                    If nCol(1) < e.Graphics.MeasureString(item.Invoice, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Invoice, oFont).Width)
                        nCol(1) = Temp + 10
                    End If

                    If nCol(2) < e.Graphics.MeasureString(item.Charges, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Charges, oFont).Width)
                        nCol(2) = Temp + 10
                    End If

                    If nCol(3) < e.Graphics.MeasureString(item.PaymentType, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.PaymentType, oFont).Width)
                        nCol(3) = Temp + 10
                    End If

                    If nCol(4) < e.Graphics.MeasureString(item.Payment, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Payment, oFont).Width)
                        nCol(4) = Temp + 10
                    End If

                    If nCol(5) < e.Graphics.MeasureString(item.Balance, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Balance, oFont).Width)
                        nCol(5) = Temp + 10
                    End If

                ElseIf TypeOf (item) Is Suspend Then

                    Dim Temp As Integer
                    If nCol(0) < e.Graphics.MeasureString(item.Reference, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Reference, oFont).Width)
                        nCol(0) = Temp + 10
                    End If

                    If nCol(1) < e.Graphics.MeasureString(item.Name, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Name, oFont).Width)
                        nCol(1) = Temp + 10
                    End If

                    If nCol(2) < e.Graphics.MeasureString(item.SalesCode, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.SalesCode, oFont).Width)
                        nCol(2) = Temp + 10
                    End If

                    If nCol(3) < e.Graphics.MeasureString(item.TimeStamp, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.TimeStamp, oFont).Width)
                        nCol(3) = Temp + 10
                    End If

                    If nCol(4) < e.Graphics.MeasureString(item.Total, oFont).Width Then
                        Temp = CInt(e.Graphics.MeasureString(item.Total, oFont).Width)
                        nCol(4) = Temp + 10
                    End If

                End If
            Next

            Dim TotalWidth As Integer = 0
            For Each col As Integer In nCol
                TotalWidth += col
            Next

            Dim PaperWidth As Integer = e.PageSettings.PaperSize.Width - 10

            ' Widths are scaled down as well as up. CInt rounds each product separately, so the
            ' scaled widths can sum to a unit or two away from the paper width. With no columns at
            ' all TotalWidth is 0, the ratio is infinite and CDec raises an OverflowException.
            If Not TotalWidth = PaperWidth Then

                Dim tmpList As New List(Of Integer)

                Dim i As Decimal = CDec(CDbl(PaperWidth) / CDbl(TotalWidth))
                For Each col As Integer In nCol
                    tmpList.Add(CInt(CDec(col) * i))
                Next

                Return tmpList
            Else
                Return nCol
            End If
        End Function

#End Region

#Region "Print Grid"

        ''' <summary>
        ''' Draws the grid section of a page. The type of the first history row picks one of three
        ''' layouts; each writes the list description, a boxed heading row, then boxed data rows
        ''' starting at TempNum until y passes 40 units above the paper's bottom edge. The list must
        ''' hold at least one row, since element 0 is read first. oFont3 is the bold heading font
        ''' and oFont2 the plain row font.
        ''' </summary>
        Private Sub Grid(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            Dim frmt As New StringFormat
            Dim oStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim oFont2 As New CAP.DomainModel.Font
            Dim oFont3 As New CAP.DomainModel.Font

            oFont3.Color = pFont.Color
            oFont3.Emphasis = New List(Of String)
            oFont3.Emphasis.Add("Bold")
            oFont3.Size = pFont.Size
            oFont3.Type = pFont.Type

            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type

            ' Setting bold before FindBestW runs means every column width, for headings and rows
            ' alike, is measured in the bold heading font.
            oFont = SetFont(oFont3)

            If TypeOf (lICustomerSalesHistory.lstSalesHistory(0)) Is SalesHistory Then

                '########### Find Best Col Widths ########
                Dim yh As Integer
                Dim x As Integer

                'Rows
                '###### Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstSalesHistory(0).Description, oFont).Height + 5)
                x = 5

                'find Col Widths
                Dim iCol As List(Of Integer) = FindBestW(lICustomerSalesHistory.lstHeaders, lICustomerSalesHistory.lstSalesHistory, e)

                'Print Header
                frmt.Alignment = StringAlignment.Near
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5)
                ' The description goes unboxed into a fixed 500-wide cell at x 5; y then moves
                ' below it by its height plus 5.
                DrawSquareText(x, y, 500, yh, lICustomerSalesHistory.Description, frmt, False, e)
                y = CInt(y + (e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5))

                '###### Column Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height + 5)
                ' iCol holds one width per header, so this loop and FindBestW agree on the column
                ' count; x accumulates the widths and returns to 5 for the first data row.
                For i = 0 To lICustomerSalesHistory.lstHeaders.Count - 1
                    DrawSquareText(x, y, iCol(i), yh, lICustomerSalesHistory.lstHeaders(i), frmt, True, e)
                    x += iCol(i)
                Next
                x = 5
                y = CInt(y + (5 + e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height))

                '###### Items ######
                MorePages = False
                ' eTemp is the first row not yet drawn on an earlier page; rows before it are left
                ' out of this page.
                Dim eTemp As Integer = TempNum

                For i As Integer = eTemp To lICustomerSalesHistory.lstSalesHistory.Count - 1
                    Dim jTemp As Object = lICustomerSalesHistory.lstSalesHistory(i)
                    ' The fit test runs before a row is drawn and looks at y only, not at the
                    ' row's height. On paper 1100 units tall the page ends once y exceeds 1060;
                    ' TempNum already names this row, so the next page starts with it.
                    If y > e.PageSettings.PaperSize.Height - 40 Then
                        MorePages = True
                        Exit For
                    Else
                        MorePages = False
                    End If

                    yh = CInt(e.Graphics.MeasureString(jTemp.Description, oFont).Height + 5)

                    If TypeOf (jTemp) Is SalesHistory Then
                        Dim iPrint As Integer = 0
                        Dim NormalPrice As Boolean = True
                        ' A SalesHistory row with an empty Price is drawn in bold, and its last
                        ' four cells (Invoice, SL, ItemID, SubDescription) get no border because
                        ' NormalPrice doubles as the Box flag; rows with a price use the plain
                        ' font and full borders.
                        If jTemp.price = "" Then
                            NormalPrice = False
                            oFont = SetFont(oFont3)
                        Else
                            oFont = SetFont(oFont2)
                        End If

                        frmt.Alignment = StringAlignment.Center
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.sDate, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Near
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Description, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Center
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Qty, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Far
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Price, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Total, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Invoice, frmt, NormalPrice, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.SL, frmt, NormalPrice, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Near
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.ItemID, frmt, NormalPrice, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.SubDescription, frmt, NormalPrice, e)

                        x = 5
                        ' The row moves y by its Description height plus 5, measured in the font
                        ' chosen for this row, the same measure that set the cell height yh.
                        y = CInt(y + (5 + e.Graphics.MeasureString(jTemp.Description, oFont).Height))
                    End If

                    ' TempNum holds the next row to draw, so an interrupted page resumes exactly
                    ' at the row that did not fit.
                    TempNum = i + 1
                Next

            ElseIf TypeOf (lICustomerSalesHistory.lstSalesHistory(0)) Is AccountHistory Then
                '########### Find Best Col Widths ########
                Dim yh As Integer
                Dim x As Integer

                'Rows
                '###### Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstSalesHistory(0).PaymentType, oFont).Height + 5)
                x = 5

                'find Col Widths
                Dim iCol As List(Of Integer) = FindBestW(lICustomerSalesHistory.lstHeaders, lICustomerSalesHistory.lstSalesHistory, e)

                'Print Header
                frmt.Alignment = StringAlignment.Near
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5)
                DrawSquareText(x, y, 500, yh, lICustomerSalesHistory.Description, frmt, False, e)
                y = CInt(y + (e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5))

                '###### Column Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height + 5)
                frmt.Alignment = StringAlignment.Center
                For i = 0 To lICustomerSalesHistory.lstHeaders.Count - 1
                    DrawSquareText(x, y, iCol(i), yh, lICustomerSalesHistory.lstHeaders(i), frmt, True, e)
                    x += iCol(i)
                Next
                x = 5
                y = CInt(y + (5 + e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height))

                '###### Items ######
                MorePages = False
                Dim eTemp As Integer = TempNum
                ' Account rows are always drawn in the plain font; only the headings above them
                ' stay bold.
                oFont = SetFont(oFont2)
                For i As Integer = eTemp To lICustomerSalesHistory.lstSalesHistory.Count - 1
                    Dim jTemp As Object = lICustomerSalesHistory.lstSalesHistory(i)
                    If y > e.PageSettings.PaperSize.Height - 40 Then
                        MorePages = True
                        Exit For
                    Else
                        MorePages = False
                    End If

                    ' The row height is the larger of the Balance and Invoice text heights plus 5,
                    ' so a multi-line invoice value raises the whole row; y then moves by that
                    ' same height.
                    yh = CInt(e.Graphics.MeasureString(jTemp.Balance, oFont).Height + 5)

                    Dim LstCpt As Integer = CInt(e.Graphics.MeasureString(jTemp.Invoice, oFont).Height + 5)

                    If LstCpt > yh Then
                        yh = LstCpt
                    End If

                    If TypeOf (jTemp) Is AccountHistory Then
                        Dim iPrint As Integer = 0
                        Dim NormalPrice As Boolean = True

                        frmt.Alignment = StringAlignment.Center
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.sDate, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Far
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Invoice, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Charges, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Near
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.PaymentType, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Far
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Payment, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Balance, frmt, NormalPrice, e)

                        x = 5
                        y += yh
                    End If

                    TempNum = i + 1
                Next

            ElseIf TypeOf (lICustomerSalesHistory.lstSalesHistory(0)) Is Suspend Then

                '########### Find Best Col Widths ########
                Dim yh As Integer
                Dim x As Integer

                'Rows
                '###### Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstSalesHistory(0).Reference, oFont).Height + 5)
                x = 5

                'find Col Widths
                Dim iCol As List(Of Integer) = FindBestW(lICustomerSalesHistory.lstHeaders, lICustomerSalesHistory.lstSalesHistory, e)

                'Print Header
                frmt.Alignment = StringAlignment.Near
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5)
                DrawSquareText(x, y, 500, yh, lICustomerSalesHistory.Description, frmt, False, e)
                y = CInt(y + (e.Graphics.MeasureString(lICustomerSalesHistory.Description, oFont).Height + 5))

                '###### Column Header ######
                yh = CInt(e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height + 5)
                frmt.Alignment = StringAlignment.Center
                For i = 0 To lICustomerSalesHistory.lstHeaders.Count - 1
                    DrawSquareText(x, y, iCol(i), yh, lICustomerSalesHistory.lstHeaders(i), frmt, True, e)
                    x += iCol(i)
                Next
                x = 5
                y = CInt(y + (5 + e.Graphics.MeasureString(lICustomerSalesHistory.lstHeaders(0), oFont).Height))

                '###### Items ######
                MorePages = False
                Dim eTemp As Integer = TempNum
                ' Suspended rows use the plain font, and each row's height is the larger of its
                ' Total and Reference text heights plus 5.
                oFont = SetFont(oFont2)
                For i As Integer = eTemp To lICustomerSalesHistory.lstSalesHistory.Count - 1
                    Dim jTemp As Object = lICustomerSalesHistory.lstSalesHistory(i)
                    If y > e.PageSettings.PaperSize.Height - 40 Then
                        MorePages = True
                        Exit For
                    Else
                        MorePages = False
                    End If

                    yh = CInt(e.Graphics.MeasureString(jTemp.Total, oFont).Height + 5)

                    Dim LstCpt As Integer = CInt(e.Graphics.MeasureString(jTemp.Reference, oFont).Height + 5)

                    If LstCpt > yh Then
                        yh = LstCpt
                    End If

                    If TypeOf (jTemp) Is Suspend Then
                        Dim iPrint As Integer = 0

                        ' Reference, Name and SalesCode are right-aligned, TimeStamp left-aligned
                        ' and Total right-aligned again, because frmt keeps whichever alignment
                        ' was set last.
                        frmt.Alignment = StringAlignment.Far
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Reference, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Name, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.SalesCode, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Near
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.TimeStamp, frmt, True, e)
                        x += iCol(iPrint)
                        iPrint += 1

                        frmt.Alignment = StringAlignment.Far
                        DrawSquareText(x, y, iCol(iPrint), yh, jTemp.Total, frmt, True, e)

                        x = 5
                        y += yh
                    End If
                    TempNum = i + 1
                Next

            End If

        End Sub

#End Region

#Region "Print Sub Title"

        ''' <summary>
        ''' Draws the grid title at x 400 in the base font enlarged by 5 points with the base
        ''' emphasis, and returns the y just below it instead of changing the ByRef y.
        ''' </summary>
        Private Function SubTitle(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal line As String) As Integer

            Dim oStore As CAP.Configuration.Registration = CAP.Configuration.Registration.Instance()

            Dim sLine As String = line

            With oStore
                Dim oFont2 As New CAP.DomainModel.Font

                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                For Each item In pFont.Emphasis
                    oFont2.Emphasis.Add(item)
                Next
                oFont2.Size = pFont.Size + 5
                oFont2.Type = pFont.Type

                oFont = SetFont(oFont2)

                e.Graphics.DrawString(sLine, oFont, Brushes.Black, 400, y)

                Return CInt(e.Graphics.MeasureString(sLine, oFont).Height + y)

            End With
        End Function

#End Region

#Region "YDate"

        ''' <summary>
        ''' Writes the current sale's date at (10, y) in the plain base font; y is not moved, so the
        ''' caller's next block starts on the same line.
        ''' </summary>
        Private Sub YDate(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oFont2 As New CAP.DomainModel.Font

            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type

            oFont = SetFont(oFont2)

            e.Graphics.DrawString(Sale.CurrentSale.SaleDate.ToString, oFont, Brushes.Black, 10, y)

        End Sub

#End Region

#Region "Print Company Name"

        ''' <summary>
        ''' Draws the registered company name at x 400 in the base font plus 5 points and returns
        ''' the y below it; the caller's y is left as it was passed.
        ''' </summary>
        Private Function CompanyName(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer

            Dim oStore As CAP.Configuration.Registration = CAP.Configuration.Registration.Instance()

            Dim sLine As String = ""
            sLine = oStore.Company

            With oStore
                Dim oFont2 As New CAP.DomainModel.Font

                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                For Each item In pFont.Emphasis
                    oFont2.Emphasis.Add(item)
                Next
                oFont2.Size = pFont.Size + 5
                oFont2.Type = pFont.Type

                oFont = SetFont(oFont2)

                e.Graphics.DrawString(sLine, oFont, Brushes.Black, 400, y)

                Return CInt(e.Graphics.MeasureString(sLine, oFont).Height + y)

            End With
        End Function

#End Region

#Region "Cash Drawer"

        ''' <summary>
        ''' Prints the drawer report straight to the printer. Only StartTime and EndTime come from
        ''' IDrawer; the tender amounts are read from CashDrawer.GetCashDrawer inside the page
        ''' handler.
        ''' </summary>
        Public Sub printCashDrawerReport(ByRef IDrawer As CAP.PresentationModel.Interfaces.ICashDrawerReport) Implements IPrinter.printCashDrawerReport

            AddHandler Printer.PrintPage, AddressOf PrintCashDrawerReport_PrintPage
            pIDrawer = IDrawer
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintCashDrawerReport_PrintPage
        End Sub

        'Print Drawer Report
        Private Sub PrintCashDrawerReport_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            ' Draws the whole report on one page: this handler never sets HasMorePages, so it
            ' keeps its default False and the report is always a single page however many tenders
            ' there are.
            CompanyNameLogo(e)

            ' The title uses the base size plus 10 points, where the other documents use plus 22.
            DocumentType(e, StyleSheet.getInstance.CashDrawerReport.Title, 10)

            StoreStation(e)

            ShortDate(e)

            CashDrawerReportFromTo(e)

            CashDrawerReportOutline(e)

            CashDrawerReportItems(e)

        End Sub

        ''' <summary>
        ''' Lists each tender's amount and name in two columns under the heading strip, then a total
        ''' line and the cash remaining. Amounts are right-aligned in a 390-wide cell at x 0 and
        ''' names left-aligned in a cell at x 410; rows begin at 270, directly beneath the strip
        ''' drawn from 250 to 270.
        ''' </summary>
        Private Sub CashDrawerReportItems(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim frmt As New StringFormat
            Dim yLine As Integer = 270
            Dim AmountRect As Rectangle = New Rectangle(0, yLine, 390, 20)
            Dim TenderRect As Rectangle = New Rectangle(410, yLine, 390, 20)

            Dim Drawer As CashDrawer = CashDrawer.GetCashDrawer
            Dim Tender = Drawer.report
            Dim Total As Decimal
            Total = 0.00
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            frmt.LineAlignment = StringAlignment.Center
            ' Tenders whose key reads "On Account" in any letter case are left out of both the
            ' rows and the total. Example: Cash 100, Check 50 and On Account 30 give two rows and
            ' a total of 150.
            For Each item In Tender
                If UCase(item.Key) <> UCase("On Account") Then
                    frmt.Alignment = StringAlignment.Far
                    ' Each amount is formatted as currency for the culture named by the style
                    ' sheet's currencyCode; CreateSpecificCulture throws CultureNotFoundException
                    ' for a name it does not recognise, which stops the page.
                    e.Graphics.DrawString(item.Value.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, AmountRect, frmt)
                    frmt.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(item.Key, oFont, Brushes.Black, TenderRect, frmt)

                    ' The next row starts this amount's text height plus 5 lower, and both cells
                    ' are rebuilt at the new y.
                    yLine = CInt(yLine + (5 + e.Graphics.MeasureString(item.Value.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont).Height))
                    AmountRect = New Rectangle(0, yLine, 390, 20)
                    TenderRect = New Rectangle(410, yLine, 390, 20)
                    Total += item.Value
                End If
            Next
            '######## Add Spaces AMOUNTS TOTAL TENDERED ##############
            yLine = yLine + 10
            ' A 10-unit gap separates the tender rows from the total line.
            AmountRect = New Rectangle(0, yLine, 390, 20)
            TenderRect = New Rectangle(410, yLine, 390, 20)
            'Add Totals for tenders
            frmt.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, AmountRect, frmt)
            frmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString(StyleSheet.getInstance().PrinterOutput.Total, oFont, Brushes.Black, TenderRect, frmt)
            ' ########## Move to next Line DRAWER TOTAL IN DRAWER ##############
            yLine = CInt(yLine + (5 + e.Graphics.MeasureString(Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont).Height))
            AmountRect = New Rectangle(0, yLine, 390, 20)
            TenderRect = New Rectangle(410, yLine, 390, 20)
            frmt.Alignment = StringAlignment.Far
            ' The remaining-cash figure is Drawer.CashTotal as the drawer reports it, not a sum of
            ' the rows above.
            e.Graphics.DrawString(Drawer.CashTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, AmountRect, frmt)
            frmt.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Remaining in Drawer", oFont, Brushes.Black, TenderRect, frmt)

        End Sub

        'From Date To Date On Date Printed
        Private Sub CashDrawerReportFromTo(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Writes "from start to end on today" at (0, 230) in the base font, with the words
            ' from the style sheet, the times from the drawer report and the date taken from the
            ' clock at print time.
            Dim oGlobalStyle As StyleSheet = StyleSheet.getInstance()
            oFont = SetFont(pFont)
            e.Graphics.DrawString(oGlobalStyle.CashDrawerResults.From + " " + pIDrawer.StartTime.ToShortTimeString() + " " + oGlobalStyle.CashDrawerResults.ToR + " " + pIDrawer.EndTime.ToShortTimeString() + " " + oGlobalStyle.CashDrawerResults.OnR + " " + Now.ToShortDateString(), oFont, Brushes.Black, 0, 230)
        End Sub

        'Outline For Cash Drawer Report
        Private Sub CashDrawerReportOutline(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Draws a 780-high frame from y 250 across the printable width, a silver 20-high strip
            ' at its top and two 400-wide heading cells for amounts and tender types;
            ' CashDrawerReportItems places its two columns under these cells.
            Dim oPen As New Pen(Brushes.Black, 1)
            Dim yLine As Integer = 250
            'Draw outline, with fill color 
            e.Graphics.DrawRectangle(oPen, 0, yLine, e.PageSettings.PrintableArea.Width, 780)
            e.Graphics.FillRectangle(Brushes.Silver, 0, yLine, e.PageSettings.PrintableArea.Width, 20)
            e.Graphics.DrawRectangle(oPen, 0, yLine, e.PageSettings.PrintableArea.Width, 20)

            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            oFont = SetFont(pFont)
            frmt.Alignment = StringAlignment.Center
            frmt.LineAlignment = StringAlignment.Center

            'AMOUNTS
            Dim iRect As New Rectangle(0, yLine, 400, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Amount.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Tenders  
            iRect = New Rectangle(400, yLine, 400, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.TendersTypes.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)
        End Sub

        ''' <summary>
        ''' Uses the same page handler as printCashDrawerReport, so the page it prints matches that
        ''' report's.
        ''' </summary>
        Public Sub printCashDrawerReportSummary(ByRef IDrawer As CAP.PresentationModel.Interfaces.ICashDrawerReport) Implements IPrinter.printCashDrawerReportSummary

            AddHandler Printer.PrintPage, AddressOf PrintCashDrawerReport_PrintPage
            pIDrawer = IDrawer
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintCashDrawerReport_PrintPage
        End Sub
#End Region

        ''' <summary>
        ''' True when the document's printer name is not empty; in VB a Nothing string also equals
        ''' "", so a missing name gives False.
        ''' </summary>
        Public ReadOnly Property PrinterOn As Boolean Implements IPrinter.PrinterOn
            Get
                If Printer.PrinterSettings.PrinterName <> "" Then
                    Return True
                Else
                    Return False
                End If
            End Get
        End Property

#Region "Print Pick List"

        ''' <summary>
        ''' Keeps the sale's line items in a field for the page handler, which Print may call
        ''' several times for one job.
        ''' </summary>
        Public Sub PrintPickList(ByVal pSale As Sale) Implements IPrinter.PrintPickList

            AddHandler Printer.PrintPage, AddressOf PrintPickList_PrintPage

            lstLineItems = pSale.getModelLineItems

            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintPickList_PrintPage

        End Sub

#End Region

#Region "Print Pick List"

        ''' <summary>
        ''' Pick-list page: header blocks, the sold-to block, the column frame at 300 and the rows
        ''' from 320, under a title at the base size plus 22 points.
        ''' </summary>
        Private Sub PrintPickList_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.PickList, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            ShortDate(e)

            'Calculate Location Print
            SoldTo(e)

            PickListOutline(e)

            ListPickListItems(e, lstLineItems)

            ' ListPickListItems sets MorePages when y passes 980 with lines still to draw, and
            ' TempNum counts the lines already drawn so the next page skips them.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                e.HasMorePages = False
                PageNum = 1
            End If

        End Sub

#End Region

#Region "Price List Outline"

        ''' <summary>
        ''' Frame from y 300, 730 high, with a silver 20-high heading strip split into seven cells:
        ''' line at 0 to 70, item ID 70 to 160, description 160 to 450, back 450 to 550, front 550
        ''' to 650, quantity 650 to 710 and pulled 710 to 800. ListPickListItems uses the same x
        ''' positions and widths for every row.
        ''' </summary>
        Private Sub PickListOutline(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Dim oPen As New Pen(Brushes.Black, 1)
            'Drawing outline, with fill color 
            e.Graphics.DrawRectangle(oPen, 0, 300, e.PageSettings.PrintableArea.Width, 730)
            e.Graphics.FillRectangle(Brushes.Silver, 0, 300, e.PageSettings.PrintableArea.Width, 20)
            e.Graphics.DrawRectangle(oPen, 0, 300, e.PageSettings.PrintableArea.Width, 20)

            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            oFont = SetFont(pFont)
            frmt.Alignment = StringAlignment.Center
            frmt.LineAlignment = StringAlignment.Center

            'Line
            Dim iRect As New Rectangle(0, 300, 70, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Line.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Item-ID
            iRect = New Rectangle(70, 300, 90, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.ItemID.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Description
            iRect = New Rectangle(160, 300, 290, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Description.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Loc Back
            iRect = New Rectangle(450, 300, 100, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.LocBack.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Loc Front
            iRect = New Rectangle(550, 300, 100, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.LocFront.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Qty
            iRect = New Rectangle(650, 300, 60, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Qty.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Pulled
            iRect = New Rectangle(710, 300, 90, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Pulled.ToUpper, oFont, Brushes.Black, iRect, frmt)
        End Sub

#End Region

#Region "List Pick List Items"

        ''' <summary>
        ''' Draws pick-list rows from y 320. The parameter hides the field of the same name, so the
        ''' list passed in is the one drawn. i numbers lines from 1, and a line is drawn only when
        ''' TempNum is at most i - 1, meaning it was not drawn on an earlier page.
        ''' </summary>
        Private Sub ListPickListItems(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef lstLineItems As List(Of LineItem))
            Dim frmt As New StringFormat
            Dim nStyleSheet As StyleSheet = StyleSheet.getInstance()

            Dim nFont As New CAP.DomainModel.Font
            nFont.Color = pFont.Color
            nFont.Emphasis = New List(Of String)
            nFont.Size = pFont.Size
            nFont.Type = pFont.Type
            oFont = SetFont(nFont)
            frmt.LineAlignment = StringAlignment.Center

            Dim y As Integer = 320

            Dim ItemLine As Rectangle = New Rectangle(0, y, 70, 20)
            Dim ItemID As Rectangle = New Rectangle(70, y, 90, 20)
            Dim Description As Rectangle = New Rectangle(160, y, 290, 20)
            Dim LocBack As Rectangle = New Rectangle(450, y, 100, 20)
            Dim LocFront As Rectangle = New Rectangle(550, y, 100, 20)
            Dim Qty As Rectangle = New Rectangle(650, y, 60, 20)
            Dim Pulled As Rectangle = New Rectangle(710, y, 90, 20)

            Dim i As Integer = 1
            For Each item As LineItem In lstLineItems

                If y > 980 Then
                    MorePages = True
                Else
                    MorePages = False

                    If Not (TempNum > i - 1) Then

                        'Draw outline, with fill color
                        If i Mod 2 = 0 Then
                            ' Even-numbered lines get a light grey band 798 wide from x 1, inside
                            ' the frame's border, drawn first so the text sits on top of it.
                            e.Graphics.FillRectangle(Brushes.LightGray, 1, y, 798, 20)
                        End If

                        frmt.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(i, oFont, Brushes.Black, ItemLine, frmt)
                        e.Graphics.DrawString(item.InventoryUID, oFont, Brushes.Black, ItemID, frmt)
                        e.Graphics.DrawString(item.Description, oFont, Brushes.Black, Description, frmt)
                        e.Graphics.DrawString(item.Item.LocBack, oFont, Brushes.Black, LocBack, frmt)
                        e.Graphics.DrawString(item.Item.LocFront, oFont, Brushes.Black, LocFront, frmt)
                        e.Graphics.DrawString(item.Qty, oFont, Brushes.Black, Qty, frmt)
                        frmt.Alignment = StringAlignment.Center
                        e.Graphics.DrawString("______", oFont, Brushes.Black, Pulled, frmt)

                        ' The row pitch is the measured height of the inventory UID plus 5, not
                        ' the 20-unit cell height.
                        y = CInt(y + (5 + e.Graphics.MeasureString(item.InventoryUID, oFont).Height))
                        ItemLine = New Rectangle(0, y, 70, 20)
                        ItemID = New Rectangle(70, y, 90, 20)
                        Description = New Rectangle(160, y, 290, 20)
                        LocBack = New Rectangle(450, y, 100, 20)
                        LocFront = New Rectangle(550, y, 100, 20)
                        Qty = New Rectangle(650, y, 60, 20)
                        Pulled = New Rectangle(710, y, 90, 20)
                        TempNum += 1
                    End If
                End If

                i += 1
            Next
        End Sub

#End Region

#Region "Print Quote"

        ''' <summary>
        ''' The quote reference waits in pReferance for the page handler; the quote's items and
        ''' totals come from Sale.CurrentSale.
        ''' </summary>
        Public Sub PrintQuote(ByVal referance As String) Implements IPrinter.PrintQuote
            pReferance = referance
            AddHandler Printer.PrintPage, AddressOf PrintQuote_PrintPage
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintQuote_PrintPage
        End Sub

        ''' <summary>
        ''' Quote page: header, sold-to, remarks box and item frame, then rows with room held back
        ''' for the prepared-by and quote-message lines (LineItems with num 1), followed by the
        ''' sold-by line, quote message and reference beneath the rows and the totals block at 890.
        ''' </summary>
        Private Sub PrintQuote_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Quote, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            ShortDate(e)

            'Calculate Location Print
            SoldTo(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)

            ' y carries down the page: SoldBy, MessageQuo and SuspendedAs each draw at the current
            ' y and move it below their own text, so their call order fixes their order on paper.
            Dim y As Integer
            y = LineItems(e, 1)
            SoldBy(y, e)
            MessageQuo(y, e)
            SuspendedAs(y, e, pReferance)

            Total(e)

            ' After the last page only TempNum and PageNum are reset here; ItemsComplete, set by
            ' LineItems, stays True.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                e.HasMorePages = False
                PageNum = 1
            End If

        End Sub

#End Region


#Region "Print Sale"

        ''' <summary>
        ''' Receipt job; oSale is stored, while the page helpers draw from Sale.CurrentSale.
        ''' </summary>
        Public Sub PrintSale(ByVal pSale As Sale) Implements IPrinter.PrintSale
            AddHandler Printer.PrintPage, AddressOf PrintSale_PrintPage
            oSale = pSale
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSale_PrintPage
        End Sub

        ''' <summary>
        ''' Stores LineItem in SigLineItem; when True the copy shows no item rows, only totals and
        ''' the signature text.
        ''' </summary>
        Public Sub PrintSaleEDCCopy(ByVal pSale As Sale, ByVal LineItem As Boolean, EDCPrintOption As Boolean) Implements IPrinter.PrintSaleEDCCopy
            AddHandler Printer.PrintPage, AddressOf PrintSaleEDCCopy_PrintPage
            oSale = pSale
            SigLineItem = LineItem
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleEDCCopy_PrintPage
        End Sub

        ''' <summary>
        ''' Layaway receipt job; the page handler builds a Layaway from oSale.HoldReference for each
        ''' page.
        ''' </summary>
        Public Sub PrintSaleLayaway(ByVal pSale As Sale) Implements IPrinter.PrintSaleLayaway
            AddHandler Printer.PrintPage, AddressOf PrintSaleLayaway_PrintPage
            oSale = pSale
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleLayaway_PrintPage
        End Sub

        ''' <summary>
        ''' Layaway receipt with a signature line; LineItem is kept for the page handler, which
        ''' passes it to LineItems as a number.
        ''' </summary>
        Public Sub PrintSaleLayawaySig(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleLayawaySig
            AddHandler Printer.PrintPage, AddressOf PrintSaleLayawaySig_PrintPage
            oSale = pSale
            SigLineItem = LineItem
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleLayawaySig_PrintPage
        End Sub

        ''' <summary>
        ''' On-account copy; LineItem decides through SigLineItem whether the item rows appear.
        ''' </summary>
        Public Sub PrintSaleOnAccountCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleOnAccountCopy
            AddHandler Printer.PrintPage, AddressOf PrintSaleOnAccountCopy_PrintPage
            oSale = pSale
            SigLineItem = LineItem
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleOnAccountCopy_PrintPage
        End Sub

        ''' <summary>
        ''' Return copy; LineItem decides through SigLineItem whether the item rows appear.
        ''' </summary>
        Public Sub PrintSaleReturnCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleReturnCopy
            AddHandler Printer.PrintPage, AddressOf PrintSaleReturnCopy_PrintPage
            oSale = pSale
            SigLineItem = LineItem
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleReturnCopy_PrintPage
        End Sub

        ''' <summary>
        ''' Tax-exempt copy; LineItem decides through SigLineItem whether the item rows appear.
        ''' </summary>
        Public Sub PrintSaleTaxExcemptCopy(ByVal pSale As Sale, ByVal LineItem As Boolean) Implements IPrinter.PrintSaleTaxExcemptCopy
            AddHandler Printer.PrintPage, AddressOf PrintSaleTaxExcemptCopy_PrintPage
            oSale = pSale
            SigLineItem = LineItem
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSaleTaxExcemptCopy_PrintPage
        End Sub

        ''' <summary>
        ''' Copy layout: the receipt's header, addresses, remarks and item frame, then NormalSale
        ''' (item rows unless SigLineItem is True) and the EDC signature text from store settings at
        ''' x 5, y 890, level with the totals block at x 580.
        ''' </summary>
        Private Sub PrintSaleEDCCopy_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            NormalSale(e, SigLineItem)
            SignatureLine(1, 890, e)

            ' On the final page every counter and flag the sale helpers use is cleared, and
            ' PageNum returns to 1.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

        ''' <summary>
        ''' Layaway receipt page. While ItemsComplete is False the sale rows, prepared-by line,
        ''' layaway message, sale totals and layaway heading are drawn in that order, each moving y;
        ''' otherwise the page starts at 438. The layaway rows follow, and once all of them are
        ''' drawn the layaway totals come after.
        ''' </summary>
        Private Sub PrintSaleLayaway_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
            Dim y As Integer

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)

            ' Built anew from oSale.HoldReference for each page; its items, taxes and payments
            ' feed both the rows and the totals.
            Dim oLayaway As Layaway = New Layaway(oSale.HoldReference)

            If Not ItemsComplete Then
                y = LineItems(e, 0)
                PreparedBy(y, e)
                ' MessageLay draws at y without moving it, so TotalY's block starts on the same
                ' line as the message, in the right-hand columns.
                MessageLay(y, e)
                TotalY(e, y)
                LayawayStart(y, e)
            Else
                y = 438
            End If

            PrintLayawayItems(y, e, oLayaway)

            ' TempNum2 counts layaway items drawn so far. Totals print once all of them are drawn.
            ' An empty layaway (Count 0) still gets totals, because 0 >= 0.
            If TempNum2 >= oLayaway.LineItems.Count Then
                TotalYLay(e, y, oLayaway)
            End If

            ' MorePages here reflects PrintLayawayItems, which runs after LineItems and reassigns
            ' it for each layaway row; with no layaway rows it keeps LineItems' value.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub


        ''' <summary>
        ''' Same layout as the layaway page, plus the EDC signature text (selector 1) drawn at the
        ''' current y; SignatureLine takes y by value, so y does not move.
        ''' </summary>
        Private Sub PrintSaleLayawaySig_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
            Dim y As Integer

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)

            Dim oLayaway As Layaway = New Layaway(oSale.HoldReference)

            If Not ItemsComplete Then
                ' CInt(True) is -1 in VB, matching neither 0 nor 1 in LineItems, so a True flag
                ' holds back no space below the rows; False gives 0 and holds back the sold-by and
                ' receipt-message heights.
                y = LineItems(e, CInt(SigLineItem))
                PreparedBy(y, e)
                MessageLay(y, e)
                SignatureLine(1, y, e)
                TotalY(e, y)
                LayawayStart(y, e)
            Else
                y = 438
            End If

            PrintLayawayItems(y, e, oLayaway)

            If TempNum2 >= oLayaway.LineItems.Count Then
                TotalYLay(e, y, oLayaway)
            End If

            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

        ''' <summary>
        ''' On-account copy: the EDC copy's layout, with the same selector-1 signature text at y
        ''' 890.
        ''' </summary>
        Private Sub PrintSaleOnAccountCopy_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            NormalSale(e, SigLineItem)
            SignatureLine(1, 890, e)
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

        ''' <summary>
        ''' Return copy: the return signature text (selector 3) goes at y 930, 40 below where the
        ''' other copies place theirs.
        ''' </summary>
        Private Sub PrintSaleReturnCopy_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            NormalSale(e, SigLineItem)
            SignatureLine(3, 930, e)
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

        ''' <summary>
        ''' Tax-exempt copy: draws the selector-1 signature text at y 890, as the EDC copy does.
        ''' </summary>
        Private Sub PrintSaleTaxExcemptCopy_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            NormalSale(e, SigLineItem)
            SignatureLine(1, 890, e)
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub


        ''' <summary>
        ''' Plain receipt: header, sold-to and ship-to, remarks, item rows with the sold-by line and
        ''' receipt message after the last row, and totals at the foot of each page.
        ''' </summary>
        Private Sub PrintSale_PrintPage(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            NormalSale(e)

            ' Along with the page counters, this final-page branch clears ItemsComplete, so a
            ' later layaway job draws its sale section again.
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                SigCopy = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub
#End Region

#Region "Print Invoice"

        ''' <summary>
        ''' Draws the layaway's own rows in the receipt's column grid from the given y, skipping
        ''' those TempNum2 says were drawn already. Space for the prepared-by and layaway-message
        ''' lines is held back through y2, so a row is drawn only while y + y2 is at most 950; y is
        ''' ByRef and ends below the last row drawn.
        ''' </summary>
        Private Sub PrintLayawayItems(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, nLayaway As Layaway)

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)
            Dim frmt As New StringFormat

            Dim ItemCode As Rectangle = New Rectangle(0, y, 75, 20)
            Dim ItemDescription2 As Rectangle = New Rectangle(80, y, 150, 20)
            Dim ItemDescription As Rectangle = New Rectangle(230, y, 350, 20)
            Dim UnitPrice As Rectangle = New Rectangle(580, y, 120, 20)
            Dim Total As Rectangle = New Rectangle(700, y, 80, 20)
            Dim SalesType As Rectangle = New Rectangle(780, y, 20, 10)

            Dim i As Integer = 0

            Dim y2 As Integer = PreparedBySize(e) + MessageLaySize(e)

            For Each item In nLayaway.LineItems

                ' Once the test fails MorePages stays True for the rest of the loop, because y no
                ' longer changes. Example: y2 of 40 and y of 915 end the page, since 955 > 950.
                If y + y2 > 950 Then
                    MorePages = True
                Else
                    MorePages = False

                    ' i counts from 0 here, unlike the pick list, so TempNum2 > i means the row at
                    ' index i was drawn on an earlier page.
                    If Not (TempNum2 > i) Then
                        ' The Item built from the line's SL supplies the item ID and
                        ' sub-description; quantity, description and prices come from the layaway
                        ' line itself.
                        Dim itemI As Item = New Item(item.SL)

                        frmt.Alignment = StringAlignment.Far
                        ' If Qty is a fractional number, Convert.ToInt32 rounds to the nearest
                        ' whole number with halves going to the even neighbour, so 2.5 prints as 2
                        ' and 3.5 as 4.
                        e.Graphics.DrawString(Convert.ToInt32(item.Qty), oFont, Brushes.Black, ItemCode, frmt)
                        frmt.Alignment = StringAlignment.Near
                        If Configuration.StationSettings.getInstance.Printer.PrintSLorItemID Then
                            e.Graphics.DrawString(CorrectInvID(item.SL), oFont, Brushes.Black, ItemDescription2, frmt)
                        Else
                            e.Graphics.DrawString(itemI.ItemID, oFont, Brushes.Black, ItemDescription2, frmt)
                        End If

                        e.Graphics.DrawString(item.Description, oFont, Brushes.Black, ItemDescription, frmt)
                        frmt.Alignment = StringAlignment.Far

                        ' With sub-descriptions on, y first moves down by the description's height
                        ' and the sub-description is drawn right-aligned in the description column
                        ' on that lower line; the price cells, built before the move, stay on the
                        ' first line.
                        If Configuration.StationSettings.getInstance.Printer.PrintSubDesc Then
                            y = CInt(y + e.Graphics.MeasureString(item.Description, oFont).Height)
                            ItemDescription = New Rectangle(230, y, 350, 20)
                            e.Graphics.DrawString(itemI.SubDescription, oFont, Brushes.Black, ItemDescription, frmt)
                        End If

                        e.Graphics.DrawString(CDec(item.Price).ToString("C", Global.System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, Brushes.Black, UnitPrice, frmt)
                        e.Graphics.DrawString(CDec(item.Total).ToString("C", Global.System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont, Brushes.Black, Total, frmt)

                        ' The row pitch is the price text's height plus 5, and every cell is
                        ' rebuilt at the new y.
                        y = CInt(y + (5 + e.Graphics.MeasureString(CDec(item.Price).ToString("C", Global.System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode)), oFont).Height))

                        ItemCode = New Rectangle(0, y, 75, 20)
                        ItemDescription2 = New Rectangle(80, y, 150, 20)
                        ItemDescription = New Rectangle(230, y, 350, 20)
                        UnitPrice = New Rectangle(580, y, 120, 20)
                        Total = New Rectangle(700, y, 80, 20)
                        SalesType = New Rectangle(780, y, 20, 20)
                        TempNum2 += 1
                    End If
                End If

                i += 1
            Next

        End Sub

        ''' <summary>
        ''' Writes the layaway summary label and the hold reference at (5, y), then moves y by the
        ''' label's height plus 15, measured on the label alone.
        ''' </summary>
        Private Sub LayawayStart(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            oFont = SetFont(pFont)
            e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.LayawaySummary + ": " + oSale.HoldReference, oFont, Brushes.Black, 5, y)
            y = CInt(y + (15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.LayawaySummary, oFont).Height))

        End Sub

        ''' <summary>
        ''' Draws the item rows, or none when SkipLineItems is True, then the totals block. SoldBy
        ''' and Message follow the rows only when LineItems reports no further page, so they appear
        ''' once, under the last row.
        ''' </summary>
        Private Sub NormalSale(ByRef e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal SkipLineItems As Boolean = False)
            Dim y As Integer
            If SkipLineItems Then
                y = 438
            Else
                y = LineItems(e)
                If Not MorePages Then
                    SoldBy(y, e)
                    Message(y, e)
                End If
            End If

            ' Total draws at its own fixed position, so it runs on every page regardless of y.
            Total(e)
        End Sub

        ''' <summary>
        ''' Prints the suspended-as label and reference, then moves y by their height plus 15, only
        ''' when the station prints sales codes; otherwise nothing is drawn and y stays put.
        ''' </summary>
        Private Sub SuspendedAs(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal referance As String)
            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.SuspendedAs + ": " + referance, oFont, Brushes.Black, 5, y)
                y = CInt(y + (15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.SuspendedAs + ": " + referance, oFont).Height))

            End If
        End Sub

#End Region

#Region "Store Station #"

        ''' <summary>
        ''' Builds the store and station text and draws it at (488, 100). The station part is
        ''' appended only when both flags are on, and the text is drawn only when PrintStationNum is
        ''' on: the store flag alone draws nothing, the station flag alone draws an empty string,
        ''' and both give the store part, a spaced dash and the station part.
        ''' </summary>
        Private Sub StoreStation(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            oFont = SetFont(pFont)
            Dim StoreNumber As String = ""

            If Configuration.StationSettings.getInstance.Printer.PrintStoreNum Then
                StoreNumber = StyleSheet.getInstance.PrinterOutput.StoreNum + Configuration.Common.Instance.StoreNumber
            End If

            If Configuration.StationSettings.getInstance.Printer.PrintStationNum Then
                If Configuration.StationSettings.getInstance.Printer.PrintStoreNum Then
                    StoreNumber += "  -  " + StyleSheet.getInstance.PrinterOutput.StationNum & Configuration.DatabaseSettings.GetDatabaseSetting.Station
                End If
            End If

            If Configuration.StationSettings.getInstance.Printer.PrintStationNum Then
                e.Graphics.DrawString(StoreNumber, oFont, Brushes.Black, 488, 100)
            End If
        End Sub

#End Region

#Region "Total Y Layaway"

        'Total With Created Y
        Private Sub TotalYLay(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef y As Integer, nLayaway As Layaway)

            'Draw Sub Total, etc
            oFont = SetFont(pFont)
            ' Sets out the layaway's money blocks from y: subtotal, each non-zero tax and the
            ' total; then one line per payment, with its date and invoice to the left; then the
            ' balance still owed. Labels sit right-aligned in a 120-wide column at 580 and amounts
            ' in an 80-wide column at 700. y is ByRef and ends below the balance.
            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim Totals As Rectangle = New Rectangle(580, y, 120, 200)
            Dim Values As Rectangle = New Rectangle(700, y, 80, 200)
            ' Each block is centred vertically in a 200-high rectangle, so text of height h starts
            ' at y + (200 - h) / 2, while y advances only by the text's height plus 5.
            frmt.LineAlignment = StringAlignment.Center
            frmt.Alignment = StringAlignment.Far
            Dim iTotals As String = iStyleSheet.PrinterOutput.SubTotal + vbNewLine
            Dim iValues As String = nLayaway.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine

            For Each item As Tax In nLayaway.Tax
                ' Only taxes with a positive Amount get a line; the label adds the tax's Rate and
                ' the value shows its Taxs amount.
                If item.Amount > 0 Then
                    iTotals += iStyleSheet.PrinterOutput.Tax + " " & item.Rate & vbNewLine
                    iValues += item.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
                End If
            Next
            ' The two trailing line breaks are measured too, so the payments block starts two
            ' blank lines lower.
            iTotals += iStyleSheet.PrinterOutput.Total + vbNewLine + vbNewLine
            iValues += nLayaway.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine + vbNewLine
            e.Graphics.DrawString(iTotals, oFont, Brushes.Black, Totals, frmt)
            e.Graphics.DrawString(iValues, oFont, Brushes.Black, Values, frmt)
            y = CInt(y + (5 + e.Graphics.MeasureString(iTotals, oFont).Height))

            iTotals = ""
            iValues = ""

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            Dim iTotals2 As Rectangle = New Rectangle(230, y, 350, 200)
            Totals = New Rectangle(580, y, 120, 200)
            Values = New Rectangle(700, y, 80, 200)

            Dim wrap As String = ""
            For Each item In nLayaway.Payments
                ' The date-and-invoice lines are drawn right-aligned in a 350-wide cell at x 230,
                ' because frmt still holds the Far alignment.
                wrap = wrap & item.SaleDate & "   " & item.Invoice & vbNewLine
                iTotals += iStyleSheet.PrinterOutput.Payment + vbNewLine
                iValues += item.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            Next

            e.Graphics.DrawString(wrap, oFont, Brushes.Black, iTotals2, frmt)

            e.Graphics.DrawString(iTotals, oFont, Brushes.Black, Totals, frmt)
            e.Graphics.DrawString(iValues, oFont, Brushes.Black, Values, frmt)

            y = CInt(y + (5 + e.Graphics.MeasureString(iTotals, oFont).Height))

            iTotals = ""
            iValues = ""

            Totals = New Rectangle(580, y, 120, 200)
            Values = New Rectangle(700, y, 80, 200)

            iTotals += iStyleSheet.PrinterOutput.LayawayBalance + vbNewLine
            iValues += nLayaway.AmountDue.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            oFont = SetFont(pFont)
            e.Graphics.DrawString(iTotals, oFont, Brushes.Black, Totals, frmt)
            e.Graphics.DrawString(iValues, oFont, Brushes.Black, Values, frmt)
            ' y moves by the heights of both the label and the amount, each one line here, plus 5.
            y = CInt(y + e.Graphics.MeasureString(iTotals, oFont).Height)
            y = CInt(y + (5 + e.Graphics.MeasureString(iValues, oFont).Height))

        End Sub

#End Region

#Region "Total with Y input"

        'Total with Predefined Y
        Private Sub TotalY(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef y As Integer)

            'Draw Sub Total, etc
            oFont = SetFont(pFont)
            ' Same money block as Total but placed at the given y in 100-high rectangles, with
            ' tender lines of positive amount after the total. y moves by the label text's height
            ' plus the value text's height plus 5, so about twice the block's height.
            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim Totals As Rectangle = New Rectangle(580, y, 120, 100)
            Dim Values As Rectangle = New Rectangle(700, y, 80, 100)
            frmt.LineAlignment = StringAlignment.Center
            frmt.Alignment = StringAlignment.Far
            ' Reads Sale.CurrentSale rather than the oSale field.
            Dim oSale As Sale = Sale.CurrentSale
            Dim iTotals As String = iStyleSheet.PrinterOutput.SubTotal + vbNewLine
            Dim iValues As String = oSale.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            For Each item As Tax In oSale.lstTaxes
                ' Tax lines with an Amount of zero or below are left out of both columns, keeping
                ' labels and values on matching lines.
                If item.Amount > 0 Then
                    iTotals += iStyleSheet.PrinterOutput.Tax + " " & item.Rate & vbNewLine
                    iValues += item.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
                End If
            Next
            iTotals += iStyleSheet.PrinterOutput.Total + vbNewLine
            iValues += oSale.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            For Each item In oSale.lstTender
                If item.Amount > 0 Then
                    iTotals += item.PaymentType + vbNewLine
                    iValues += item.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
                End If
            Next
            e.Graphics.DrawString(iTotals, oFont, Brushes.Black, Totals, frmt)
            e.Graphics.DrawString(iValues, oFont, Brushes.Black, Values, frmt)
            y = CInt(y + e.Graphics.MeasureString(iTotals, oFont).Height)
            y = CInt(y + (5 + e.Graphics.MeasureString(iValues, oFont).Height))

        End Sub

#End Region


#Region "Signature Line"

        ''' <summary>
        ''' num 1 picks the EDC signature text, 2 the tax-exempt text and 3 the return text from
        ''' store settings; any other value draws nothing. The text goes at x 5, and y is by value,
        ''' so the caller's position does not change.
        ''' </summary>
        Private Sub SignatureLine(ByVal num As Integer, ByVal y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            oFont = SetFont(pFont)


            Select Case num
                Case 1
                    e.Graphics.DrawString(Configuration.StoreSettings.getInstance.PrintEDCSignatureLine80, oFont, Brushes.Black, 5, y)
                Case 2
                    e.Graphics.DrawString(Configuration.StoreSettings.getInstance.PrintTaxExcemptSignatureLine, oFont, Brushes.Black, 5, y)
                Case 3
                    e.Graphics.DrawString(Configuration.StoreSettings.getInstance.PrintReturnSignatureLine, oFont, Brushes.Black, 5, y)
            End Select
        End Sub

#End Region
#Region "Total"

        ''' <summary>
        ''' Draws subtotal, taxes, total and tenders at the fixed position (580, 890) in 100-high
        ''' rectangles, centred vertically, so a four-line block sits around y 940. Each label line
        ''' pairs with the value at the same height because both columns add lines under the same
        ''' conditions.
        ''' </summary>
        Private Sub Total(ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            'Draw Sub Total, etc
            oFont = SetFont(pFont)
            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim Totals As Rectangle = New Rectangle(580, 890, 120, 100)
            Dim Values As Rectangle = New Rectangle(700, 890, 80, 100)
            frmt.LineAlignment = StringAlignment.Center
            frmt.Alignment = StringAlignment.Far
            Dim oSale As Sale = Sale.CurrentSale
            Dim iTotals As String = iStyleSheet.PrinterOutput.SubTotal + vbNewLine
            Dim iValues As String = oSale.SubTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            For Each item As Tax In oSale.lstTaxes
                If item.Amount > 0 Then
                    iTotals += iStyleSheet.PrinterOutput.Tax + " " & item.Rate & vbNewLine
                    iValues += item.Taxs.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
                End If
            Next
            iTotals += iStyleSheet.PrinterOutput.Total + vbNewLine
            iValues += oSale.Total.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
            ' Tenders with an Amount of zero or below are left out.
            For Each item In oSale.lstTender
                If item.Amount > 0 Then
                    iTotals += item.PaymentType + vbNewLine
                    iValues += item.Amount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)) + vbNewLine
                End If
            Next
            e.Graphics.DrawString(iTotals, oFont, Brushes.Black, Totals, frmt)
            e.Graphics.DrawString(iValues, oFont, Brushes.Black, Values, frmt)


        End Sub


#End Region

#Region "Message Quote"
        ''' <summary>
        ''' Returns the height of the quote message without drawing it, so LineItems can hold that
        ''' space back; as a side effect oFont becomes the plain base font.
        ''' </summary>
        Private Function MessageQuoSize(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)
            Return CInt(e.Graphics.MeasureString(Configuration.StoreSettings.getInstance.QuoteMessage, oFont).Height)
        End Function

        ''' <summary>
        ''' Draws the quote message at (5, y) and moves y by its height plus 15.
        ''' </summary>
        Private Sub MessageQuo(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            e.Graphics.DrawString(Configuration.StoreSettings.getInstance.QuoteMessage, oFont, Brushes.Black, 5, y)
            y = CInt(y + (15 + e.Graphics.MeasureString(Configuration.StoreSettings.getInstance.QuoteMessage, oFont).Height))

        End Sub
#End Region

#Region "Message"

        ''' <summary>
        ''' Returns the receipt message's height for LineItems' space reserve, leaving oFont set to
        ''' the plain base font that LineItems then measures with.
        ''' </summary>
        Private Function MessageSize(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)
            Return CInt(e.Graphics.MeasureString(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage, oFont).Height)

        End Function

        ''' <summary>
        ''' Draws the receipt and invoice message at (5, y) and moves y by its height plus 15.
        ''' </summary>
        Private Sub Message(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            e.Graphics.DrawString(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage, oFont, Brushes.Black, 5, y)
            y = CInt(y + (15 + e.Graphics.MeasureString(Configuration.StoreSettings.getInstance.ReciptInvoiceMessage, oFont).Height))


        End Sub

        ''' <summary>
        ''' Height of the layaway message, which PrintLayawayItems holds back below its rows.
        ''' </summary>
        Private Function MessageLaySize(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)
            Return CInt(e.Graphics.MeasureString(Configuration.StoreSettings.getInstance.LayawayMessage, oFont).Height)

        End Function

        ''' <summary>
        ''' Draws the layaway message at (5, y) but leaves y unchanged, so whatever the caller draws
        ''' next starts on the same line.
        ''' </summary>
        Private Sub MessageLay(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            e.Graphics.DrawString(Configuration.StoreSettings.getInstance.LayawayMessage, oFont, Brushes.Black, 5, y)

        End Sub

#End Region

#Region "PreparedBy"

        ''' <summary>
        ''' Returns the space PreparedBy takes, its text height plus 15, or 0 when sales codes are
        ''' not printed, matching what PreparedBy adds to y.
        ''' </summary>
        Private Function PreparedBySize(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                Return CInt(15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.PreparedBy + " " + SalesCode.CurrentUser.bs, oFont).Height)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Draws the prepared-by label and the current user's bs value at (5, y) and moves y by the
        ''' text height plus 15, only when sales codes are printed.
        ''' </summary>
        Private Sub PreparedBy(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.PreparedBy + " " + SalesCode.CurrentUser.bs, oFont, Brushes.Black, 5, y)
                y = CInt(y + (15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.PreparedBy + " " + SalesCode.CurrentUser.bs, oFont).Height))

            End If
        End Sub

#End Region

#Region "Sold By"

        ''' <summary>
        ''' Space SoldBy takes, its text height plus 15, or 0 when sales codes are off; LineItems
        ''' adds it to its reserve for num 0.
        ''' </summary>
        Private Function SoldBySize(ByRef e As System.Drawing.Printing.PrintPageEventArgs) As Integer
            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                Return CInt(15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.SoldBy + " " + SalesCode.CurrentUser.bs, oFont).Height)
            Else
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Draws the sold-by label and the current user's bs value at (5, y) and moves y by the
        ''' height plus 15, only when sales codes are printed.
        ''' </summary>
        Private Sub SoldBy(ByRef y As Integer, ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            If Configuration.StationSettings.getInstance.Printer.PrintSalesCode Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.SoldBy + " " + SalesCode.CurrentUser.bs, oFont, Brushes.Black, 5, y)
                y = CInt(y + (15 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.SoldBy + " " + SalesCode.CurrentUser.bs, oFont).Height))

            End If
        End Sub

#End Region

#Region "Print Line Items"

        ''' <summary>
        ''' Draws the current sale's item rows from 438, resuming after the TempNum rows drawn on
        ''' earlier pages, and once no page remains adds the item count and discount lines; it
        ''' returns the y below what it drew. num picks what must still fit under the rows: 0 the
        ''' sold-by line and receipt message, 1 the prepared-by line and quote message, any other
        ''' value nothing.
        ''' </summary>
        Private Function LineItems(ByRef e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal num As Integer = 0) As Integer

            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim nFont As New CAP.DomainModel.Font

            ' Calculate Location Print
            ' Adjust Loc Based on MEssage and Sold BY
            Dim y As Integer
            If num = 0 Then
                y = SoldBySize(e) + MessageSize(e)
            ElseIf num = 1 Then
                y = PreparedBySize(e) + MessageQuoSize(e)
            End If


            Dim oSale As Sale = Sale.CurrentSale
            ' The reserve also counts the items-sold line and, when there is a discount, a
            ' discount line, each at its text height plus 5, measured before oFont is reset below.
            y = CInt(y + (5 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont).Height))
            If oSale.Discount > 0 Then
                y = CInt(y + (5 + e.Graphics.MeasureString(CStr(oSale.Discount), oFont).Height))
            End If

            nFont.Color = pFont.Color
            nFont.Emphasis = New List(Of String)
            nFont.Size = pFont.Size
            nFont.Type = pFont.Type
            oFont = SetFont(nFont)
            frmt.LineAlignment = StringAlignment.Center

            Dim yLine As Integer = 438


            Dim ItemCode As Rectangle = New Rectangle(0, yLine, 75, 20)
            Dim ItemDescription2 As Rectangle = New Rectangle(80, yLine, 150, 20)
            Dim ItemDescription As Rectangle = New Rectangle(230, yLine, 350, 20)
            Dim UnitPrice As Rectangle = New Rectangle(580, yLine, 120, 20)
            Dim Total As Rectangle = New Rectangle(700, yLine, 80, 20)
            Dim SalesType As Rectangle = New Rectangle(780, yLine, 20, 10)
            Dim NormalPrice As Boolean = False

            Dim i As Integer = 0


            For Each item As LineItem In oSale.getModelLineItems

                ' 850 bounds the rows together with their reserve; the totals block sits below it
                ' at 890.
                If yLine + y > 850 Then
                    MorePages = True
                Else
                    MorePages = False
                End If

                ' And binds tighter than Or, so this reads (yLine < 850 And MorePages) Or (yLine +
                ' y < 850 And Not MorePages). Example with a reserve of 57: at yLine 820 the sum
                ' 877 sets MorePages, the first group holds, the row is drawn and MorePages is
                ' cleared; at yLine 860 neither group holds and MorePages stays True.
                If yLine < 850 And MorePages = True Or ((yLine + y) < 850 And Not MorePages) Then
                    MorePages = False
                    ' Rows whose index is below TempNum went out on an earlier page; jumping to
                    ' Exit_If still advances i, so indexes keep lining up with TempNum.
                    If TempNum > i Then
                        GoTo Exit_If
                    End If

                    frmt.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(item.Qty, oFont, Brushes.Black, ItemCode, frmt)
                    frmt.Alignment = StringAlignment.Near
                    If Configuration.StationSettings.getInstance.Printer.PrintSLorItemID Then
                        e.Graphics.DrawString(CorrectInvID(item.SL), oFont, Brushes.Black, ItemDescription2, frmt)
                    Else
                        e.Graphics.DrawString(item.Item.ItemID, oFont, Brushes.Black, ItemDescription2, frmt)
                    End If


                    ' A hold reference not starting with "Internal" replaces each row's
                    ' description with the reference and sets NormalPrice, which stays True for
                    ' all later rows in this call: they show the line total as price and no "N"
                    ' tax marker.
                    If oSale.HoldReference IsNot Nothing Then
                        If Not oSale.HoldReference.StartsWith("Internal") Then
                            e.Graphics.DrawString(oSale.HoldReference, oFont, Brushes.Black, ItemDescription, frmt)
                            NormalPrice = True
                        Else
                            e.Graphics.DrawString(item.Description, oFont, Brushes.Black, ItemDescription, frmt)
                        End If
                    Else
                        e.Graphics.DrawString(item.Description, oFont, Brushes.Black, ItemDescription, frmt)
                    End If

                    ' The sub-description goes one line lower; the price and total cells keep the
                    ' first line's y.
                    If Configuration.StationSettings.getInstance.Printer.PrintSubDesc Then
                        yLine = CInt(yLine + e.Graphics.MeasureString(item.Description, oFont).Height)
                        ItemDescription = New Rectangle(230, yLine, 350, 20)
                        e.Graphics.DrawString(item.SubDescription, oFont, Brushes.Black, ItemDescription, frmt)
                    End If


                    ' With a hold reference shown, or discount details turned off, the price
                    ' column shows the line total. Otherwise a discounted line prints its list
                    ' price, drops a line and prints the discount-price label and the sale price:
                    ' list 20.00 and sale 15.00 give 20.00 above and 15.00 beneath it.
                    frmt.Alignment = StringAlignment.Far
                    'If line has manual price entered or no discounts visible
                    If NormalPrice Or (Not Configuration.StoreSettings.getInstance.PrintDiscountDetails) Then
                        e.Graphics.DrawString(item.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, UnitPrice, frmt)
                    Else
                        If item.ListPrice <> item.SalePrice Then
                            e.Graphics.DrawString(item.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, UnitPrice, frmt)
                            ' The drop uses the list price's text height without the 5-unit gap,
                            ' so the sale price sits directly under it; every cell is rebuilt so
                            ' the line total also lands on that second line.
                            yLine = CInt(yLine + e.Graphics.MeasureString(item.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont).Height)
                            ItemCode = New Rectangle(0, yLine, 75, 20)
                            ItemDescription2 = New Rectangle(80, yLine, 150, 20)
                            ItemDescription = New Rectangle(230, yLine, 350, 20)
                            UnitPrice = New Rectangle(580, yLine, 120, 20)
                            Total = New Rectangle(700, yLine, 80, 20)
                            SalesType = New Rectangle(780, yLine, 20, 20)
                            frmt.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.DiscountPriceAt, oFont, Brushes.Black, ItemDescription, frmt)
                            frmt.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(item.SalePrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, UnitPrice, frmt)
                        Else
                            e.Graphics.DrawString(item.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, UnitPrice, frmt)
                        End If
                    End If
                    ' "N" in the narrow column at 780 marks a line whose tax is zero or less.
                    If Not NormalPrice Then
                        If item.LineTax <= 0 Then
                            e.Graphics.DrawString("N", oFont, Brushes.Black, SalesType, frmt)
                        End If

                    End If

                    e.Graphics.DrawString(item.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, Total, frmt)
                    ' The next row starts the list price's text height plus 5 below the current y,
                    ' after any sub-description and discount lines.
                    yLine = CInt(yLine + (5 + e.Graphics.MeasureString(item.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont).Height))

                    If Configuration.StationSettings.getInstance.Printer.ExtendedNotes Then

                        ItemDescription = New Rectangle(230, yLine, 350, 20)
                        ' Notes.LoadNotes is called with "I" and the SL followed by " &"; whatever
                        ' text it returns goes in the description column under the row, and y
                        ' moves by its height plus 5.
                        Dim Temp As String = Notes.LoadNotes("I", item.SL + " &")
                        e.Graphics.DrawString(Temp, oFont, Brushes.Black, ItemDescription, frmt)
                        yLine = CInt(yLine + (5 + e.Graphics.MeasureString(Temp, oFont).Height))

                    End If

                    ItemCode = New Rectangle(0, yLine, 75, 20)
                    ItemDescription2 = New Rectangle(80, yLine, 150, 20)
                    ItemDescription = New Rectangle(230, yLine, 350, 20)
                    UnitPrice = New Rectangle(580, yLine, 120, 20)
                    Total = New Rectangle(700, yLine, 80, 20)
                    SalesType = New Rectangle(780, yLine, 20, 20)
                    ' Incremented only for rows drawn on this page, so TempNum is the job's
                    ' running count of drawn rows.
                    TempNum += 1
                End If
Exit_If:
                i += 1

            Next
            ' The closing lines print only when the loop ends with MorePages False. The count
            ' covers every line item of the sale, not only those on this page.
            If Not MorePages Then
                yLine = yLine + 15

                e.Graphics.DrawString(CStr(oSale.getModelLineItems.Count) + " " + StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont, Brushes.Black, 5, yLine)

                yLine = CInt(yLine + (5 + e.Graphics.MeasureString(CStr(oSale.getModelLineItems.Count) + " " + StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont).Height))

                If oSale.Discount > 0 Then
                    ' A hold reference starting with "Internal" prints no discount line; with no
                    ' hold reference the saved amount is printed whatever the discount-message
                    ' setting.
                    If Not oSale.HoldReference Is Nothing Then
                        If Not oSale.HoldReference.StartsWith("Internal") Then
                            Dim iDisc As Boolean = True
                            ' DiscountMessage picks the wording: 1 saved amount, 2 saved
                            ' percentage, 3 both, and 4 to 6 the same three under the discount
                            ' label; any other value prints nothing and y stays. The percentage is
                            ' Discount / (SubTotal + Discount) times 100 rounded to two places, so
                            ' a discount of 25 on a subtotal of 75 prints 25%.
                            Select Case Configuration.StationSettings.getInstance.Printer.DiscountMessage
                                Case "1"c
                                    e.Graphics.DrawString((StyleSheet.getInstance.PrinterOutput.YouSaved + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode))), oFont, Brushes.Black, 5, yLine)
                                Case "2"c
                                    e.Graphics.DrawString((StyleSheet.getInstance.PrinterOutput.YouSaved + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "%"), oFont, Brushes.Black, 5, yLine)
                                Case "3"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "% " + StyleSheet.getInstance.PrinterOutput.WhichIs + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case "4"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case "5"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "%", oFont, Brushes.Black, 5, yLine)
                                Case "6"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "% " + StyleSheet.getInstance.PrinterOutput.WhichIs + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case Else
                                    iDisc = False
                            End Select
                            If iDisc Then
                                yLine = CInt(yLine + (5 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.YouSaved, oFont).Height))
                            End If
                        End If
                    Else
                        e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                        yLine = CInt(yLine + (5 + e.Graphics.MeasureString(oSale.Discount, oFont).Height))
                    End If
                End If

            End If
            ' Set on every call, including pages that end with MorePages; the layaway handlers use
            ' it to draw the sale section only once.
            ItemsComplete = True
            Return yLine

        End Function

#End Region

#Region "Correct Inventory ID"

        ''' <summary>
        ''' ID is compared as text with each ITMtype value's number, so "07" and "7.0" match
        ''' nothing. Any other ID, Nothing included, is returned unchanged.
        ''' </summary>
        Private Function CorrectInvID(ByVal ID As String) As String
            ' Select Case tries the cases in order, so if two members shared a number the mapping
            ' listed first would be the one returned.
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

#End Region

#Region "Item Outline"

        ''' <summary>
        ''' Frame for item rows from y 413, 620 high, with a silver 20-high heading strip holding
        ''' quantity 0 to 80, item number 80 to 230, description 230 to 580, unit price 580 to 700
        ''' and total 700 to 800. Row drawers start at 438 with cells at the same x positions, the
        ''' total narrowed to 80 and a 20-wide tax marker cell at 780.
        ''' </summary>
        Private Sub ItemOutline(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            Dim oPen As New Pen(Brushes.Black, 1)

            'Drawing outline, with fill color 
            e.Graphics.DrawRectangle(oPen, 0, 413, e.PageSettings.PrintableArea.Width, 620)
            e.Graphics.FillRectangle(Brushes.Silver, 0, 413, e.PageSettings.PrintableArea.Width, 20)
            e.Graphics.DrawRectangle(oPen, 0, 413, e.PageSettings.PrintableArea.Width, 20)

            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            oFont = SetFont(pFont)
            frmt.Alignment = StringAlignment.Center
            frmt.LineAlignment = StringAlignment.Center

            'QTY
            Dim iRect As New Rectangle(0, 413, 80, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Qty.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'ItemNum 
            iRect = New Rectangle(80, 413, 150, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.ItemNum.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Description
            iRect = New Rectangle(230, 413, 350, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Description.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'UnitPrice
            iRect = New Rectangle(580, 413, 120, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.UnitPrice.ToUpper, oFont, Brushes.Black, iRect, frmt)
            e.Graphics.DrawRectangle(Pens.Black, iRect)

            'Total
            iRect = New Rectangle(700, 413, 100, 20)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Total.ToUpper, oFont, Brushes.Black, iRect, frmt)
        End Sub

#End Region

#Region "Print Comments"

        ''' <summary>
        ''' Frame 100 high from y 310 across the printable width, with the sale remarks at (5, 315).
        ''' It draws with whatever oFont the previous helper set, which in every caller here is the
        ''' plain base font left by SoldTo or SoldTo2.
        ''' </summary>
        Private Sub PrintComments(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            Dim oPen As New Pen(Brushes.Black, 1)


            'Drawing outline
            e.Graphics.DrawRectangle(oPen, 0, 310, e.PageSettings.PrintableArea.Width, 100)

            e.Graphics.DrawString(Sale.CurrentSale.Remarks, oFont, Brushes.Black, 5, 315)
        End Sub

#End Region

#Region "Print Sold To"

        ''' <summary>
        ''' Writes the sold-to label on two lines at (0, 200) in the base font, then, when the sale
        ''' has a customer, an address block at (60, 200) in the plain font built from the station's
        ''' ship-to flags. Example: with only the first and last name flags on, the block is the
        ''' name on one line.
        ''' </summary>
        Private Sub SoldTo(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            'Draw Sold To:
            oFont = SetFont(pFont)
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Sold.ToUpper + vbNewLine + iStyleSheet.PrinterOutput.sTo.ToUpper + ":", oFont, Brushes.Black, 0, 200)

            'Font for Client Info
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            Dim oSale As Sale = Sale.CurrentSale
            If Not oSale.Customer Is Nothing Then
                Dim Address As String = ""
                If Configuration.StationSettings.getInstance.Printer.ShipToARCode Then
                    Address += oSale.Customer.ARCode + vbNewLine
                End If

                If Configuration.StationSettings.getInstance.Printer.ShipToFirstName Then
                    Address += Trim(oSale.Customer.FirstName) + " "
                End If

                If Configuration.StationSettings.getInstance.Printer.ShipToLastName Then
                    Address += Trim(oSale.Customer.LastName) + vbNewLine
                End If

                ' A phone line is added only when the number is present and not blank; the
                ' extension follows after a space.
                If Configuration.StationSettings.getInstance.Printer.ShipToPhone Then
                    If Not oSale.Customer.Phone Is Nothing Then
                        If Trim(oSale.Customer.Phone) <> "" Then
                            Address += oSale.Customer.Phone + " " + oSale.Customer.PhoneExtn + vbNewLine
                        End If
                    End If
                End If

                ' The business line is governed by the same ShipToPhone flag as the phone number.
                If Configuration.StationSettings.getInstance.Printer.ShipToPhone Then
                    Address += oSale.Customer.Business + vbNewLine
                End If


                ' Street2 gets its own line only when it is not blank; city, state and zip share
                ' one line as city, comma, state and zip.
                If Configuration.StationSettings.getInstance.Printer.ShipToAddress Then
                    Address += oSale.Customer.Street + vbNewLine

                    If Trim(oSale.Customer.Street2) <> "" Then
                        Address += oSale.Customer.Street2 + vbNewLine
                    End If
                    Address += Trim(oSale.Customer.City) + ", " + Trim(oSale.Customer.State) + " " + Trim(oSale.Customer.Zip) + vbNewLine
                    Address += Trim(oSale.Customer.Country) + vbNewLine
                End If

                e.Graphics.DrawString(Address, oFont, Brushes.Black, 60, 200)

            End If

        End Sub

#End Region

#Region "Print Second Sold To"

        ''' <summary>
        ''' Writes the ship-to label at (400, 200) and, when the sale has one, its ship-to text
        ''' exactly as stored at (460, 200).
        ''' </summary>
        Private Sub SoldTo2(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            'Draw Ship To:
            oFont = SetFont(pFont)
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Ship.ToUpper + vbNewLine + iStyleSheet.PrinterOutput.sTo.ToUpper + ":", oFont, Brushes.Black, 400, 200)

            'Font for Client Info
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)

            Dim oSale As Sale = Sale.CurrentSale
            If Not oSale.ShipToAddress Is Nothing Then

                e.Graphics.DrawString(oSale.ShipToAddress, oFont, Brushes.Black, 460, 200)

            End If

        End Sub

#End Region

#Region "Print Short Date"

        ''' <summary>
        ''' Date and page labels at x 488 in the base font, values at x 640 in the plain font: the
        ''' sale date at y 140 and PageNum at y 160.
        ''' </summary>
        Private Sub ShortDate(ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = New List(Of String)
            oFont2.Size = pFont.Size
            oFont2.Type = pFont.Type
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            oFont = SetFont(pFont)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.sDate.ToUpper + ":", oFont, Brushes.Black, 488, 140)
            e.Graphics.DrawString(iStyleSheet.PrinterOutput.Page.ToUpper + ":", oFont, Brushes.Black, 488, 160)
            oFont = SetFont(oFont2)
            e.Graphics.DrawString(Sale.CurrentSale.SaleDate.ToString, oFont, Brushes.Black, 640, 140)
            e.Graphics.DrawString(PageNum, oFont, Brushes.Black, 640, 160)

        End Sub

#End Region

#Region "Print Invoice Date"

        ''' <summary>
        ''' Invoice number, date and page at y 120, 140 and 160, labels at x 488 and values at x
        ''' 640, only when the station prints invoice numbers; with that setting off, receipts carry
        ''' no page number.
        ''' </summary>
        Private Sub InvoiceDate(ByRef e As System.Drawing.Printing.PrintPageEventArgs)
            If Configuration.StationSettings.getInstance.Printer.PrintInvoiceNum Then

                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                oFont2.Size = pFont.Size
                oFont2.Type = pFont.Type
                Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
                oFont = SetFont(pFont)
                e.Graphics.DrawString(iStyleSheet.PrinterOutput.Invoice.ToUpper + " " + iStyleSheet.PrinterOutput.Num.ToUpper + ":", oFont, Brushes.Black, 488, 120)
                e.Graphics.DrawString(iStyleSheet.PrinterOutput.Invoice.ToUpper + " " + iStyleSheet.PrinterOutput.sDate.ToUpper + ":", oFont, Brushes.Black, 488, 140)
                e.Graphics.DrawString(iStyleSheet.PrinterOutput.Page.ToUpper + ":", oFont, Brushes.Black, 488, 160)
                oFont = SetFont(oFont2)
                e.Graphics.DrawString(Sale.CurrentSale.Invoice, oFont, Brushes.Black, 640, 120)
                e.Graphics.DrawString(Sale.CurrentSale.SaleDate.ToString, oFont, Brushes.Black, 640, 140)
                e.Graphics.DrawString(PageNum, oFont, Brushes.Black, 640, 160)
            End If
        End Sub

#End Region

#Region "Print Document Type"

        ''' <summary>
        ''' Draws the document title upper-cased and trimmed at (480, 10) in the base font enlarged
        ''' by size points, 9 + 22 = 31 points by default. Its Emphasis is the base font's own list
        ''' rather than a copy; SetFont only reads it.
        ''' </summary>
        Private Sub DocumentType(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal word As String, Optional ByVal size As Integer = 22)
            Dim oFont2 As New CAP.DomainModel.Font
            oFont2.Color = pFont.Color
            oFont2.Emphasis = pFont.Emphasis
            oFont2.Size = pFont.Size + size
            oFont2.Type = pFont.Type
            oFont = SetFont(oFont2)
            e.Graphics.DrawString(Trim(word.ToUpper), oFont, Brushes.Black, 480, 10)
        End Sub

#End Region

#Region "Print Company Name"

        ''' <summary>
        ''' Draws the top of the page: an optional logo, the company name at (0, 10) 5 points above
        ''' base, and a contact block at (0, 45) in the base font built from the station's flags.
        ''' </summary>
        Private Sub CompanyNameLogo(ByRef e As System.Drawing.Printing.PrintPageEventArgs)

            Dim oStore As CAP.Configuration.Registration = CAP.Configuration.Registration.Instance()

            ' The logo is read as logo.bmp from the data path, scaled to 75 percent and centred 20
            ' units left of the page middle: a 400 by 200 logo on a page 850 wide becomes 300 by
            ' 150 at x 255. newImage only supplies the scaled size.
            If IO.File.Exists(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\logo.bmp") Then
                Dim logoImage As System.Drawing.Image
                Dim newImage As Bitmap
                Dim XPosition As Single

                logoImage = System.Drawing.Image.FromFile(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\logo.bmp")
                newImage = New Bitmap(CInt(logoImage.Width * 0.75), CInt(logoImage.Height * 0.75))
                XPosition = CSng(((e.PageBounds.Width / 2) - (newImage.Width / 2) - 20))
                e.Graphics.DrawImage(logoImage, XPosition, 10, newImage.Width, newImage.Height)
            End If

            With oStore

                Dim sLine As String = .Company + vbNewLine
                Dim oFont2 As New CAP.DomainModel.Font
                oFont2.Color = pFont.Color
                oFont2.Emphasis = New List(Of String)
                For Each item In pFont.Emphasis
                    oFont2.Emphasis.Add(item)
                Next
                oFont2.Size = pFont.Size + 5
                oFont2.Type = pFont.Type
                oFont = SetFont(oFont2)
                If Configuration.StationSettings.getInstance.Printer.PrintCompanyName Then e.Graphics.DrawString(sLine, oFont, Brushes.Black, 0, 10)

                oFont = SetFont(pFont)

                ' sLine is replaced only when PrintCompanyAddress is on; otherwise the block at y
                ' 45 begins with the company-name line built above. Phone and fax are added
                ' together under one flag.
                If Configuration.StationSettings.getInstance.Printer.PrintCompanyAddress Then
                    sLine = .Address + vbNewLine
                    sLine += .Address2 + vbNewLine
                    sLine += .City + " " + .State + " " + .ZipCode + vbNewLine
                End If

                If Configuration.StationSettings.getInstance.Printer.PrintCompanyPhoneNum Then
                    sLine += Configuration.Common.Instance.Phone + vbNewLine
                    sLine += Configuration.Common.Instance.Fax + vbNewLine
                End If


                If Configuration.StationSettings.getInstance.Printer.PrintCompanyWebSite Then
                    sLine += Trim(Configuration.Common.Instance.WebSite) + vbNewLine
                End If

                If Configuration.StationSettings.getInstance.Printer.PrintCompanyEmail Then
                    sLine += Trim(Configuration.Common.Instance.Email) + vbNewLine
                End If

                sLine += vbNewLine

                e.Graphics.DrawString(sLine, oFont, Brushes.Black, 0, 45)
            End With
        End Sub

#End Region

#Region "Save Work Order"

        ''' <summary>
        ''' Prints a work order for Sale.CurrentSale right away, keeping that sale in oSale as the
        ''' receipt jobs do.
        ''' </summary>
        Sub SaveWorkOrder() Implements IPrinter.SaveWorkOrder
            AddHandler Printer.PrintPage, AddressOf PrintSale_PrintWorkOrder
            oSale = Sale.CurrentSale
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintSale_PrintWorkOrder
        End Sub

        ''' <summary>
        ''' Work order page: header with date and page, sold-to, remarks and item frame, then item
        ''' rows with room held for the sold-by line and receipt message (LineItems' default num 0),
        ''' the prepared-by line and quote message below the rows, and totals at 890.
        ''' </summary>
        Private Sub PrintSale_PrintWorkOrder(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
            Dim y As Integer

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.WorkOrder, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            ShortDate(e)

            'Calculate Location Print
            SoldTo(e)

            PrintComments(e)

            'Draw Outline

            ItemOutline(e)

            y = LineItems(e)

            ' PreparedBy and MessageQuo draw on every page here, below wherever that page's rows
            ' ended.
            PreparedBy(y, e)
            MessageQuo(y, e)
            Total(e)
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                e.HasMorePages = False
                PageNum = 1
            End If

        End Sub

#End Region


#Region "Functions"

        ''' <summary>
        ''' Turns a Font description into a GDI+ Font. The Emphasis names set four flags, but the
        ''' branch taken depends on how many entries the list holds, not on how many flags were set.
        ''' Example: a list holding "Bold" twice has two entries, with Bold set and Italic and
        ''' Strikeout not, so the result is bold and underlined.
        ''' </summary>
        Private Function SetFont(ByVal value As CAP.DomainModel.Font) As Font
            Dim returnValue As System.Drawing.Font

            Dim Bold As Boolean = False
            Dim Italic As Boolean = False
            Dim Strikeout As Boolean = False
            Dim Underline As Boolean = False

            'Puts into the Font enumator Bold, Italic, Strikeout and Underline
            For Each item In value.Emphasis
                Select Case item
                    Case "Bold"
                        Bold = True
                    Case "Italic"
                        Italic = True
                    Case "Strikeout"
                        Strikeout = True
                    Case "Underline"
                        Underline = True
                End Select
            Next

            ' Four or more entries give all four styles, whatever the names are.
            If value.Emphasis.Count > 3 Then '1111
                returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout)
            ElseIf value.Emphasis.Count > 2 Then '<- 111          
                ' With three entries, Bold, Italic and Strikeout give those three; Bold and Italic
                ' without Strikeout give bold, italic and underline; Bold without Italic gives a
                ' regular 13-point font regardless of the requested size; no Bold gives italic,
                ' underline and strikeout.
                If Bold Then
                    If Italic Then
                        If Strikeout Then
                            returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Strikeout)
                        Else '110
                            returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
                        End If
                    Else '1x0
                        returnValue = New Font(value.Type, 13)
                    End If
                Else
                    returnValue = New Font(value.Type, value.Size, FontStyle.Italic Or FontStyle.Underline Or FontStyle.Strikeout)
                End If
            ElseIf value.Emphasis.Count > 1 Then '<-- 11
                ' With two entries the pair is read from Bold and Italic first: Bold pairs with
                ' Italic, then Strikeout, else Underline; without Bold, Italic pairs with
                ' Strikeout, else Underline; with neither, the result is underline and strikeout.
                If Bold Then
                    If Italic Then
                        returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Italic)
                    Else
                        If Strikeout Then
                            returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Strikeout)
                        Else
                            returnValue = New Font(value.Type, value.Size, FontStyle.Bold Or FontStyle.Underline)
                        End If
                    End If
                Else
                    If Italic Then
                        If Strikeout Then
                            returnValue = New Font(value.Type, value.Size, FontStyle.Italic Or FontStyle.Strikeout)
                        Else
                            returnValue = New Font(value.Type, value.Size, FontStyle.Italic Or FontStyle.Underline)
                        End If
                    Else
                        returnValue = New Font(value.Type, value.Size, FontStyle.Underline Or FontStyle.Strikeout)
                    End If
                End If
            ElseIf value.Emphasis.Count > 0 Then '<--- 1
                ' A single entry matching none of the four names gives a regular font.
                If Bold Then
                    returnValue = New Font(value.Type, value.Size, FontStyle.Bold)
                ElseIf Italic Then
                    returnValue = New Font(value.Type, value.Size, FontStyle.Italic)
                ElseIf Strikeout Then
                    returnValue = New Font(value.Type, value.Size, FontStyle.Strikeout)
                ElseIf Underline Then
                    returnValue = New Font(value.Type, value.Size, FontStyle.Underline)
                Else
                    returnValue = New Font(value.Type, value.Size, FontStyle.Regular)
                End If
            Else
                returnValue = New Font(value.Type, value.Size, FontStyle.Regular)
            End If

            Return returnValue
        End Function

#End Region

#Region "Gift Rec"

        ''' <summary>
        ''' Gift receipt job; its pages list items through LineItemsNoPrice.
        ''' </summary>
        Public Sub PrintGiftRec(pSale As Sale) Implements IPrinter.PrintGiftRec
            AddHandler Printer.PrintPage, AddressOf PrintGiftRec_PrintPage
            oSale = pSale
            Printer.Print()
            RemoveHandler Printer.PrintPage, AddressOf PrintGiftRec_PrintPage
        End Sub

        ''' <summary>
        ''' Same layout as the receipt, except the rows come from LineItemsNoPrice and no totals
        ''' block is drawn; the sold-by line and receipt message follow the last row.
        ''' </summary>
        Private Sub PrintGiftRec_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

            Dim y As Integer

            'Calculate Location Print
            CompanyNameLogo(e)

            DocumentType(e, StyleSheet.getInstance.PrinterOutput.Receipt, 22)

            'Calculate Location Print
            StoreStation(e)

            'Calculate Location Print
            InvoiceDate(e)

            'Calculate Location Print
            SoldTo(e)

            SoldTo2(e)

            PrintComments(e)

            'Draw Outline
            ItemOutline(e)
            y = LineItemsNoPrice(e)
            If Not MorePages Then
                SoldBy(y, e)
                Message(y, e)
            End If
            If MorePages Then
                PageNum += 1
                e.HasMorePages = True
            Else
                TempNum = 0
                TempNum2 = 0
                ItemsComplete = False
                SigCopy = False
                e.HasMorePages = False
                PageNum = 1
            End If
        End Sub

        ''' <summary>
        ''' Same as LineItems but without the unit-price column, the discount price lines and the
        ''' "N" tax marker; each row still shows its LineTotal in the total column, and the page
        ''' limits, TempNum handling, closing count and discount lines work the same way.
        ''' </summary>
        Private Function LineItemsNoPrice(ByRef e As System.Drawing.Printing.PrintPageEventArgs, Optional ByVal num As Integer = 0) As Integer

            Dim frmt As New StringFormat
            Dim iStyleSheet As StyleSheet = StyleSheet.getInstance()
            Dim nFont As New CAP.DomainModel.Font

            ' Calculate Location Print
            ' Adjust Loc Based on MEssage and Sold BY
            Dim y As Integer
            If num = 0 Then
                y = SoldBySize(e) + MessageSize(e)
            ElseIf num = 1 Then
                y = PreparedBySize(e) + MessageQuoSize(e)
            End If


            Dim oSale As Sale = Sale.CurrentSale
            y = CInt(y + (5 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont).Height))
            If oSale.Discount > 0 Then
                y = CInt(y + (5 + e.Graphics.MeasureString(CStr(oSale.Discount), oFont).Height))
            End If

            nFont.Color = pFont.Color
            nFont.Emphasis = New List(Of String)
            nFont.Size = pFont.Size
            nFont.Type = pFont.Type
            oFont = SetFont(nFont)
            frmt.LineAlignment = StringAlignment.Center

            Dim yLine As Integer = 438


            Dim ItemCode As Rectangle = New Rectangle(0, yLine, 75, 20)
            Dim ItemDescription2 As Rectangle = New Rectangle(80, yLine, 150, 20)
            Dim ItemDescription As Rectangle = New Rectangle(230, yLine, 350, 20)
            Dim UnitPrice As Rectangle = New Rectangle(580, yLine, 120, 20)
            Dim Total As Rectangle = New Rectangle(700, yLine, 80, 20)
            Dim SalesType As Rectangle = New Rectangle(780, yLine, 20, 10)
            Dim NormalPrice As Boolean = False

            Dim i As Integer = 0


            For Each item As LineItem In oSale.getModelLineItems

                If yLine + y > 850 Then
                    MorePages = True
                Else
                    MorePages = False
                End If

                If yLine < 850 And MorePages = True Or ((yLine + y) < 850 And Not MorePages) Then
                    MorePages = False
                    If TempNum > i Then
                        GoTo Exit_If
                    End If

                    frmt.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(item.Qty, oFont, Brushes.Black, ItemCode, frmt)
                    frmt.Alignment = StringAlignment.Near
                    If Configuration.StationSettings.getInstance.Printer.PrintSLorItemID Then
                        e.Graphics.DrawString(CorrectInvID(item.SL), oFont, Brushes.Black, ItemDescription2, frmt)
                    Else
                        e.Graphics.DrawString(item.Item.ItemID, oFont, Brushes.Black, ItemDescription2, frmt)
                    End If


                    If oSale.HoldReference IsNot Nothing Then
                        If Not oSale.HoldReference.StartsWith("Internal") Then
                            e.Graphics.DrawString(oSale.HoldReference, oFont, Brushes.Black, ItemDescription, frmt)
                            NormalPrice = True
                        Else
                            e.Graphics.DrawString(item.Description, oFont, Brushes.Black, ItemDescription, frmt)
                        End If
                    Else
                        e.Graphics.DrawString(item.Description, oFont, Brushes.Black, ItemDescription, frmt)
                    End If

                    If Configuration.StationSettings.getInstance.Printer.PrintSubDesc Then
                        yLine = CInt(yLine + e.Graphics.MeasureString(item.Description, oFont).Height)
                        ItemDescription = New Rectangle(230, yLine, 350, 20)
                        e.Graphics.DrawString(item.SubDescription, oFont, Brushes.Black, ItemDescription, frmt)
                    End If


                    frmt.Alignment = StringAlignment.Far
                    ' The row pitch is measured on the list price text, as in LineItems, although
                    ' no list price is drawn here.
                    e.Graphics.DrawString(item.LineTotal.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, Total, frmt)
                    yLine = CInt(yLine + (5 + e.Graphics.MeasureString(item.ListPrice.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont).Height))

                    If Configuration.StationSettings.getInstance.Printer.ExtendedNotes Then

                        ItemDescription = New Rectangle(230, yLine, 350, 20)
                        Dim Temp As String = Notes.LoadNotes("I", item.SL + " &")
                        e.Graphics.DrawString(Temp, oFont, Brushes.Black, ItemDescription, frmt)
                        yLine = CInt(yLine + (5 + e.Graphics.MeasureString(Temp, oFont).Height))

                    End If

                    ItemCode = New Rectangle(0, yLine, 75, 20)
                    ItemDescription2 = New Rectangle(80, yLine, 150, 20)
                    ItemDescription = New Rectangle(230, yLine, 350, 20)
                    UnitPrice = New Rectangle(580, yLine, 120, 20)
                    Total = New Rectangle(700, yLine, 80, 20)
                    SalesType = New Rectangle(780, yLine, 20, 20)
                    TempNum += 1
                End If
Exit_If:
                i += 1

            Next
            If Not MorePages Then
                yLine = yLine + 15

                e.Graphics.DrawString(CStr(oSale.getModelLineItems.Count) + " " + StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont, Brushes.Black, 5, yLine)

                yLine = CInt(yLine + (5 + e.Graphics.MeasureString(CStr(oSale.getModelLineItems.Count) + " " + StyleSheet.getInstance.PrinterOutput.ItemsSold, oFont).Height))

                If oSale.Discount > 0 Then
                    If Not oSale.HoldReference Is Nothing Then
                        If Not oSale.HoldReference.StartsWith("Internal") Then
                            Dim iDisc As Boolean = True
                            Select Case Configuration.StationSettings.getInstance.Printer.DiscountMessage
                                Case "1"c
                                    e.Graphics.DrawString((StyleSheet.getInstance.PrinterOutput.YouSaved + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode))), oFont, Brushes.Black, 5, yLine)
                                Case "2"c
                                    e.Graphics.DrawString((StyleSheet.getInstance.PrinterOutput.YouSaved + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "%"), oFont, Brushes.Black, 5, yLine)
                                Case "3"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "% " + StyleSheet.getInstance.PrinterOutput.WhichIs + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case "4"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case "5"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "%", oFont, Brushes.Black, 5, yLine)
                                Case "6"c
                                    e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.Discount + " " + CStr(Math.Round(oSale.Discount / (oSale.SubTotal + oSale.Discount) * 100, 2)) + "% " + StyleSheet.getInstance.PrinterOutput.WhichIs + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                                Case Else
                                    iDisc = False
                            End Select
                            If iDisc Then
                                yLine = CInt(yLine + (5 + e.Graphics.MeasureString(StyleSheet.getInstance.PrinterOutput.YouSaved, oFont).Height))
                            End If
                        End If
                    Else
                        e.Graphics.DrawString(StyleSheet.getInstance.PrinterOutput.YouSaved + " " + oSale.Discount.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(StyleSheet.getInstance().Main.currencyCode)), oFont, Brushes.Black, 5, yLine)
                        yLine = CInt(yLine + (5 + e.Graphics.MeasureString(oSale.Discount, oFont).Height))
                    End If
                End If

            End If
            ' As in LineItems, the items are marked done on every call.
            ItemsComplete = True
            Return yLine

        End Function
#End Region

    End Class

#End Region

End Namespace
