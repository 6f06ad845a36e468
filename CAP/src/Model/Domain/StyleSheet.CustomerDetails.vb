' Builds the style objects for three customer screens out of a loaded XMLStyleSheet. Each
' constructor reads one section of that sheet and wraps every button entry in a cButton. Each
' button gets the same image directory and font. Plain strings such as the hint and the field
' labels are copied over as they are. The constructor's font is stored so sFont can return it. The
' nested classes share no state with each other. Each one must be built after its XMLStyleSheet
' section has been filled in, because the constructors read that section straight away and never
' check it for Nothing.
Imports CAP.PresentationModel.StyleSheet
Imports System.IO

Namespace Model.Domain
Partial Public Class StyleSheet


#Region " Screen Styles "

#Region " Sale Selection "
    Partial Public Class cCustomerAccountDetails

        ''' <summary>
        ''' Reads only the CustomerAccountDetails section. XMLClass is passed ByRef but is never
        ''' reassigned, so the caller's reference stays the same. If that section is Nothing, the
        ''' first line throws before any member is set.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            Search = New cButton(XMLClass.CustomerAccountDetails.Search, directory, oFont)
            PrintGrid = New cButton(XMLClass.CustomerAccountDetails.PrintGrid, directory, oFont)
            PrintStatement = New cButton(XMLClass.CustomerAccountDetails.PrintStatement, directory, oFont)
            ' The hint is a plain string copied from the XML class, not wrapped in a cButton.
            ' Strings are immutable, so later changes to the XML class do not reach this object.
            pHint = XMLClass.CustomerAccountDetails.Hint
            ' The font is stored last. The order does not matter here, because each cButton above
            ' already got oFont as an argument rather than reading pFont.
            pFont = oFont
        End Sub

    End Class
#End Region


#Region " Customer Selection"
    ''' <summary>
    ''' Holds the style for the customer selection screen: four buttons and the font they share, all
    ''' taken from the CustomerSelect section of the XML sheet.
    ''' </summary>
    Public Class cCustomerSelect
        ''' <summary>
        ''' The setter is private, and only the constructor assigns it. This means sFont always
        ''' returns the font passed at construction.
        ''' </summary>
        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' These button properties have public setters. A caller can swap a button after
        ''' construction, unlike the font and the label texts.
        ''' </summary>
        Public Property Details() As cButton
        Public Property Up() As cButton
        Public Property Down() As cButton
        Public Property Add() As cButton

        ''' <summary>
        ''' Each button is built from its matching entry in CustomerSelect, with the same directory
        ''' and font. For example, Up comes from XMLClass.CustomerSelect.Up.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            Details = New cButton(XMLClass.CustomerSelect.Details, directory, oFont)
            Up = New cButton(XMLClass.CustomerSelect.Up, directory, oFont)
            Down = New cButton(XMLClass.CustomerSelect.Down, directory, oFont)
            Add = New cButton(XMLClass.CustomerSelect.Add, directory, oFont)
            pFont = oFont
        End Sub
    End Class
#End Region


#Region " Customer Details "
    ''' <summary>
    ''' Holds the style for the customer details screen: seven navigation and history buttons, plus
    ''' the caption text for every customer field. All of it comes from the CustomerDetails section
    ''' of the XML sheet.
    ''' </summary>
    Public Class cCustomerDetails

        Private Property pFont As DomainModel.Font
        Public ReadOnly Property sFont As DomainModel.Font
            Get
                Return pFont
            End Get
        End Property

        ''' <summary>
        ''' Public read/write buttons. The constructor creates each one from the same-named XML
        ''' entry, except SalesHistory (see the constructor).
        ''' </summary>
        Public Property NextName() As cButton
        Public Property PrevName() As cButton
        Public Property EditName() As cButton
        Public Property Find() As cButton
        Public Property Add() As cButton
        Public Property SalesHistory() As cButton
        Public Property AccountHistory() As cButton

        ''' <summary>
        ''' The label texts are held in private properties. Only the constructor assigns them, so
        ''' after construction they are fixed and can only be read through the public label
        ''' properties.
        ''' </summary>
        Private Property plabelFirstName() As String
        Private Property plabelLastName() As String
        Private Property plabelCompany() As String
        Private Property plabelARCode() As String
        Private Property plabelEmail() As String
        Private Property plabelPhone() As String
        Private Property plabelCell() As String
        Private Property plabelFax() As String
        Private Property plabelAddress1() As String
        Private Property plabelAddress2() As String
        Private Property plabelCity() As String
        Private Property plabelState() As String
        Private Property plabelZip() As String
        Private Property plabelCountry() As String
        Private Property plabelTotal() As String
        Private Property plabelBalance() As String
        Private Property plabelCredit() As String
        Private Property plabelDiscount() As String
        Private Property plabelMailCode() As String
        Private Property plabelTaxCode() As String
        Private Property plabelPriceLevel() As String
        Private Property plabelFreqBuyer() As String
        Private Property plabelExt() As String
        Private Property plabelAdditional() As String
        Private Property plabelNotes() As String
        Private Property plabelStartDate() As String
        Private Property plabelGoal() As String
        Private Property plabelReward() As String
        Private Property plabelCurrBalance() As String
        Private Property plabelTotalAward() As String
        Private Property plabelRewards() As String

#Region "ACTIVE/PREPAID CUSTOMER LABELS"
        ''' <summary>
        ''' Each getter returns its backing string unchanged, with no default or trimming. Whatever
        ''' the XML class held for that label at construction, including Nothing, is what the screen
        ''' receives.
        ''' </summary>
        Public ReadOnly Property labelTotal() As String
            Get
                Return plabelTotal
            End Get
        End Property

        Public ReadOnly Property labelBalance() As String
            Get
                Return plabelBalance
            End Get
        End Property

        Public ReadOnly Property labelCredit() As String
            Get
                Return plabelCredit
            End Get
        End Property

        Public ReadOnly Property labelDiscount() As String
            Get
                Return plabelDiscount
            End Get
        End Property

        Public ReadOnly Property labelMailCode() As String
            Get
                Return plabelMailCode
            End Get
        End Property

        Public ReadOnly Property labelTaxCode() As String
            Get
                Return plabelTaxCode
            End Get
        End Property

        Public ReadOnly Property labelPriceLevel() As String
            Get
                Return plabelPriceLevel
            End Get
        End Property

        Public ReadOnly Property labelFreqBuyer() As String
            Get
                Return plabelFreqBuyer
            End Get
        End Property

