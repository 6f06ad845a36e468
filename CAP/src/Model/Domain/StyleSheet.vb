' Builds one shared set of per-screen style objects from an XMLStyleSheet, giving each screen
' section the same common font and the database data path. getInstance creates the shared instance
' on first use from a default sheet, while ReLoad replaces it with one built from a supplied
' sheet. When the sheet has no Common section, the constructor assigns none of the properties, so
' every section property stays Nothing.
Imports System.Xml.Serialization
Imports CAP.DomainModel

Namespace Model.Domain

Partial Public Class StyleSheet

    ''' <summary>
    ''' Holds the instance that getInstance returns. ReLoad overwrites it.
    ''' </summary>
    Private Shared objSingleton As StyleSheet
    Public Property Main As cMain
    Public Property DGV As cDGV
    Public Property StandardButtons As cStandardButtons
    Public Property NumPad As cButtonNoImageNoCaption
    Public Property PriceCheck As cPriceCheck
    Public Property Mainview As cMainView
    Public Property ItemSelect As cItemSelect
    Public Property ItemDetail As cItemDetail
    Public Property CustomerDetails As cCustomerDetails
    Public Property CustomerSelect As cCustomerSelect
    Public Property Keyboard As cKeyboard
    Public Property SerialCode As cSertialCode
    Public Property YesOrNo As cYesOrNo
    Public Property FindTrans As cFindTrans
    Public Property ChangePassword As cChangePassword
    Public Property HKConversion As cHKConversion
    Public Property HKModify As cHKModify
    Public Property BPL As cBPL

    ''' <summary>
    ''' HKAddDept through WorkOrderInfo are filled the same way as the earlier sections: each gets
    ''' the whole sheet, the shared font and the data path.
    ''' </summary>
    Public Property HKAddDept As cHKAddDept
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
    Public Property CancelTenders As cCancelTenders
    Public Property CustomerAccountDetails As cCustomerAccountDetails
    Public Property WorkOrder As cWorkOrder
    Public Property WorkOrderInfo As cWorkOrderInfo

    ''' <summary>
    ''' Lock used only inside getInstance to serialise first creation. ReLoad assigns objSingleton
    ''' without taking it.
    ''' </summary>
    Private Shared classLocker As New Object

    ''' <summary>
    ''' Private, so instances come only from getInstance or ReLoad. A Nothing argument makes the
    ''' constructor fall back to a newly constructed XMLStyleSheet.
    ''' </summary>
    Private Sub New(Optional ByRef xmlSheet As CAP.PresentationModel.StyleSheet.XMLStyleSheet = Nothing)
        Dim value As CAP.PresentationModel.StyleSheet.XMLStyleSheet
        If (xmlSheet Is Nothing) Then value = New CAP.PresentationModel.StyleSheet.XMLStyleSheet Else value = xmlSheet
        ' Read once here and passed to every section constructor, so all sections resolve their
        ' files against the same path.
        Dim dataPath = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath()
        ' Every section assignment sits inside this check, so a sheet without Common leaves all
        ' sections Nothing rather than partly built.
        If (value.Common IsNot Nothing) Then

            ' Built once from the Common font settings and shared by every section below. The size
            ' is passed through CStr, so a size of 12 reaches the Font constructor as "12".
            Dim Font As New DomainModel.Font(value.Common.Font.FontType(), CStr(value.Common.Font.Size()), value.Common.Font.Color, value.Common.Font.Emphasis)

            Me.Main = New cMain(value, Font, dataPath)
            Me.DGV = New cDGV(value, Font, dataPath)
            Me.StandardButtons = New cStandardButtons(value, Font, dataPath)
            ' Unlike the other sections, NumPad gets only the sheet's NumPad.Button node. Its
            ' arguments are in a different order, with the data path before the font.
            Me.NumPad = New cButtonNoImageNoCaption(value.NumPad.Button, dataPath, Font)
            Me.PriceCheck = New cPriceCheck(value, Font, dataPath)

            Me.Mainview = New cMainView(value, Font, dataPath)
            Me.ItemSelect = New cItemSelect(value, Font, dataPath)
            Me.ItemDetail = New cItemDetail(value, Font, dataPath)


            Me.CustomerDetails = New cCustomerDetails(value, Font, dataPath)

            Me.Keyboard = New cKeyboard(value, Font, dataPath)
            Me.CustomerSelect = New cCustomerSelect(value, Font, dataPath)
            Me.SerialCode = New cSertialCode(value, Font, dataPath)

            Me.YesOrNo = New cYesOrNo(value, Font, dataPath)
            Me.FindTrans = New cFindTrans(value, Font, dataPath)
            Me.ChangePassword = New cChangePassword(value, Font, dataPath)
            Me.HKConversion = New cHKConversion(value, Font, dataPath)
            Me.HKModify = New cHKModify(value, Font, dataPath)
            Me.BPL = New cBPL(value, Font, dataPath)

            Me.HKAddDept = New cHKAddDept(value, Font, dataPath)
            Me.ThreeOpt = New cThreeOpt(value, Font, dataPath)
            Me.SelReturn = New cSelReturn(value, Font, dataPath)
            Me.PaidOut = New cPaidOut(value, Font, dataPath)
            Me.PrinterOutput = New cPrinterOutput(value, Font, dataPath)
            Me.LayawayManage = New cLayawayManage(value, Font, dataPath)
            Me.LayawayCreate = New cLayawayCreate(value, Font, dataPath)

            Me.CashDrawerReport = New cCashDrawerReport(value, Font, dataPath)
            Me.CashDrawerResults = New cCashDrawerResults(value, Font, dataPath)
            Me.WorkOrderChoice = New cWorkOrderChoice(value, Font, dataPath)
            Me.QuoteChoice = New cQuoteChoice(value, Font, dataPath)

            Me.ShipTo = New cShipTo(value, Font, dataPath)
            Me.Suspend = New cSuspend(value, Font, dataPath)
            Me.Registration = New cRegistration(value, Font, dataPath)
            Me.ROA = New cROA(value, Font, dataPath)
            Me.OpenROA = New cOpenROA(value, Font, dataPath)

            Me.AgeVerify = New cAgeVerify(value, Font, dataPath)
            Me.CancelTenders = New cCancelTenders(value, Font, dataPath)
            Me.CustomerAccountDetails = New cCustomerAccountDetails(value, Font, dataPath)

            Me.WorkOrder = New cWorkOrder(value, Font, dataPath)
            Me.WorkOrderInfo = New cWorkOrderInfo(value, Font, dataPath)

        End If
    End Sub

    Partial Public Class cMainView
        ''' <summary>
        ''' Groups the main view's button areas. Quick, link and special buttons share the
        ''' cQuickLinkBtn type, so they carry the same kind of style settings.
        ''' </summary>
        Public Property TopButtons As cTopButtons
        Public Property CashButtons As cCashButtons
        Public Property OperationButtons As cOperations
        Public Property QuickButtons As cQuickLinkBtn
        Public Property LinkButtons As cQuickLinkBtn
        Public Property SpecialButtons As cQuickLinkBtn
        Public Property TenderButtons As cTenderBtns
        Public Property HotKeyButtons As cHK
        Public Property ExceptionsButtons As cExceptions
        Public Property RemarksButtons As cRemarks
        Public Property Others As cOthers
    End Class

    ''' <summary>
    ''' Double-checked creation: the outer test skips the lock once the instance exists. The inner
    ''' test stops a second thread that passed the outer test from building another instance after
    ''' the first one finishes.
    ''' </summary>
    Public Shared Function getInstance() As StyleSheet
        If (objSingleton Is Nothing) Then
            SyncLock (classLocker)
                If (objSingleton Is Nothing) Then
                    ' Passed as Nothing, so the constructor builds from a default XMLStyleSheet.
                    Dim dbsettings As CAP.PresentationModel.StyleSheet.XMLStyleSheet = Nothing
                    objSingleton = New StyleSheet(dbsettings)
                End If
            End SyncLock
        End If
        ' Until ReLoad runs, this is always the same object.
        Return objSingleton
    End Function

    ''' <summary>
    ''' Builds a new instance and swaps it in. Later getInstance calls return the new styles, while
    ''' code already holding the old reference keeps the old sections. Passing Nothing rebuilds from
    ''' a default sheet.
    ''' </summary>
    Public Shared Sub ReLoad(ByRef xmlSheet As CAP.PresentationModel.StyleSheet.XMLStyleSheet)
        objSingleton = New StyleSheet(xmlSheet)
    End Sub

End Class

End Namespace
