' Turns the sections of a deserialized XMLStyleSheet into read-only domain objects for the
' keyboard, layaway creation, layaway management, paid-out and price-check screens. Each
' constructor reads one section of the XML object and copies that section's caption strings into
' private backing properties. It also wraps each button definition in a cButton built from that
' definition, the directory argument and the font argument. Captions can only be read after
' construction, while the cButton properties stay publicly settable. The relevant section of the
' XMLStyleSheet must already be filled in, because every constructor dereferences it directly and
' raises NullReferenceException if it is Nothing.
Imports System.Xml.Serialization

Imports System.IO
Imports CAP.PresentationModel.StyleSheet

Namespace Model.Domain
Partial Public Class StyleSheet
    Partial Public Class cKeyboard

        ''' <summary>
        ''' Builds one cButton per key from the matching KeyBoard entry: letters a to z, digits n0
        ''' to n9, Space, Shift, Caps, Back and s0 to s9, fifty buttons in all. Every key receives
        ''' the same directory and font, so the keyboard's look is uniform and per-key differences
        ''' can only come from the individual XML entries. Adding a key means adding both the XML
        ''' member and an assignment here; a key left out of this list stays unset.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            ' The font is kept for the class's own use as well as being handed to each button
            ' below.
            pFont = oFont
            a = New cButton(XMLClass.KeyBoard.a, directory, oFont)
            b = New cButton(XMLClass.KeyBoard.b, directory, oFont)
            c = New cButton(XMLClass.KeyBoard.c, directory, oFont)
            d = New cButton(XMLClass.KeyBoard.d, directory, oFont)
            e = New cButton(XMLClass.KeyBoard.e, directory, oFont)
            f = New cButton(XMLClass.KeyBoard.f, directory, oFont)
            g = New cButton(XMLClass.KeyBoard.g, directory, oFont)
            h = New cButton(XMLClass.KeyBoard.h, directory, oFont)
            i = New cButton(XMLClass.KeyBoard.i, directory, oFont)
            j = New cButton(XMLClass.KeyBoard.j, directory, oFont)
            k = New cButton(XMLClass.KeyBoard.k, directory, oFont)
            l = New cButton(XMLClass.KeyBoard.l, directory, oFont)
            m = New cButton(XMLClass.KeyBoard.m, directory, oFont)
            n = New cButton(XMLClass.KeyBoard.n, directory, oFont)
            o = New cButton(XMLClass.KeyBoard.o, directory, oFont)
            p = New cButton(XMLClass.KeyBoard.p, directory, oFont)
            q = New cButton(XMLClass.KeyBoard.q, directory, oFont)
            r = New cButton(XMLClass.KeyBoard.r, directory, oFont)
            s = New cButton(XMLClass.KeyBoard.s, directory, oFont)
            t = New cButton(XMLClass.KeyBoard.t, directory, oFont)
            u = New cButton(XMLClass.KeyBoard.u, directory, oFont)
            v = New cButton(XMLClass.KeyBoard.v, directory, oFont)
            w = New cButton(XMLClass.KeyBoard.w, directory, oFont)
            x = New cButton(XMLClass.KeyBoard.x, directory, oFont)
            y = New cButton(XMLClass.KeyBoard.y, directory, oFont)
            z = New cButton(XMLClass.KeyBoard.z, directory, oFont)
            n0 = New cButton(XMLClass.KeyBoard.n0, directory, oFont)
            n1 = New cButton(XMLClass.KeyBoard.n1, directory, oFont)
            n2 = New cButton(XMLClass.KeyBoard.n2, directory, oFont)
            n3 = New cButton(XMLClass.KeyBoard.n3, directory, oFont)
            n4 = New cButton(XMLClass.KeyBoard.n4, directory, oFont)
            n5 = New cButton(XMLClass.KeyBoard.n5, directory, oFont)
            n6 = New cButton(XMLClass.KeyBoard.n6, directory, oFont)
            n7 = New cButton(XMLClass.KeyBoard.n7, directory, oFont)
            n8 = New cButton(XMLClass.KeyBoard.n8, directory, oFont)
            n9 = New cButton(XMLClass.KeyBoard.n9, directory, oFont)
            Space = New cButton(XMLClass.KeyBoard.Space, directory, oFont)
            Shift = New cButton(XMLClass.KeyBoard.Shift, directory, oFont)
            Caps = New cButton(XMLClass.KeyBoard.Caps, directory, oFont)
            Back = New cButton(XMLClass.KeyBoard.Back, directory, oFont)
            s0 = New cButton(XMLClass.KeyBoard.s0, directory, oFont)
            s1 = New cButton(XMLClass.KeyBoard.s1, directory, oFont)
            s2 = New cButton(XMLClass.KeyBoard.s2, directory, oFont)
            s3 = New cButton(XMLClass.KeyBoard.s3, directory, oFont)
            s4 = New cButton(XMLClass.KeyBoard.s4, directory, oFont)
            s5 = New cButton(XMLClass.KeyBoard.s5, directory, oFont)
            s6 = New cButton(XMLClass.KeyBoard.s6, directory, oFont)
            s7 = New cButton(XMLClass.KeyBoard.s7, directory, oFont)
            s8 = New cButton(XMLClass.KeyBoard.s8, directory, oFont)
            s9 = New cButton(XMLClass.KeyBoard.s9, directory, oFont)
        End Sub
    End Class
    ''' <summary>
    ''' Styling for the screen that creates a layaway: a single action button plus the caption
    ''' strings shown beside the sale total, fee, deposit, minimum payment, payment, reference and
    ''' pull-layaway fields.
    ''' </summary>
    Public Class cLayawayCreate
        Public Property CreateLayaway As cButton
        ''' <summary>
        ''' Private setter with a public read-only twin, the same pattern as the captions below, so
        ''' the font cannot be swapped after construction.
        ''' </summary>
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
        Private Property pTotalSale As String
        Public ReadOnly Property TotalSale As String
            Get
                Return pTotalSale
            End Get
        End Property
        Private Property pLayawayFee As String
        Public ReadOnly Property LayawayFee As String
            Get
                Return pLayawayFee
            End Get
        End Property
        Private Property pDeposite As String
        Public ReadOnly Property Deposite As String
            Get
                Return pDeposite
            End Get
        End Property
        Private Property pMinPayment As String
        Public ReadOnly Property MinPayment As String
            Get
                Return pMinPayment
            End Get
        End Property
        Private Property pPayment As String
        Public ReadOnly Property Payment As String
            Get
                Return pPayment
            End Get
        End Property
        Private Property pReference As String
        Public ReadOnly Property Reference As String
            Get
                Return pReference
            End Get
        End Property
        Private Property pPullLayaway As String
        Public ReadOnly Property PullLayaway As String
            Get
                Return pPullLayaway
            End Get
        End Property

        ''' <summary>
        ''' Copies each caption reference straight from the LayawayCreate section without trimming
        ''' or defaulting, so a caption absent from the XML reaches callers as Nothing. Only
        ''' CreateLayaway gets a cButton; the rest are plain strings.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            pFont = oFont
            CreateLayaway = New cButton(XMLClass.LayawayCreate.CreateLayaway, directory, oFont)
            pTitle = XMLClass.LayawayCreate.Title
            pTotalSale = XMLClass.LayawayCreate.TotalSale
            pLayawayFee = XMLClass.LayawayCreate.LayawayFee
            ' The spelling Deposite has to match the member on the XML section, since the value is
            ' read by that name.
            pDeposite = XMLClass.LayawayCreate.Deposite
            pMinPayment = XMLClass.LayawayCreate.MinPayment
            pPayment = XMLClass.LayawayCreate.Payment
            pReference = XMLClass.LayawayCreate.Reference
            pPullLayaway = XMLClass.LayawayCreate.PullLayaway
        End Sub
    End Class
    ''' <summary>
    ''' Styling for the screen that manages an existing layaway: three buttons for payment,
    ''' cancellation and change, and captions for customer, reference, total, amount due, payment
    ''' history and line items.
    ''' </summary>
    Public Class cLayawayManage
        Public Property Payment As cButton
        Public Property CancelLayaway As cButton
        Public Property Change As cButton
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property
        Private Property plabelCustomer As String
        Public ReadOnly Property labelCustomer As String
            Get
                Return plabelCustomer
            End Get
        End Property
        Private Property plabelReference As String
        Public ReadOnly Property labelReference As String
            Get
                Return plabelReference
            End Get
        End Property
        Private Property plabelTotal As String
        Public ReadOnly Property labelTotal As String
            Get
                Return plabelTotal
            End Get
        End Property
        Private Property plabelAmountDue As String
        Public ReadOnly Property labelAmountDue As String
            Get
                Return plabelAmountDue
            End Get
        End Property
        Private Property plabelLayawayPayments As String
        Public ReadOnly Property labelLayawayPayments As String
            Get
                Return plabelLayawayPayments
            End Get
        End Property
        Private Property plabelLineItems As String
        Public ReadOnly Property labelLineItems As String
            Get
                Return plabelLineItems
            End Get
        End Property
        Private Property pTitle As String
        Public ReadOnly Property Title As String
            Get
                Return pTitle
            End Get
        End Property

        ''' <summary>
        ''' All three buttons are built from the LayawayManage section with the same directory and
        ''' font, then the seven captions are copied unchanged, including Nothing for any that are
        ''' absent.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            pFont = oFont
            Payment = New cButton(XMLClass.LayawayManage.Payment, directory, oFont)
            CancelLayaway = New cButton(XMLClass.LayawayManage.CancelLayaway, directory, oFont)
            Change = New cButton(XMLClass.LayawayManage.Change, directory, oFont)
            plabelCustomer = XMLClass.LayawayManage.labelCustomer
            plabelReference = XMLClass.LayawayManage.labelReference
            plabelTotal = XMLClass.LayawayManage.labelTotal
            plabelAmountDue = XMLClass.LayawayManage.labelAmountDue
            plabelLayawayPayments = XMLClass.LayawayManage.labelLayawayPayments
            plabelLineItems = XMLClass.LayawayManage.labelLineItems
            pTitle = XMLClass.LayawayManage.Title
        End Sub
    End Class
    ''' <summary>
    ''' Captions for the paid-out screen. Unlike its siblings it holds no buttons and no font.
    ''' </summary>
    Public Class cPaidOut
        ''' <summary>
        ''' Backing values are typed Object while the public getters are typed String, so the
        ''' conversion happens on every read rather than once at construction.
        ''' </summary>
        Private Property pTitle As Object
        Public ReadOnly Property Title As String
            Get
                ' A stored value that cannot be converted to String would throw here, when the
                ' caption is read, not when the object is created.
                Return pTitle
            End Get
        End Property
        Private Property plableAmount As Object
        Public ReadOnly Property lableAmount As String
            Get
                Return plableAmount
            End Get
        End Property
        Private Property plableReference As Object
        Public ReadOnly Property lableReference As String
            Get
                Return plableReference
            End Get
        End Property

        ''' <summary>
        ''' Keeps the same signature as the other screen classes so callers can build every screen
        ''' the same way, but only the three PaidOut captions are copied; oFont and directory play
        ''' no part.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            pTitle = XMLClass.PaidOut.Title
            plableAmount = XMLClass.PaidOut.lableAmount
            plableReference = XMLClass.PaidOut.lableReference
        End Sub
    End Class
    ''' <summary>
    ''' Styling for the price-check screen: one Add button and captions for item, quantity on hand,
    ''' description and price.
    ''' </summary>
    Public Class cPriceCheck
        Public Property Add As cButton
        ''' <summary>
        ''' Four caption backing fields are declared together; each is exposed below through its own
        ''' read-only label property.
        ''' </summary>
        Private Property plabelItem As String
        Private Property plabelQoH As String
        Private Property plabelDescription As String
        Private Property plabelPrice As String
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property
        Public ReadOnly Property labelItem As String
            Get
                Return plabelItem
            End Get
        End Property
        Public ReadOnly Property labelQoH As String
            Get
                Return plabelQoH
            End Get
        End Property
        Public ReadOnly Property labelDescription As String
            Get
                Return plabelDescription
            End Get
        End Property
        Public ReadOnly Property labelPrice As String
            Get
                Return plabelPrice
            End Get
        End Property

        ''' <summary>
        ''' The XML members Item, QoH, Description and Price are stored under label-prefixed names.
        ''' For example, the value of XMLClass.PriceCheck.QoH is what labelQoH later returns.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, oFont As DomainModel.Font, directory As String)
            pFont = oFont
            ' Add is the only button on this screen and, like the others, takes the shared
            ' directory and font.
            Add = New cButton(XMLClass.PriceCheck.Add, directory, oFont)
            plabelItem = XMLClass.PriceCheck.Item
            plabelQoH = XMLClass.PriceCheck.QoH
            plabelDescription = XMLClass.PriceCheck.Description
            plabelPrice = XMLClass.PriceCheck.Price
        End Sub
    End Class

End Class
End Namespace
