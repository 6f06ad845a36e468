' Reads the text and button settings for the layaway create screen, the layaway manage screen and
' the main view from one XmlDocument. Each constructor adds its own element name to the
' slash-separated path string it is given and reads child values through XMLPharser.getString.
' Each class reads its "directory" value first and passes it to every ButtonTemplate,
' ImageTemplate and nested section it builds. Label text is read after "/Labels" (or "/labels") is
' added to the path, so the label elements sit one level deeper than the title and buttons.
Imports System.Xml

Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet
    ''' <summary>
    ''' Everything here is read under XMLLevel + "/LayawayCreate". For example, with XMLLevel
    ''' "/style", Title comes from "/style/LayawayCreate/Title" and TotalSale from
    ''' "/style/LayawayCreate/Labels/TotalSale".
    ''' </summary>
    Public Class cLayawayCreate
        ''' <summary>
        ''' Private because it is only used during construction, to give the create button its
        ''' directory.
        ''' </summary>
        Private Property Directory As String
        Public Property CreateLayaway As ButtonTemplate

        Public Property Title As String
        Public Property TotalSale As String
        Public Property LayawayFee As String
        Public Property Deposite As String
        Public Property MinPayment As String
        Public Property Payment As String
        Public Property Reference As String
        Public Property PullLayaway As String

        ''' <summary>
        ''' XMLLevel is passed ByVal, so the segments added below change only this local copy and
        ''' leave the caller's path as it was.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            Dim XMLLevelCurrent As String
            Dim gXMLPharser As New XMLPharser
            XMLLevel += "/LayawayCreate"
            XMLLevelCurrent = XMLLevel + "/directory"
            ' Must be read before CreateLayaway is built, because ButtonTemplate takes this value
            ' as an argument.
            Directory = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/CreateLayaway"
            CreateLayaway = New ButtonTemplate(FullXML, XMLLevelCurrent, Directory)


            ' Read before "/Labels" is added, so Title is a sibling of the Labels element, not a
            ' child of it.
            XMLLevelCurrent = XMLLevel + "/Title"
            Title = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            ' From here on, XMLLevel ends in "/Labels" for the rest of the constructor. Any value
            ' that is not a label must be read above this line.
            XMLLevel += "/Labels"
            XMLLevelCurrent = XMLLevel + "/TotalSale"
            TotalSale = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/LayawayFee"
            LayawayFee = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            ' The element name is the literal "Deposite", so the XML must use that same spelling.
            XMLLevelCurrent = XMLLevel + "/Deposite"
            Deposite = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/MinPayment"
            MinPayment = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/Payment"
            Payment = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/Reference"
            Reference = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/PullLayaway"
            PullLayaway = gXMLPharser.getString(FullXML, XMLLevelCurrent)
        End Sub

    End Class

    ''' <summary>
    ''' Works like cLayawayCreate but under "/LayawayManage". Its three buttons share one Directory
    ''' value, and its label properties take the element names without the "label" prefix.
    ''' </summary>
    Public Class cLayawayManage
        Private Property Directory As String
        Public Property Payment As ButtonTemplate
        Public Property CancelLayaway As ButtonTemplate
        Public Property Change As ButtonTemplate

        Public Property labelCustomer As String
        Public Property labelReference As String

        Public Property labelTotal As String
        Public Property labelAmountDue As String

        Public Property labelLayawayPayments As String
        Public Property labelLineItems As String
        Public Property Title As String
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            Dim XMLLevelCurrent As String
            Dim gXMLPharser As New XMLPharser

            XMLLevel += "/LayawayManage"
            XMLLevelCurrent = XMLLevel + "/directory"
            ' Read first because Payment, CancelLayaway and Change all need it.
            Directory = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/Payment"
            Payment = New ButtonTemplate(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/CancelLayaway"
            CancelLayaway = New ButtonTemplate(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/Change"
            Change = New ButtonTemplate(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/Title"
            Title = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            ' Changes the path to "<level>/LayawayManage/Labels" for all reads that follow.
            ' labelCustomer, for example, comes from ".../Labels/Customer".
            XMLLevel += "/Labels"
            XMLLevelCurrent = XMLLevel + "/Customer"
            labelCustomer = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/Reference"
            labelReference = gXMLPharser.getString(FullXML, XMLLevelCurrent)


            XMLLevelCurrent = XMLLevel + "/Total"
            labelTotal = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/AmountDue"
            labelAmountDue = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/LayawayPayments"
            labelLayawayPayments = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/LineItems"
            labelLineItems = gXMLPharser.getString(FullXML, XMLLevelCurrent)
        End Sub

    End Class

    Partial Public Class cMainView
        ''' <summary>
        ''' Each section property below holds an object built from its own child element of
        ''' "/mainview".
        ''' </summary>
        Public Property TopButtons As cMainView.cTopButton
        Private Property Directory As String

        Public Property CashButtons As cMainView.cCash
        Public Property CashBackButton As ButtonTemplate

        Public Property QuickButton As cMainView.cQuickOrLink
        Public Property TenderButtons As cMainView.cTender
        Public Property LinkButton As cMainView.cQuickOrLink
        Public Property SpecialButton As cMainView.cQuickOrLink
        Public Property HotKeyButtons As cMainView.cHotkeys
        Public Property ExceptionButtons As cMainView.cExceptions


        Public Property PreviewImage As ImageTemplate


        Public Property OperationsButtons As cMainView.cOperations
        Public Property RemarksButtons As cMainView.cRemarks
        Public Property Other As cMainView.cOther

        ''' <summary>
        ''' Adds "/mainview" to the path and then builds each section from the child element named
        ''' in lowercase. Every section gets the same Directory value read at the start.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String)
            Dim XMLLevelCurrent As String
            Dim gXMLPharser As New XMLPharser

            XMLLevel += "/mainview"

            XMLLevelCurrent = XMLLevel + "/directory"
            ' Read before any section is built, since every section constructor below takes it.
            Directory = gXMLPharser.getString(FullXML, XMLLevelCurrent)

            XMLLevelCurrent = XMLLevel + "/topbutton"
            TopButtons = New cMainView.cTopButton(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/cash"
            CashButtons = New cMainView.cCash(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/cashback"
            CashBackButton = New ButtonTemplate(FullXML, XMLLevelCurrent, Directory)


            XMLLevelCurrent = XMLLevel + "/quick"
            ' cQuickOrLink is also used for "/link" and "/special". Only the element path differs
            ' between the three.
            QuickButton = New cMainView.cQuickOrLink(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/tender"
            TenderButtons = New cMainView.cTender(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/link"
            LinkButton = New cMainView.cQuickOrLink(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/special"
            SpecialButton = New cMainView.cQuickOrLink(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/hotkeys"
            HotKeyButtons = New cMainView.cHotkeys(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/exception"
            ExceptionButtons = New cMainView.cExceptions(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/previewimage"
            ' The preview image is built with the same directory as the buttons.
            PreviewImage = New ImageTemplate(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/operations"
            OperationsButtons = New cMainView.cOperations(FullXML, XMLLevelCurrent, Directory)

            XMLLevelCurrent = XMLLevel + "/remarks"
            RemarksButtons = New cMainView.cRemarks(FullXML, XMLLevelCurrent, Directory)

            ' Gets the mainview path itself, not a child element, so the values cOther reads sit
            ' directly under "/mainview".
            Other = New cMainView.cOther(FullXML, XMLLevel, Directory)
        End Sub
        ''' <summary>
        ''' Holds the help site value and four label texts. It reads them from the path its caller
        ''' passes in, which for cMainView is the mainview path.
        ''' </summary>
        Public Class cOther
            Public Property Item As String
            Public Property Subtotal As String
            Public Property Tax As String
            Public Property Total As String
            Public Property HelpSite As String
            Public Sub New(ByRef FullXML As XmlDocument, ByVal XMLLevel As String, ByVal Directory As String)
                Dim XMLLevelCurrent As String
                Dim gXMLPharser As New XMLPharser

                ' Read before "/labels" is added, giving for example "/style/mainview/HelpSite".
                XMLLevelCurrent = XMLLevel + "/HelpSite"
                HelpSite = gXMLPharser.getString(FullXML, XMLLevelCurrent)


                ' Lowercase "labels" here, unlike the "Labels" segment the layaway classes use.
                ' Item then comes from ".../mainview/labels/Item".
                XMLLevel += "/labels"
                XMLLevelCurrent = XMLLevel + "/Item"
                Item = gXMLPharser.getString(FullXML, XMLLevelCurrent)

                XMLLevelCurrent = XMLLevel + "/Subtotal"
                Subtotal = gXMLPharser.getString(FullXML, XMLLevelCurrent)

                XMLLevelCurrent = XMLLevel + "/Tax"
                Tax = gXMLPharser.getString(FullXML, XMLLevelCurrent)

                XMLLevelCurrent = XMLLevel + "/Total"
                Total = gXMLPharser.getString(FullXML, XMLLevelCurrent)
            End Sub
        End Class
        Partial Public Class cRemarks
            ''' <summary>
            ''' Nine numbered remark buttons plus Accept, Cancel, Change and Help, each held as a
            ''' ButtonTemplate.
            ''' </summary>
            Public Property Remark1 As ButtonTemplate
            Public Property Remark2 As ButtonTemplate
            Public Property Remark3 As ButtonTemplate
            Public Property Remark4 As ButtonTemplate
            Public Property Remark5 As ButtonTemplate
            Public Property Remark6 As ButtonTemplate
            Public Property Remark7 As ButtonTemplate
            Public Property Remark8 As ButtonTemplate
            Public Property Remark9 As ButtonTemplate
            Public Property Accept As ButtonTemplate
            Public Property Cancel As ButtonTemplate
            Public Property Change As ButtonTemplate
            Public Property Help As ButtonTemplate
        End Class

    End Class
End Class
End Namespace
