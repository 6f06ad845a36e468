' Loads a stylesheet XML document and hands it, with the root level "bubblegum", to one
' constructor per screen section, so each section can read its own styling. The class can also
' write edited values back. The parameterless constructor loads StyleSheet.xml from the database
' data path into the shared FullXML, and Save later writes FullXML back to that same path, so that
' constructor must run before Save. The file-path constructor builds the same sections from a
' separate document. The update routines find a node by joining a level path with a child name,
' strip the data-path and button-picture folders from the new text, and store that text in the
' node.
Imports System.Xml

Namespace PresentationModel.StyleSheet
Partial Public Class XMLStyleSheet

    ''' <summary>
    ''' Shared by all instances. Each call to the parameterless constructor replaces it, and Save
    ''' writes whichever document was set last. Until that constructor has run it is Nothing, so
    ''' Save would throw.
    ''' </summary>
    Public Shared Property FullXML As XmlDocument


    ''' <summary>
    ''' Common Buttons Storage
    ''' </summary>
    Public Property Common As cCommon

    Public Property DGV As cDGV

    ''' <summary>
    ''' Standard Cancel, Accept, More, More2 Buttons storage
    ''' </summary>
    Public Property StandardButtons As cStandardButtons

    ''' <summary>
    ''' Numpad object;
    ''' Holds numpad buttons, colors, and values
    ''' </summary>
    Public Property NumPad As cNumPad

    ''' <summary>
    ''' Price Check storage
    ''' </summary>
    Public Property PriceCheck As cPriceCheck

    ''' <summary>
    ''' Main View Storage
    ''' </summary>
    Public Property MainView As cMainView

    ''' <summary>
    ''' KeyBoard View Storage
    ''' </summary>
    Public Property KeyBoard As cKeyBoard

    Public Property ItemSelect As cItemsSelect

    Public Property ItemDetail As cItemsDetail

    Public Property CustomerDetails As cCustomerDetails

    Public Property CustomerSelect As cCustomerSelect

    Public Property SerialCode As cSerialCode

    Public Property YesOrNo As cYesOrNo

    Public Property FindTrans As cFindTrans

    Public Property ChangePassword As cChangePassword

    'HKConversion
    Public Property HKConversion As cHKConversion
    Public Property HKModify As cHKModify
    Public Property BPL As cBPL
    Public Property HKAddDept As pHKAddDept

    'three opt for hk conv
    Public Property ThreeOpt As cThreeOpt

    Public Property SelReturn As cSelReturn
    Public Property PaidOut As cPaidOut
    Public Property PrinterOutput As cPrinterOutput

    Public Property LayawayManage As cLayawayManage
    Public Property LayawayCreate As cLayawayCreate
    Public Property CashDrawerReport As cCashDrawerReport
    Public Property CashDrawerResults As cCashDrawerResults
    Public Property WorkOrderChoice As cWorkOrderChoice
    Public Property QuoteChoice As cQuoteChoice
    Public Property ShipTo As cShipTo
    Public Property Suspend As cSuspend
    Public Property Registration As cRegistration
    Public Property ROA As cROA
    Public Property OpenROA As cOpenROA
    Public Property AgeVerify As cAgeVerify
    'For Doctors CashDrawer
    Public Property cancelTenders As cCancelTenders
    'Enhanced Customer Edit Account Details
    Public Property CustomerAccountDetails As cCustomerAccountDetails
    Public Property WorkOrder As cWorkOrder
    Public Property WorkOrderInfo As cWorkOrderInfo
    Public Sub New()

        ' Root path passed unchanged to every section constructor, in both constructors.
        Dim Level As String = "bubblegum"
        FullXML = New XmlDocument
        Dim DataPath = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath
        ' When the file is missing, FullXML stays an empty document and every section property on
        ' a new instance remains Nothing, so callers must allow for absent sections.
        If IO.File.Exists(DataPath & "\StyleSheet.xml") Then
            FullXML.Load(DataPath & "\StyleSheet.xml")
            Common = New cCommon(FullXML, Level)
            DGV = New cDGV(FullXML, Level)
            StandardButtons = New cStandardButtons(FullXML, Level)
            NumPad = New cNumPad(FullXML, Level)
            PriceCheck = New cPriceCheck(FullXML, Level)
            MainView = New cMainView(FullXML, Level)
            KeyBoard = New cKeyBoard(FullXML, Level)
            ItemSelect = New cItemsSelect(FullXML, Level)
            ItemDetail = New cItemsDetail(FullXML, Level)
            CustomerDetails = New cCustomerDetails(FullXML, Level)
            CustomerSelect = New cCustomerSelect(FullXML, Level)
            SerialCode = New cSerialCode(FullXML, Level)
            YesOrNo = New cYesOrNo(FullXML, Level)
            FindTrans = New cFindTrans(FullXML, Level)
            ChangePassword = New cChangePassword(FullXML, Level)
            HKConversion = New cHKConversion(FullXML, Level)
            HKModify = New cHKModify(FullXML, Level)
            BPL = New cBPL(FullXML, Level)
            HKAddDept = New pHKAddDept(FullXML, Level)
            ThreeOpt = New cThreeOpt(FullXML, Level)
            SelReturn = New cSelReturn(FullXML, Level)
            PaidOut = New cPaidOut(FullXML, Level)
            PrinterOutput = New cPrinterOutput(FullXML, Level)


            LayawayManage = New cLayawayManage(FullXML, Level)
            LayawayCreate = New cLayawayCreate(FullXML, Level)
            CashDrawerReport = New cCashDrawerReport(FullXML, Level)
            CashDrawerResults = New cCashDrawerResults(FullXML, Level)
            WorkOrderChoice = New cWorkOrderChoice(FullXML, Level)
            QuoteChoice = New cQuoteChoice(FullXML, Level)
            ShipTo = New cShipTo(FullXML, Level)
            Suspend = New cSuspend(FullXML, Level)
            Registration = New cRegistration(FullXML, Level)
            ROA = New cROA(FullXML, Level)
            OpenROA = New cOpenROA(FullXML, Level)
            AgeVerify = New cAgeVerify(FullXML, Level)
            cancelTenders = New cCancelTenders(FullXML, Level)
            CustomerAccountDetails = New cCustomerAccountDetails(FullXML, Level)
            WorkOrder = New cWorkOrder(FullXML, Level)
            WorkOrderInfo = New cWorkOrderInfo(FullXML, Level)
            ChangeDue = New cChangeDue(FullXML, Level)
        End If
    End Sub

    ''' <summary>
    ''' Fills every section, as the parameterless constructor does. The document loaded here is
    ''' local, so Save does not write it.
    ''' </summary>
    Public Sub New(file As String)
        'from saved file
        If IO.File.Exists(file) Then
            ' Uses the same level and the same set of sections as the parameterless constructor.
            ' If the file does not exist, nothing is loaded and every section remains Nothing.
            Dim lvl = "bubblegum"
            Dim XML As New XmlDocument
            XML.Load(file)
            Common = New cCommon(XML, lvl)
            DGV = New cDGV(XML, lvl)
            StandardButtons = New cStandardButtons(XML, lvl)
            NumPad = New cNumPad(XML, lvl)
            PriceCheck = New cPriceCheck(XML, lvl)
            MainView = New cMainView(XML, lvl)
            KeyBoard = New cKeyBoard(XML, lvl)
            ItemSelect = New cItemsSelect(XML, lvl)
            ItemDetail = New cItemsDetail(XML, lvl)
            CustomerDetails = New cCustomerDetails(XML, lvl)
            CustomerSelect = New cCustomerSelect(XML, lvl)
            SerialCode = New cSerialCode(XML, lvl)
            YesOrNo = New cYesOrNo(XML, lvl)
            FindTrans = New cFindTrans(XML, lvl)
            ChangePassword = New cChangePassword(XML, lvl)
            HKConversion = New cHKConversion(XML, lvl)
            HKModify = New cHKModify(XML, lvl)
            BPL = New cBPL(XML, lvl)
            HKAddDept = New pHKAddDept(XML, lvl)
            ThreeOpt = New cThreeOpt(XML, lvl)
            SelReturn = New cSelReturn(XML, lvl)
            PaidOut = New cPaidOut(XML, lvl)
            PrinterOutput = New cPrinterOutput(XML, lvl)
            LayawayManage = New cLayawayManage(XML, lvl)
            LayawayCreate = New cLayawayCreate(XML, lvl)
            CashDrawerReport = New cCashDrawerReport(XML, lvl)
            CashDrawerResults = New cCashDrawerResults(XML, lvl)
            WorkOrderChoice = New cWorkOrderChoice(XML, lvl)
            QuoteChoice = New cQuoteChoice(XML, lvl)
            ShipTo = New cShipTo(XML, lvl)
            Suspend = New cSuspend(XML, lvl)
            Registration = New cRegistration(XML, lvl)
            ROA = New cROA(XML, lvl)
            OpenROA = New cOpenROA(XML, lvl)
            AgeVerify = New cAgeVerify(XML, lvl)
            cancelTenders = New cCancelTenders(XML, lvl)
            CustomerAccountDetails = New cCustomerAccountDetails(XML, lvl)
            WorkOrder = New cWorkOrder(XML, lvl)
            WorkOrderInfo = New cWorkOrderInfo(XML, lvl)
            ChangeDue = New cChangeDue(XML, lvl)
        End If
    End Sub


    ''' <summary>
    ''' Overwrites StyleSheet.xml in the current data path with FullXML. Edits reach the file only
    ''' if they were applied to FullXML itself rather than to another document.
    ''' </summary>
    Public Shared Sub Save()
        Dim DataPath = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath
        FullXML.Save(DataPath & "\StyleSheet.xml")
    End Sub



