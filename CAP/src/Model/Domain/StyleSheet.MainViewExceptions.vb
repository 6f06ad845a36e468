' Builds the main-view part of the domain style sheet from the parsed XML style sheet by turning
' each XML button description into a cButton. The cMainView constructor creates one nested group
' per button area and gives each the same font and image directory. Each group constructor then
' creates one cButton per matching XML entry, so the domain tree follows the shape of the XML
' tree. Adding a button therefore needs both a property here and a matching member in the XML
' class.
Imports CAP.PresentationModel.StyleSheet


Namespace Model.Domain
  Partial Public Class StyleSheet

    Partial Public Class cMainView

      ''' <summary>
      ''' Five groups (top, cash, operation, remarks, others) receive the whole XML style sheet and
      ''' pick their own sections. The rest receive only their MainView sub-section. The shown
      ''' constructors only read from the ByRef argument and never reassign the caller's variable.
      ''' </summary>
      Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
        TopButtons = New cTopButtons(XMLClass, oFont, directory)
        CashButtons = New cCashButtons(XMLClass, oFont, directory)
        OperationButtons = New cOperations(XMLClass, oFont, directory)
        ' cQuickLinkBtn is reused for the quick, link and special areas because all three XML
        ' sections share the cQuickOrLink shape. Each instance therefore holds its own four
        ' buttons.
        QuickButtons = New cQuickLinkBtn(XMLClass.MainView.QuickButton, oFont, directory)
        LinkButtons = New cQuickLinkBtn(XMLClass.MainView.LinkButton, oFont, directory)
        SpecialButtons = New cQuickLinkBtn(XMLClass.MainView.SpecialButton, oFont, directory)
        TenderButtons = New cTenderBtns(XMLClass.MainView.TenderButtons, oFont, directory)
        HotKeyButtons = New cHK(XMLClass.MainView.HotKeyButtons, oFont, directory)
        ExceptionsButtons = New cExceptions(XMLClass.MainView.ExceptionButtons, oFont, directory)
        RemarksButtons = New cRemarks(XMLClass, oFont, directory)
        Others = New cOthers(XMLClass, oFont, directory)
      End Sub

      ''' <summary>
      ''' Groups the exception buttons into item-level, sale-level and other actions, following the
      ''' three sub-sections of the XML exception block.
      ''' </summary>
      Public Class cExceptions

        ''' <summary>
        ''' Each sub-group is built from its own XML section. Every child receives the same font
        ''' object, so all exception buttons share one font source.
        ''' </summary>
        Sub New(ByRef var As XMLStyleSheet.cMainView.cExceptions, ByRef oFont As DomainModel.Font, directory As String)
          Item = New cEItem(var.Item, oFont, directory)
          Sale = New cESale(var.Sale, oFont, directory)
          Other = New cEOther(var.Other, oFont, directory)
        End Sub


        Public Property Item As cEItem
        Public Property Sale As cESale
        Public Property Other As cEOther

        ''' <summary>
        ''' Holds the buttons that apply an exception to a single line item, such as void, price
        ''' override, return, discounts, coupons and tax exemption.
        ''' </summary>
        Public Class cEItem
          Public Property Void As cButton

          Public Property Price As cButton

          Public Property IReturn As cButton

          Public Property Quantity As cButton

          Public Property SalesCode As cButton

          Public Property DollarDisc As cButton

          Public Property DiscountPerc As cButton

          Public Property VendorCoupon As cButton

          Public Property StoreCoupon As cButton

          Public Property TaxExempt As cButton


          ''' <summary>
          ''' These constructors take (var, oFont, directory), but cButton takes (var, directory,
          ''' oFont), so the last two arguments swap places on each call.
          ''' </summary>
          Public Sub New(ByRef var As XMLStyleSheet.cMainView.cExceptions.cExceptionsItem, ByRef oFont As DomainModel.Font, directory As String)
            Void = New cButton(var.Void, directory, oFont)
            Price = New cButton(var.Price, directory, oFont)
            ' Property names do not always match the XML member names. IReturn is read from
            ' ReturnI and DiscountPerc from DollarPerc, so check the XML class when renaming
            ' either side.
            IReturn = New cButton(var.ReturnI, directory, oFont)
            Quantity = New cButton(var.Quantity, directory, oFont)

            SalesCode = New cButton(var.SalesCode, directory, oFont)
            DollarDisc = New cButton(var.DollarDisc, directory, oFont)
            DiscountPerc = New cButton(var.DollarPerc, directory, oFont)
            VendorCoupon = New cButton(var.VendorCoupon, directory, oFont)
            StoreCoupon = New cButton(var.StoreCoupon, directory, oFont)
            TaxExempt = New cButton(var.TaxExempt, directory, oFont)
          End Sub
        End Class

        ''' <summary>
        ''' Holds the buttons that act on the whole sale: cancel, return, dollar and percent
        ''' discounts, tax exemption, and four fixed-percentage discount buttons.
        ''' </summary>
        Public Class cESale

          Public Sub New(ByRef var As XMLStyleSheet.cMainView.cExceptions.cExceptionsSale, ByRef oFont As DomainModel.Font, directory As String)
            Cancel = New cButton(var.Cancel, directory, oFont)
            ' SReturn reads the XML member ReturnI, the same member name that the item group uses
            ' for IReturn.
            SReturn = New cButton(var.ReturnI, directory, oFont)
            DollarDisc = New cButton(var.DollarDisc, directory, oFont)
            DiscountPerc = New cButton(var.DiscountPerc, directory, oFont)
            TaxExempt = New cButton(var.TaxExempt, directory, oFont)

            ' Each fixed discount button maps one-to-one to an XML entry of the same name. The
            ' number in each name is part of the identifier and is not read as a value here.
            Discount10 = New cButton(var.Discount10, directory, oFont)
            Discount15 = New cButton(var.Discount15, directory, oFont)
            Discount20 = New cButton(var.Discount20, directory, oFont)
            Discount25 = New cButton(var.Discount25, directory, oFont)
          End Sub

          Public Property Cancel As cButton

          Public Property SReturn As cButton

          Public Property DollarDisc As cButton

          Public Property DiscountPerc As cButton

          Public Property TaxExempt As cButton

          Public Property Discount10 As cButton


          Public Property Discount15 As cButton

          Public Property Discount20 As cButton

          Public Property Discount25 As cButton


        End Class

        ''' <summary>
        ''' Holds the remaining exception actions, reprint and clerk, each built from its own XML
        ''' entry.
        ''' </summary>
        Public Class cEOther
          Public Sub New(ByRef var As XMLStyleSheet.cMainView.cExceptions.cExceptionsOther, ByRef oFont As DomainModel.Font, directory As String)
            Reprint = New cButton(var.Reprint, directory, oFont)
            Clerk = New cButton(var.Clerk, directory, oFont)
          End Sub

          Public Property Reprint As cButton

          Public Property Clerk As cButton
        End Class
      End Class

      ''' <summary>
      ''' Holds the hot-key navigation buttons (all, first, next, previous, last). Each button is
      ''' built directly from the XML member with the same name.
      ''' </summary>
      Public Class cHK

        Public Sub New(ByRef var As XMLStyleSheet.cMainView.cHotkeys, ByRef oFont As DomainModel.Font, directory As String)
          All = New cButton(var.All, directory, oFont)
          First = New cButton(var.First, directory, oFont)
          NextB = New cButton(var.NextB, directory, oFont)
          Prev = New cButton(var.Prev, directory, oFont)
          Last = New cButton(var.Last, directory, oFont)

        End Sub

        Public Property All As cButton

        Public Property First As cButton


        Public Property NextB As cButton


        Public Property Prev As cButton


        Public Property Last As cButton

      End Class

      ''' <summary>
      ''' Generic four-slot button group. Slots a to d copy the XML member names and carry no
      ''' meaning of their own here.
      ''' </summary>
      Public Class cQuickLinkBtn

        Public Sub New(ByRef var As XMLStyleSheet.cMainView.cQuickOrLink, ByRef oFont As DomainModel.Font, directory As String)
          Me.a = New cButton(var.a, directory, oFont)
          Me.b = New cButton(var.b, directory, oFont)
          Me.c = New cButton(var.c, directory, oFont)
          Me.d = New cButton(var.d, directory, oFont)

        End Sub

        Public Property a As cButton

        Public Property b As cButton

        Public Property c As cButton

        Public Property d As cButton
      End Class

      Partial Public Class cRemarks

        ''' <summary>
        ''' The font is kept in a private property and exposed only through the read-only sFont, so
        ''' outside code can read it but cannot replace it.
        ''' </summary>
        Private Property pFont As DomainModel.Font

        Public ReadOnly Property sFont As DomainModel.Font
          Get
            Return pFont
          End Get
        End Property

        Public Property Remarks1 As cButton


        Public Property Remarks2 As cButton
        Public Property Remarks3 As cButton

        Public Property Remarks4 As cButton

      End Class

    End Class


  End Class

End Namespace
