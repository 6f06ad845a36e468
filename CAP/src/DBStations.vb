' Holds one station's settings row from the "Stations" table as typed properties and shares one
' lazily loaded copy across the program. getDBStation is the usual entry point: on first use,
' under a lock, it calls the parameterless Load. That Load builds a condition matching the Station
' column to the station number from DatabaseSettings and passes it to the list-based Load. The
' list-based Load creates an empty instance and hands it, with the table name, to DBTable.Load.
' Initalize is public and copies every column from an OleDb reader into the matching property;
' nothing in this class calls it.
Imports CAP.Configuration

Public Class DBStations
Inherits DBTable


#Region "Database related objects"
    ''' <summary>
    ''' Table name handed to DBTable.Load by the list-based Load; changing it points every load at a
    ''' different table.
    ''' </summary>
    Const DBName As String = "Stations"
    ''' <summary>
    ''' Cached shared instance, Nothing until getDBStation first fills it. Nothing in this class
    ''' clears or reloads it, so changes made to the row after the first load are not seen through
    ''' getDBStation.
    ''' </summary>
    Private Shared Property pStation As DBStations
#End Region

#Region "Database Related fields"

    ''' <summary>
    ''' Every property below is read in Initalize from a column with exactly the same name, in the
    ''' same order. The property's type (Char, String, Integer or Decimal) decides which Read
    ''' overload handles the column, so changing a type here changes how that column is converted.
    ''' </summary>
    Public Property ProgramVersion() As String

    Public Property DataPath() As String

    Public Property PrintEmail() As Char

    Public Property SCode() As String

    Public Property CustDisp() As Char

    Public Property CustDispPort() As String

    Public Property DispType() As Integer

    Public Property DrawerKey1() As Char

    Public Property DrawerKey2() As Char

    Public Property Drawer1() As Char

    Public Property Drawer2() As Char

    Public Property DrawerOnPtr1() As Char

    Public Property DrawerOnPtr2() As Char

    Public Property DrawerPrinter1() As Integer

    Public Property DrawerPrinter2() As Integer

    Public Property DrawerPort1() As String

    Public Property DrawerPort2() As String

    Public Property DrawerSCode1() As String

    Public Property DrawerSCode2() As String

    Public Property MandatorySCode() As Char

    Public Property ClearSCode() As Char

    Public Property HandEntryInvoice() As Char

    Public Property WarnIfNotInStock() As Char

    Public Property PauseForChangeDue() As Char

    Public Property ScreenBlank() As Integer

    Public Property NightTime() As Integer

    Public Property NightEndTime() As Integer

    Public Property HUB() As Char

    Public Property ComBaud1() As String

    Public Property ComBaud2() As String

    Public Property ComBaud3() As String

    Public Property ComBaud4() As String

    Public Property ModemPort() As String

    Public Property ScalePort() As String

    Public Property PrintPOSCash() As Integer

    Public Property PrintPOSCharge() As Integer

    Public Property PrintPOSCopy() As Integer

    Public Property PrintLists() As Integer

    Public Property PrintReports() As Integer

    Public Property PrintTags() As Integer

    Public Property TagPrinterType() As Char

    Public Property PrintLocLabels() As Integer

    Public Property PrintCOD() As Integer

    Public Property PrintQuote() As Integer

    Public Property PrintPO() As Integer

    Public Property PrintMLabels() As Integer

    Public Property PrintEnvelopes() As Integer

    Public Property PrintWrite() As Integer

    Public Property PrintStatements() As Integer

    ''' <summary>
    ''' MinimumBalance is the only Decimal property in the class.
    ''' </summary>
    Public Property MinimumBalance() As Decimal

    Public Property HistMonths() As String

    Public Property HistOSales() As Char

    Public Property HistPref() As Char

    Public Property EditorWidth() As String

    Public Property InvOptAdd() As Char

    Public Property InvOptPhone() As Char

    Public Property InvOptSCode() As Char

    Public Property InvOptItemSL() As Char

    Public Property InvOptMStyle() As Char

    Public Property InvOpt2nd() As Char

    Public Property InvOptSDesc() As Char

    Public Property InvOptKit() As Char

    Public Property InvOptStore() As Char

    Public Property InvOptSta() As Char

    Public Property InvOptInvoice() As Char

    Public Property InvOptNotes() As Char

    Public Property InvOptCPhone() As Char

    Public Property InvOptLName() As Char

    Public Property InvOptFName() As Char

    Public Property InvOptBus() As Char

    Public Property InvOptAddr() As Char

    Public Property InvOptARCode() As Char

    Public Property AttrComp() As Integer

    Public Property AttrAdd() As Integer

    Public Property AttrPhone() As Integer

    Public Property AttrChange() As Integer

    Public Property PhoneOnMLabels() As Char

    Public Property PrintInvoice() As Char

    Public Property Bar() As Char

    Public Property HideCost() As Char

    Public Property CurrentDate() As String

    Public Property ChangeableDateLastEd() As String

    Public Property JumpDirectPOS() As Char

    Public Property JumpName() As Char

    Public Property ListSetRange() As Char

    Public Property ListPrinter() As Char

    Public Property BottomMargin() As String

    Public Property RememberARCode() As String

    Public Property RememberAPCode() As String

    Public Property RememberSL() As String

    Public Property ReportDateLastEdited() As String

    Public Property ReportDateFrom() As String

    Public Property ReportDateTo() As String

    Public Property ReportPrinter() As Char

    Public Property AttentionNoise() As Char

    Public Property InvOptWebAddress() As Char

    Public Property NotFoundItemNoise() As Char

    Public Property MoneyNoise() As Char

    Public Property BadKeyNoise() As Char

    Public Property Security() As Integer

    Public Property SafeBack() As Char

    Public Property SafeBackTime() As Char

    Public Property TagBarCodeSquish() As Char

    Public Property MatchCase() As Char

    Public Property MinimumDays() As String

    Public Property OnTheFly() As Char

    Public Property ModemInit() As String

    Public Property FixedPricing() As Char

    Public Property HidePrices() As Char

    Public Property HeightM() As Integer

    Public Property HeightS() As Integer

    Public Property JumpToOpenDept() As Char

    ''' <summary>
    ''' The column string in Initalize uses this same spelling, so renaming the property must leave
    ''' the column name unchanged or the read will look up a different column.
    ''' </summary>
    Public Property DawerTicks() As Integer

    Public Property HideDefault() As Char

    Public Property InvOptQtySum() As Char

    Public Property MachineID() As Char

    Public Property PrintEDC() As Integer

    Public Property EDCPause() As Char

    Public Property Spare1() As String

    ''' <summary>
    ''' Key column. The parameterless Load selects the row whose Station equals the station number
    ''' from DatabaseSettings.
    ''' </summary>
    Public Property Station() As Integer

#End Region

#Region "Business logic"

    ''' <summary>
    ''' Private, so only the shared Load methods in this class can create instances. Outside code
    ''' must go through getDBStation or Load.
    ''' </summary>
    Private Sub New()

    End Sub

    ''' <summary>
    ''' Fills every property from the current row of pReader by column name, one Read call per
    ''' property. The reader must already be positioned on a row that has all these columns. A new
    ''' column needs both a property above and a Read line here.
    ''' </summary>
    Public Sub Initalize(pReader As OleDb.OleDbDataReader)

        Read(ProgramVersion, pReader, "ProgramVersion")
        Read(DataPath, pReader, "DataPath")
        Read(PrintEmail, pReader, "PrintEmail")
        Read(SCode, pReader, "SCode")
        Read(CustDisp, pReader, "CustDisp")
        Read(CustDispPort, pReader, "CustDispPort")
        Read(DispType, pReader, "DispType")
        Read(DrawerKey1, pReader, "DrawerKey1")
        Read(DrawerKey2, pReader, "DrawerKey2")
        Read(Drawer1, pReader, "Drawer1")
        Read(Drawer2, pReader, "Drawer2")
        Read(DrawerOnPtr1, pReader, "DrawerOnPtr1")
        Read(DrawerOnPtr2, pReader, "DrawerOnPtr2")
        Read(DrawerPrinter1, pReader, "DrawerPrinter1")
        Read(DrawerPrinter2, pReader, "DrawerPrinter2")
        Read(DrawerPort1, pReader, "DrawerPort1")
        Read(DrawerPort2, pReader, "DrawerPort2")
        Read(DrawerSCode1, pReader, "DrawerSCode1")
        Read(DrawerSCode2, pReader, "DrawerSCode2")
        Read(MandatorySCode, pReader, "MandatorySCode")
        Read(ClearSCode, pReader, "ClearSCode")
        Read(HandEntryInvoice, pReader, "HandEntryInvoice")
        Read(WarnIfNotInStock, pReader, "WarnIfNotInStock")
        Read(PauseForChangeDue, pReader, "PauseForChangeDue")
        Read(ScreenBlank, pReader, "ScreenBlank")
        Read(NightTime, pReader, "NightTime")
        Read(NightEndTime, pReader, "NightEndTime")
        Read(HUB, pReader, "HUB")
        Read(ComBaud1, pReader, "ComBaud1")
        Read(ComBaud2, pReader, "ComBaud2")
        Read(ComBaud3, pReader, "ComBaud3")
        Read(ComBaud4, pReader, "ComBaud4")
        Read(ModemPort, pReader, "ModemPort")
        Read(ScalePort, pReader, "ScalePort")
        Read(PrintPOSCash, pReader, "PrintPOSCash")
        Read(PrintPOSCharge, pReader, "PrintPOSCharge")
        Read(PrintPOSCopy, pReader, "PrintPOSCopy")
        Read(PrintLists, pReader, "PrintLists")
        Read(PrintReports, pReader, "PrintReports")
        Read(PrintTags, pReader, "PrintTags")
        Read(TagPrinterType, pReader, "TagPrinterType")
        Read(PrintLocLabels, pReader, "PrintLocLabels")
        Read(PrintCOD, pReader, "PrintCOD")
        Read(PrintQuote, pReader, "PrintQuote")
        Read(PrintPO, pReader, "PrintPO")
        Read(PrintMLabels, pReader, "PrintMLabels")
        Read(PrintEnvelopes, pReader, "PrintEnvelopes")
        Read(PrintWrite, pReader, "PrintWrite")
        Read(PrintStatements, pReader, "PrintStatements")
        Read(MinimumBalance, pReader, "MinimumBalance")
        Read(HistMonths, pReader, "HistMonths")
        Read(HistOSales, pReader, "HistOSales")
        Read(HistPref, pReader, "HistPref")
        Read(EditorWidth, pReader, "EditorWidth")
        Read(InvOptAdd, pReader, "InvOptAdd")
        Read(InvOptPhone, pReader, "InvOptPhone")
        Read(InvOptSCode, pReader, "InvOptSCode")
        Read(InvOptItemSL, pReader, "InvOptItemSL")
        Read(InvOptMStyle, pReader, "InvOptMStyle")
        Read(InvOpt2nd, pReader, "InvOpt2nd")
        Read(InvOptSDesc, pReader, "InvOptSDesc")
        Read(InvOptKit, pReader, "InvOptKit")
        Read(InvOptStore, pReader, "InvOptStore")
        Read(InvOptSta, pReader, "InvOptSta")
        Read(InvOptInvoice, pReader, "InvOptInvoice")
        Read(InvOptNotes, pReader, "InvOptNotes")
        Read(InvOptCPhone, pReader, "InvOptCPhone")
        Read(InvOptLName, pReader, "InvOptLName")
        Read(InvOptFName, pReader, "InvOptFName")
        Read(InvOptBus, pReader, "InvOptBus")
        Read(InvOptAddr, pReader, "InvOptAddr")
        Read(InvOptARCode, pReader, "InvOptARCode")
        Read(AttrComp, pReader, "AttrComp")
        Read(AttrAdd, pReader, "AttrAdd")
        Read(AttrPhone, pReader, "AttrPhone")
        Read(AttrChange, pReader, "AttrChange")
        Read(PhoneOnMLabels, pReader, "PhoneOnMLabels")
        Read(PrintInvoice, pReader, "PrintInvoice")
        Read(Bar, pReader, "Bar")
        Read(HideCost, pReader, "HideCost")
        Read(CurrentDate, pReader, "CurrentDate")
        Read(ChangeableDateLastEd, pReader, "ChangeableDateLastEd")
        Read(JumpDirectPOS, pReader, "JumpDirectPOS")
        Read(JumpName, pReader, "JumpName")
        Read(ListSetRange, pReader, "ListSetRange")
        Read(ListPrinter, pReader, "ListPrinter")
        Read(BottomMargin, pReader, "BottomMargin")
        Read(RememberARCode, pReader, "RememberARCode")
        Read(RememberAPCode, pReader, "RememberAPCode")
        Read(RememberSL, pReader, "RememberSL")
        Read(ReportDateLastEdited, pReader, "ReportDateLastEdited")
        Read(ReportDateFrom, pReader, "ReportDateFrom")
        Read(ReportDateTo, pReader, "ReportDateTo")
        Read(ReportPrinter, pReader, "ReportPrinter")
        Read(AttentionNoise, pReader, "AttentionNoise")
        Read(InvOptWebAddress, pReader, "InvOptWebAddress")
        Read(NotFoundItemNoise, pReader, "NotFoundItemNoise")
        Read(MoneyNoise, pReader, "MoneyNoise")
        Read(BadKeyNoise, pReader, "BadKeyNoise")
        Read(Security, pReader, "Security")
        Read(SafeBack, pReader, "SafeBack")
        Read(SafeBackTime, pReader, "SafeBackTime")
        Read(TagBarCodeSquish, pReader, "TagBarCodeSquish")
        Read(MatchCase, pReader, "MatchCase")
        Read(MinimumDays, pReader, "MinimumDays")
        Read(OnTheFly, pReader, "OnTheFly")
        Read(ModemInit, pReader, "ModemInit")
        Read(FixedPricing, pReader, "FixedPricing")
        Read(HidePrices, pReader, "HidePrices")
        Read(HeightM, pReader, "HeightM")
        Read(HeightS, pReader, "HeightS")
        Read(JumpToOpenDept, pReader, "JumpToOpenDept")
        Read(DawerTicks, pReader, "DawerTicks")
        Read(HideDefault, pReader, "HideDefault")
        Read(InvOptQtySum, pReader, "InvOptQtySum")
        Read(MachineID, pReader, "MachineID")
        Read(PrintEDC, pReader, "PrintEDC")
        Read(EDCPause, pReader, "EDCPause")
        Read(Spare1, pReader, "Spare1")
        ' Station is read last, like every other column, with no special handling.
        Read(Station, pReader, "Station")
    End Sub

    ''' <summary>
    ''' Shared lock object used only around the first load in getDBStation. Later calls find the
    ''' cache filled and never take the lock.
    ''' </summary>
    Private Shared classLocker As New Object

    ''' <summary>
    ''' Double-checked lazy load: the outer check skips the lock once the cache is filled, and the
    ''' inner check runs after the lock is held. If Load returns Nothing, the cache stays empty and
    ''' the next call tries to load again.
    ''' </summary>
    Public Shared Function getDBStation() As DBStations             'Get 1 static dbstation object
        If DBStations.pStation Is Nothing Then                      'If it has not yet been filled
            SyncLock classLocker                                    'Lock the current thread, no other thread can run this until this thread is finished
                ' A second thread may have been waiting on the lock while the first one loaded.
                ' Without this re-check, it would call Load again and replace the shared instance
                ' that earlier callers already hold.
                If DBStations.pStation Is Nothing Then              'Check if we are not already loaded now that we lock, if so we would be asking for a lock immediately even if we had it
                    DBStations.pStation = Load()                    'Load the dbstation object once
                End If
            End SyncLock                                            'End lock
        End If
        ' Reads the cache outside the lock. This is the same instance for every caller once it is
        ' set, so all callers share and see changes to one object.
        Return DBStations.pStation                                  'Return the item
    End Function

    ''' <summary>
    ''' Shadows hides the base class's Load of the same name, so DBStations.Load returns a
    ''' DBStations instead of the base result.
    ''' </summary>
    Public Shared Shadows Function Load() As DBStations            'Load a dbstation object from the database
        ' CStr turns the configured station number into text for the condition. For example,
        ' station 3 gives the condition ("Station", "=", "3", "Where"), so only that station's row
        ' is selected.
        Dim pCondition As New DBCondition("Station", "=", CStr(DatabaseSettings.GetDatabaseSetting().Station), "Where")
        ' A one-element list, because the overload below and DBTable.Load accept a list of
        ' conditions.
        Dim pList As New List(Of DBCondition)
        pList.Add(pCondition)
        Return Load(pList)
    End Function

    ''' <summary>
    ''' Lets a caller load with arbitrary conditions instead of the configured station. The result
    ''' is not cached, so it is separate from the instance getDBStation returns.
    ''' </summary>
    Public Shared Shadows Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBStations   'Load a dbstation object from the database with a list of conditions
        ' A fresh empty instance is passed to DBTable.Load together with the table name, which is
        ' why the private constructor is called here.
        Dim pTable As New DBStations
        ' CType converts the base result back to DBStations. A Nothing result passes through as
        ' Nothing, and an object of another type raises InvalidCastException.
        Return CType(DBTable.Load(lstDBCondition, pTable, DBName), DBStations)
    End Function

#End Region

End Class
