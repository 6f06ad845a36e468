' Reads the text and button settings for the printout, quote, registration, receive-on-account,
' return, serial-code, ship-to and suspend screens out of a style-sheet XmlDocument into classes
' nested in XMLStyleSheet. Each constructor takes the whole document and its parent's path,
' appends its own section name, and then reads one child element per property through a new
' XMLPharser's getString. Classes with buttons first read a directory value and pass it to every
' ButtonTemplate they build, so that read has to come first. The classes share no state; they only
' read the same document.
Imports Microsoft.PointOfService
Imports System.ServiceModel
Imports CAP.ServiceModel
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.Xml
Imports Microsoft.SqlServer.Management.Smo
Imports CAP.ServiceModel.Extensions
Imports WinSCP
Imports System.Security.Cryptography
Imports System.Text
Imports System.Security.Permissions
Imports System.IO
Imports CAP.ServiceModel.ServiceInterfaces
Imports System.Data.Common
Imports System.Data.SqlClient
Imports CAP.Shared
Imports System.Web

Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet
    Partial Public Class cPrinterOutput

        ''' <summary>
        ''' Fills each display string of the printout section from the matching child element, so
        ''' one constructor call covers the whole section. FullXML is passed ByRef but is only read
        ''' here. XMLLevel is passed ByVal, so extending it below does not change the caller's path.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            ' Every path below sits under this section. For example, a caller passing "Root" makes
            ' the store number read from "Root/PrinterOutput/StoreNum".
            XMLLevel = XMLLevel & "/PrinterOutput"

            ' One parser instance serves every lookup in this constructor. Each lookup rebuilds
            ' XMLLevelToUse from the fixed section path, so the reads do not depend on each
            ' other's order.
            Dim XML As New XMLPharser
            ' Each line builds the element path and stores getString's result in the property with
            ' the same name. The lines below differ only in the element they read, apart from the
            ' renamed ones noted.
            XMLLevelToUse = XMLLevel & "/StoreNum" : StoreNum = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/StationNum" : StationNum = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/DiscountPriceAt" : DiscountPriceAt = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ItemsSold" : ItemsSold = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SoldBy" : SoldBy = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SubTotal" : SubTotal = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Tax" : Tax = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Total" : Total = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ChangeDue" : ChangeDue = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/YouSaved" : YouSaved = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Signature" : Signature = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/PickList" : PickList = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Payment" : Payment = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LayawayBalance" : LayawayBalance = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TendersTypes" : TendersTypes = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SalesSummary" : SalesSummary = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/GrossSalesNonTaxed" : GrossSalesNonTaxed = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LessDollarDisc" : LessDollarDisc = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LessReturned" : LessReturned = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalNonTaxed" : TotalNonTaxed = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/GrossSalesTaxed" : GrossSalesTaxed = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalTaxed" : TotalTaxed = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalSales" : TotalSales = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SalesTaxCollected" : SalesTaxCollected = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalSalesTax" : TotalSalesTax = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalIncome" : TotalIncome = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SalesOnAccount" : SalesOnAccount = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/BalanceOnAccount" : BalanceOnAccount = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/PaidOut" : PaidOut = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ReceivedOnAccount" : ReceivedOnAccount = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ReceivedOnLayaway" : ReceivedOnLayaway = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LayawaysRedeemedOrCancelled" : LayawaysRedeemedOrCancelled = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/TotalInDrawer" : TotalInDrawer = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/WorkOrder" : WorkOrder = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Terms" : Terms = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Quote" : Quote = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SuspendedAs" : SuspendedAs = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/PreparedBy" : PreparedBy = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Receipt" : Receipt = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Invoice" : Invoice = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Num" : Num = XML.getString(FullXML, XMLLevelToUse)
            ' The element is named Date but is stored in sDate. Renaming either side breaks the
            ' link between them.
            XMLLevelToUse = XMLLevel & "/Date" : sDate = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Page" : Page = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Sold" : Sold = XML.getString(FullXML, XMLLevelToUse)
            ' The element To is stored in sTo, in the same way that Date is stored in sDate.
            XMLLevelToUse = XMLLevel & "/To" : sTo = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Ship" : Ship = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Qty" : Qty = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ItemNum" : ItemNum = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Description" : Description = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/UnitPrice" : UnitPrice = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Line" : Line = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ItemID" : ItemID = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LocBack" : LocBack = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LocFront" : LocFront = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Pulled" : Pulled = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/LayawaySummary" : LayawaySummary = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Amount" : Amount = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/WhichIs" : WhichIs = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Discount" : Discount = XML.getString(FullXML, XMLLevelToUse)
        End Sub
    End Class
    ''' <summary>
    ''' Holds the quote screen's title, its request-reference text and its Suspend, Print and Email
    ''' buttons. The button image directory is read from the same section.
    ''' </summary>
    Public Class cQuoteChoice
        Property Suspend As ButtonTemplate
        Property Print As ButtonTemplate
        Property Email As ButtonTemplate
        ''' <summary>
        ''' Private because it is only needed while the constructor builds the buttons. It is not
        ''' exposed afterwards.
        ''' </summary>
        Private Property Directory As String
        Property Title As String
        Property RequestRef As String

        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser
            ' The section element is QuoteChoice. For example, a parent path of "Root" gives
            ' "Root/QuoteChoice/Title".
            XMLLevel = XMLLevel & "/QuoteChoice"
            ' The segment is spelled lowercase "directory", unlike the capitalised siblings. This
            ' read must stay ahead of the three ButtonTemplate lines, or they would receive
            ' Nothing as their directory.
            XMLLevelToUse = XMLLevel & "/directory" : Directory = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Title" : Title = XML.getString(FullXML, XMLLevelToUse)
            ' Each button is built from its own subpath, such as QuoteChoice/Suspend, together
            ' with the shared directory. ButtonTemplate's constructor does the rest of the reading
            ' for that button.
            XMLLevelToUse = XMLLevel & "/Suspend" : Suspend = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/Print" : Print = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/Email" : Email = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            ' RequestRef is read after the buttons, but it does not depend on Directory. Its
            ' position in the sequence is therefore free.
            XMLLevelToUse = XMLLevel & "/RequestRef" : RequestRef = XML.getString(FullXML, XMLLevelToUse)
        End Sub
    End Class
    ''' <summary>
    ''' Holds the five registration screen strings. All five are read directly with no buttons, so
    ''' the order of the reads does not matter.
    ''' </summary>
    Public Class cRegistration
        Property Title As String
        Property UserName As String
        Property Password As String
        Property Key As String
        Property Station As String
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser
            ' Every path below sits under "/Registration". For example, "Root" becomes
            ' "Root/Registration/UserName".
            XMLLevel = XMLLevel & "/Registration"
            XMLLevelToUse = XMLLevel & "/Title" : Title = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/UserName" : UserName = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Password" : Password = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Key" : Key = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Station" : Station = XML.getString(FullXML, XMLLevelToUse)
        End Sub
    End Class
    ''' <summary>
    ''' Holds the receive-on-account screen strings and its single OpenInvoice button.
    ''' </summary>
    Public Class cROA
        Property Title As String
        Private Property Directory As String
        Property ARCode As String
        Property Balance As String
        Property Name As String
        Property PayAmount As String
        Property Reference As String
        Property OpenInvoice As ButtonTemplate
        ''' <summary>
        ''' Reads the six text values first, then the directory, then the button. The button is the
        ''' only read that depends on an earlier one.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser
            XMLLevel = XMLLevel & "/ROA"
            XMLLevelToUse = XMLLevel & "/Title" : Title = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/ARCode" : ARCode = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Balance" : Balance = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Name" : Name = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/PayAmount" : PayAmount = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Reference" : Reference = XML.getString(FullXML, XMLLevelToUse)
            ' Directory has to be read here, before OpenInvoice is created on the next line.
            ' Moving this line later would pass an empty directory to the button.
            XMLLevelToUse = XMLLevel & "/directory" : Directory = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/OpenInvoice" : OpenInvoice = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
        End Sub
    End Class
    ''' <summary>
    ''' Holds a title and six option strings for the return-selection screen. The element names
    ''' option through option5 are stored in op through op5.
    ''' </summary>
    Public Class cSelReturn
        Property Title As String
        Property op As String
        Property op1 As String
        Property op2 As String
        Property op3 As String
        Property op4 As String
        Property op5 As String
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser
            XMLLevel = XMLLevel & "/SelReturn"
            ' The unnumbered element "option" maps to op, and optionN maps to opN. For example,
            ' "Root" gives "Root/SelReturn/option3" for op3.
            XMLLevelToUse = XMLLevel & "/option" : op = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/option1" : op1 = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/option2" : op2 = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/option3" : op3 = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/option4" : op4 = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/option5" : op5 = XML.getString(FullXML, XMLLevelToUse)
            ' Title is read last, but nothing depends on it, so the order of these reads is free.
            XMLLevelToUse = XMLLevel & "/Title" : Title = XML.getString(FullXML, XMLLevelToUse)
        End Sub
    End Class
    ''' <summary>
    ''' Holds the serial-code screen's three buttons, its help-site value and three label strings.
    ''' The labels are kept in a nested Labels element.
    ''' </summary>
    Public Class cSerialCode
        Private Property Directory As String
        Property labelSerialCode As String
        Property labelNeeded As String
        Property labelCurrent As String
        Property HelpSite As String
        Property bReturn As ButtonTemplate
        Property Help As ButtonTemplate
        Property AutoSel As ButtonTemplate
        ''' <summary>
        ''' Reads in two phases: buttons and the help site come from the section itself, and the
        ''' labels come from a Labels child.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser
            XMLLevel = XMLLevel & "/SerialCode"
            ' The directory must be read before the three buttons below, which each receive it.
            XMLLevelToUse = XMLLevel & "/directory" : Directory = XML.getString(FullXML, XMLLevelToUse)
            ' The element Return is stored in bReturn.
            XMLLevelToUse = XMLLevel & "/Return" : bReturn = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/Help" : Help = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/AutoSel" : AutoSel = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/HelpSite" : HelpSite = XML.getString(FullXML, XMLLevelToUse)

            ' XMLLevel is extended a second time here, so only the reads after this line go
            ' through Labels. Moving the HelpSite read below this point would change its path.
            XMLLevel = XMLLevel & "/Labels"
            ' With a parent path of "Root", this read uses "Root/SerialCode/Labels/SerialCode".
            XMLLevelToUse = XMLLevel & "/SerialCode" : labelSerialCode = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Needed" : labelNeeded = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Current" : labelCurrent = XML.getString(FullXML, XMLLevelToUse)
        End Sub
    End Class
    ''' <summary>
    ''' Holds the ship-to screen's title, its save-address text and its Next and Prev buttons.
    ''' </summary>
    Public Class cShipTo
        Private Property Directory As String
        Property Title As String
        Property SaveAddress As String
        Property Nex As ButtonTemplate
        Property Prev As ButtonTemplate
        ''' <summary>
        ''' Reads the directory first so both buttons get it, then the two text values, then the
        ''' buttons.
        ''' </summary>
        Public Sub New(ByRef FullXML As XmlDocument, XMLLevel As String)
            Dim XMLLevelToUse As String
            Dim XML As New XMLPharser

            XMLLevel = XMLLevel & "/ShipTo"
            XMLLevelToUse = XMLLevel & "/directory" : Directory = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/Title" : Title = XML.getString(FullXML, XMLLevelToUse)
            XMLLevelToUse = XMLLevel & "/SaveAddress" : SaveAddress = XML.getString(FullXML, XMLLevelToUse)
            ' The element is named Next but is stored in Nex. Both Nex and Prev reuse the
            ' Directory read at the start of this constructor.
            XMLLevelToUse = XMLLevel & "/Next" : Nex = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
            XMLLevelToUse = XMLLevel & "/Prev" : Prev = New ButtonTemplate(FullXML, XMLLevelToUse, Directory)
        End Sub
    End Class
    Partial Public Class cSuspend
        ''' <summary>
        ''' Six strings for the suspend screen are declared here: title, reference, name, sales
        ''' code, date and total. No constructor in this part reads them.
        ''' </summary>
        Property Title As String
        Property Reference As String
        Property Name As String
        Property SalesCode As String
        Property oDate As String
        Property Total As String
    End Class


End Class
End Namespace