#Region " Update XMl "

    ''' <summary>
    ''' Update the button in the style sheet
    ''' </summary>
    ''' <param name="XML">XML Doc to be updated/changed</param>
    ''' <param name="Level">The main level [ex. bubblegum ]</param>
    ''' <param name="btn">The button object to be updated</param>
    Public Shared Sub UpdateButton(ByRef XML As XmlDocument, Level As String, ByVal btn As ButtonTemplate)
        ' Level is joined directly with each child name, so it must be the path of the button's
        ' own node. For example, "bubblegum/ok" targets "bubblegum/ok/background". Any child that
        ' is not found is silently skipped by UpdateChildXML.
        UpdateChildXML(XML, Level, "/background", btn.Background)
        UpdateChildXML(XML, Level, "/hover", btn.Hover)
        UpdateChildXML(XML, Level, "/click", btn.Click)
        UpdateChildXML(XML, Level, "/caption", btn.Caption)
        UpdateChildXML(XML, Level, "/image", btn.Image)
    End Sub


    ''' <summary>
    ''' Update a child XML item
    ''' </summary>
    ''' <param name="XML">XML Doc to be updated/changed</param>
    ''' <param name="Level">The main level [ex. bubblegum ]</param>
    ''' <param name="SubLevel">child level {ex. /button/background}</param>
    ''' <param name="newText">New path for the background</param>
    Public Shared Sub UpdateChildXML(ByRef XML As XmlDocument, Level As String, SubLevel As String, newText As String)
        Dim node1 As XmlNode
        ' The XPath is built by plain concatenation, so SubLevel must begin with "/". A path that
        ' matches nothing leaves the document unchanged without error, and only the first matching
        ' node is updated.
        node1 = XML.SelectSingleNode(Level + SubLevel)
        ' newText is received by value, so the stripping changes only this local copy. That
        ' stripped copy is what gets written, and the caller's string is left as it was.
        RemoveDataPath(newText)
        If Not node1 Is Nothing Then
            ' A node with no children gets a new text node. Otherwise the first child's text is
            ' overwritten, so if that child is an element, its content is replaced rather than the
            ' node's own text.
            If node1.ChildNodes.Count < 1 Then
                Dim s = XML.CreateTextNode(newText)
                node1.AppendChild(s)
            Else
                node1.ChildNodes(0).InnerText = newText
            End If
        End If
    End Sub


    ''' <summary>
    ''' Turns an absolute picture path into a short relative name so the stylesheet does not store
    ''' folders specific to one machine. The parameter is ByRef, so the caller's variable is
    ''' changed.
    ''' </summary>
    Public Shared Sub RemoveDataPath(ByRef path As String)
        ' In VB, Nothing compares equal to "", so both null and empty strings are left unchanged
        ' and the data path is not looked up.
        If path <> "" Then
            Dim DataPath = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath
            ' Replace is case-sensitive by default and removes every occurrence, not only a
            ' leading prefix. For example, with DataPath "C:\Data", the path
            ' "C:\Data\pictures\button\ok.png" becomes "\pictures\button\ok.png" after this line
            ' and "\ok.png" after the next.
            path = Replace(path, DataPath, "")
            path = Replace(path, "\pictures\button", "")
        End If


    End Sub
#End Region

End Class
End Namespace