#End Region

#Region "COMMON CUSTOMER LABELS"
        ''' <summary>
        ''' These labels follow the same pattern. Each is copied once in the constructor and exposed
        ''' read-only.
        ''' </summary>
        Public ReadOnly Property labelFirstName() As String
            Get
                Return plabelFirstName
            End Get
        End Property

        Public ReadOnly Property labelLastName() As String
            Get
                Return plabelLastName
            End Get
        End Property

        Public ReadOnly Property labelCompany() As String
            Get
                Return plabelCompany
            End Get
        End Property

        Public ReadOnly Property labelARCode() As String
            Get
                Return plabelARCode
            End Get
        End Property

        Public ReadOnly Property labelEmail() As String
            Get
                Return plabelEmail
            End Get
        End Property

        Public ReadOnly Property labelPhone() As String
            Get
                Return plabelPhone
            End Get
        End Property

        Public ReadOnly Property labelCell() As String
            Get
                Return plabelCell
            End Get
        End Property

        Public ReadOnly Property labelFax() As String
            Get
                Return plabelFax
            End Get
        End Property

        Public ReadOnly Property labelAddress1() As String
            Get
                Return plabelAddress1
            End Get
        End Property

        Public ReadOnly Property labelAddress2() As String
            Get
                Return plabelAddress2
            End Get
        End Property

        Public ReadOnly Property labelCity() As String
            Get
                Return plabelCity
            End Get
        End Property

        Public ReadOnly Property labelState() As String
            Get
                Return plabelState
            End Get
        End Property

        ''' <summary>
        ''' This property is named labelZi and returns plabelZip. Callers must use this exact name
        ''' to get the zip label text.
        ''' </summary>
        Public ReadOnly Property labelZi() As String
            Get
                Return plabelZip
            End Get
        End Property

        Public ReadOnly Property labelCountry() As String
            Get
                Return plabelCountry
            End Get
        End Property

        Public ReadOnly Property labelExt() As String
            Get
                Return plabelExt
            End Get
        End Property

        Public ReadOnly Property labelAdditional() As String
            Get
                Return plabelAdditional
            End Get
        End Property

        Public ReadOnly Property labelNotes() As String
            Get
                Return plabelNotes
            End Get
        End Property


        ''' <summary>
        ''' The reward-related labels are copied in the constructor's last group of assignments and
        ''' read back through the same getter pattern.
        ''' </summary>
        Public ReadOnly Property labelStartDate() As String
            Get
                Return plabelStartDate
            End Get
        End Property
        Public ReadOnly Property labelGoal() As String
            Get
                Return plabelGoal
            End Get
        End Property
        Public ReadOnly Property labelReward() As String
            Get
                Return plabelReward
            End Get
        End Property
        Public ReadOnly Property labelCurrBalance() As String
            Get
                Return plabelCurrBalance
            End Get
        End Property
        Public ReadOnly Property labelTotalAward() As String
            Get
                Return plabelTotalAward
            End Get
        End Property
        Public ReadOnly Property labelRewards() As String
            Get
                Return plabelRewards
            End Get
        End Property


#End Region



        ''' <summary>
        ''' Builds the buttons first and then copies the labels. Nothing links the two groups, so
        ''' their order only matters in that a missing CustomerDetails section throws at the first
        ''' access, before any field is set.
        ''' </summary>
        Public Sub New(ByRef XMLClass As XMLStyleSheet, ByVal oFont As DomainModel.Font, ByVal directory As String)
            ' pFont is set before the buttons here, unlike in the other classes. This makes no
            ' difference, because every cButton gets oFont directly.
            pFont = oFont

            NextName = New cButton(XMLClass.CustomerDetails.NextName, directory, oFont)
            PrevName = New cButton(XMLClass.CustomerDetails.PrevName, directory, oFont)
            EditName = New cButton(XMLClass.CustomerDetails.EditName, directory, oFont)
            Find = New cButton(XMLClass.CustomerDetails.Find, directory, oFont)
            Add = New cButton(XMLClass.CustomerDetails.Add, directory, oFont)
            ' SalesHistory takes its definition from the XML entry named History, not one named
            ' SalesHistory. Renaming either side breaks this link.
            SalesHistory = New cButton(XMLClass.CustomerDetails.History, directory, oFont)
            AccountHistory = New cButton(XMLClass.CustomerDetails.AccountHistory, directory, oFont)

            ' Each label is read from the matching property of XMLClass.CustomerDetails. For
            ' example, plabelFirstName takes labelFirstName. Because the values are immutable
            ' strings, changing the XML class later leaves these copies as they were.
            plabelFirstName = XMLClass.CustomerDetails.labelFirstName
            plabelLastName = XMLClass.CustomerDetails.labelLastName
            plabelCompany = XMLClass.CustomerDetails.labelCompany
            plabelARCode = XMLClass.CustomerDetails.labelARCode
            plabelEmail = XMLClass.CustomerDetails.labelEmail
            plabelPhone = XMLClass.CustomerDetails.labelPhone
            plabelCell = XMLClass.CustomerDetails.labelCell
            plabelFax = XMLClass.CustomerDetails.labelFax
            plabelAddress1 = XMLClass.CustomerDetails.labelAddress1
            plabelAddress2 = XMLClass.CustomerDetails.labelAddress2
            plabelCity = XMLClass.CustomerDetails.labelCity
            plabelState = XMLClass.CustomerDetails.labelState
            plabelZip = XMLClass.CustomerDetails.labelZip
            plabelCountry = XMLClass.CustomerDetails.labelCountry
            plabelTotal = XMLClass.CustomerDetails.labelTotal
            plabelBalance = XMLClass.CustomerDetails.labelBalance
            plabelCredit = XMLClass.CustomerDetails.labelCredit
            plabelDiscount = XMLClass.CustomerDetails.labelDiscount
            plabelMailCode = XMLClass.CustomerDetails.labelMailCode
            plabelTaxCode = XMLClass.CustomerDetails.labelTaxCode
            plabelPriceLevel = XMLClass.CustomerDetails.labelPriceLevel
            plabelFreqBuyer = XMLClass.CustomerDetails.labelFreqBuyer
            plabelExt = XMLClass.CustomerDetails.labelExt
            plabelAdditional = XMLClass.CustomerDetails.labelAdditional
            plabelNotes = XMLClass.CustomerDetails.labelNotes


            ' This last group fills the six reward labels, in the same way as the labels above.
            plabelStartDate = XMLClass.CustomerDetails.labelStartDate
            plabelGoal = XMLClass.CustomerDetails.labelGoal
            plabelReward = XMLClass.CustomerDetails.labelReward
            plabelCurrBalance = XMLClass.CustomerDetails.labelCurrBalance
            plabelTotalAward = XMLClass.CustomerDetails.labelTotalAward
            plabelRewards = XMLClass.CustomerDetails.labelRewards

        End Sub
    End Class
#End Region

#End Region




End Class
End Namespace
