' Loads per-station point-of-sale configuration once and exposes it as read-only groups of
' settings under one shared StationSettings object. getInstance creates that object on first use,
' and its constructor builds each nested section in turn. Each section's constructor reads its
' values from the station INI returned by INI.getInstanceStation. cPrinter also reads the station
' database record from DBStations.getDBStation. Values are captured at construction, so later
' changes to the INI file or the station record are not seen until a new section or a new
' StationSettings is built.
Imports POSClass.DBStations
Imports POSClass.DBTemplate

Namespace Configuration
    Public Class StationSettings

        ''' <summary>
        ''' Holds the shared instance; it stays Nothing until getInstance first succeeds in building
        ''' one.
        ''' </summary>
        Private Shared pStationSettings As StationSettings


        ''' <summary>
        ''' Uses double-checked locking. The outer test skips the lock on every call once the
        ''' instance exists, and the inner test keeps two threads that both saw Nothing from each
        ''' building an instance. Construction runs inside the lock, so the first caller pays for
        ''' every INI and station-record read, and concurrent first callers wait for it.
        ''' </summary>
        Public Shared Function getInstance() As StationSettings
            If pStationSettings Is Nothing Then
                SyncLock classLocker
                    If pStationSettings Is Nothing Then
                        pStationSettings = New StationSettings()
                    End If
                End SyncLock
            End If
            Return pStationSettings

        End Function

        ''' <summary>
        ''' This is the lock object for getInstance. It is declared after the method, but it is a
        ''' Shared field initializer, which runs before any shared member is used, so it is never
        ''' Nothing when getInstance locks on it.
        ''' </summary>
        Private Shared classLocker As New Object()

        ''' <summary>
        ''' Builds all ten sections in order, and each section reads its source inside its own
        ''' constructor. An exception from any of them, for example from INI.getInstanceStation or
        ''' DBStations.getDBStation, propagates out of here. When that happens through getInstance,
        ''' pStationSettings is never assigned, so the next call tries again. The constructor is
        ''' public, so code that calls New directly gets its own separate snapshot instead of the
        ''' shared one.
        ''' </summary>
        Public Sub New()
            Printer = New cPrinter()
            StartScreen = New cStartScreen()
            POSDetail = New cPOSDetail()
            Securitymessage = New cSecurityMessage()
            OrderEntry = New cOrderEntry()
            Display = New cDisplay()
            Advertisment = New cAdvertisement()
            Inventory = New cInventory()
            Startup = New cStartup()
            Misc = New cMisc()
        End Sub


        ''' <summary>
        ''' These are read/write auto properties. Code can replace a whole section at runtime, for
        ''' instance assigning a freshly built cPrinter to pick up changed printer options. Everyone
        ''' holding the shared instance then sees the replacement.
        ''' </summary>
        Public Property Printer As cPrinter
        Public Property StartScreen As cStartScreen
        Public Property POSDetail As cPOSDetail
        Public Property Securitymessage As cSecurityMessage
        Public Property OrderEntry As cOrderEntry
        Public Property Display As cDisplay
        Public Property Advertisment As cAdvertisement
        Public Property Inventory As cInventory
        Public Property Startup As cStartup
        Public Property Misc As cMisc


        ''' <summary>
        ''' Holds receipt and invoice printing options. Two text values come from the PRINTER
        ''' section of the station INI. The flags come from the station database record, where each
        ''' column is tested against a single letter.
        ''' </summary>
        Public Class cPrinter

            Public ReadOnly Property Ping As String
                Get
                    Return pPing
                End Get
            End Property
            Public ReadOnly Property OnAccountReceived As String
                Get
                    Return pOnAccountReceived
                End Get
            End Property
            Public ReadOnly Property PrintCompanyName As Boolean
                Get
                    Return pPrintCompanyName
                End Get
            End Property
            Public ReadOnly Property PrintCompanyAddress As Boolean
                Get
                    Return pPrintCompanyAddress
                End Get
            End Property
            Public ReadOnly Property PrintCompanyPhoneNum As Boolean
                Get
                    Return pPrintCompanyPhoneNum
                End Get
            End Property
            Public ReadOnly Property PrintCompanyWebSite As Boolean
                Get
                    Return pPrintCompanyWebSite
                End Get
            End Property
            Public ReadOnly Property PrintCompanyEmail As Boolean
                Get
                    Return pPrintCompanyEmail
                End Get
            End Property


            Public ReadOnly Property PrintSalesCode As Boolean
                Get
                    Return pPrintSalesCode
                End Get
            End Property
            ''' <summary>
            ''' The source column is InvOptItemSL, which is tested against "I" rather than "N"; the
            ''' constructor below shows the rule.
            ''' </summary>
            Public ReadOnly Property PrintSLorItemID As Boolean
                Get
                    Return pPrintSLorItemID
                End Get
            End Property
            ''' <summary>
            ''' Holds the raw style code from InvOptMStyle with no interpretation. Callers decide
            ''' what each code means.
            ''' </summary>
            Public ReadOnly Property DiscountMessage As Char
                Get
                    Return pDiscountMessage
                End Get
            End Property
            Public ReadOnly Property MoreThenOneLinePerItem As Boolean
                Get
                    Return pMoreThenOneLinePerItem
                End Get
            End Property
            Public ReadOnly Property PrintSubDesc As Boolean
                Get
                    Return pPrintSubDesc
                End Get
            End Property
            Public ReadOnly Property PrintKitContent As Boolean
                Get
                    Return pPrintKitContent
                End Get
            End Property
            Public ReadOnly Property PrintStationNum As Boolean
                Get
                    Return pPrintStationNum
                End Get
            End Property
            Public ReadOnly Property PrintStoreNum As Boolean
                Get
                    Return pPrintStoreNum
                End Get
            End Property
            Public ReadOnly Property PrintInvoiceNum As Boolean
                Get
                    Return pPrintInvoiceNum
                End Get
            End Property
            Public ReadOnly Property ExtendedNotes As Boolean
                Get
                    Return pExtendedNotes
                End Get
            End Property
            Public ReadOnly Property ShipToARCode As Boolean
                Get
                    Return pShipToARCode
                End Get
            End Property
            Public ReadOnly Property ShipToPhone As Boolean
                Get
                    Return pShipToPhone
                End Get
            End Property
            Public ReadOnly Property ShipToLastName As Boolean
                Get
                    Return pShipToLastName
                End Get
            End Property
            Public ReadOnly Property ShipToFirstName As Boolean
                Get
                    Return pShipToFirstName
                End Get
            End Property
            Public ReadOnly Property ShipToBusiness As Boolean
                Get
                    Return pShipToBusiness
                End Get
            End Property
            Public ReadOnly Property ShipToAddress As Boolean
                Get
                    Return pShipToAddress
                End Get
            End Property

            ''' <summary>
            ''' These are backing fields, assigned only in the constructor. The getters return them
            ''' unchanged, so the values never change after construction.
            ''' </summary>
            Private pPing, pOnAccountReceived As String
            Private pPrintCompanyName, pPrintCompanyAddress, pPrintCompanyPhoneNum, pPrintCompanyWebSite, pPrintCompanyEmail As Boolean
            Private pPrintSalesCode, pPrintSLorItemID, pPrintInvoiceNum As Boolean
            Private pDiscountMessage As Char
            Private pMoreThenOneLinePerItem, pPrintSubDesc, pPrintKitContent, pPrintStationNum, pPrintStoreNum As Boolean
            Private pExtendedNotes, pShipToARCode, pShipToPhone, pShipToLastName, pShipToFirstName, pShipToBusiness, pShipToAddress As Boolean

            ''' <summary>
            ''' Both sources are fetched once at the start, and every field is then filled from
            ''' them. Each field depends on exactly one source value, so the order of the checks
            ''' below does not matter.
            ''' </summary>
            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                Dim oDBStation As DBStations = DBStations.getDBStation

                ' Both values are kept as raw text. The section and key strings are passed exactly
                ' as written, including the space in "OnAccount Received", so changing either
                ' string changes which INI entry is read.
                pPing = oSettings.getvalue("PRINTER", "Ping", "")
                pOnAccountReceived = oSettings.getvalue("PRINTER", "OnAccount Received", "")

                ' Station-record flags default to on. Only a value equal to "N" turns a flag off,
                ' so "Y", an empty value or any other letter gives True. Company-name printing is
                ' driven by the MachineID column, not by an InvOpt column.
                If oDBStation.MachineID = "N" Then
                    pPrintCompanyName = False
                Else
                    pPrintCompanyName = True
                End If
                If oDBStation.InvOptAdd = "N" Then
                    pPrintCompanyAddress = False
                Else
                    pPrintCompanyAddress = True
                End If
                If oDBStation.InvOptPhone = "N" Then
                    pPrintCompanyPhoneNum = False
                Else
                    pPrintCompanyPhoneNum = True
                End If
                If oDBStation.InvOptWebAddress = "N" Then
                    pPrintCompanyWebSite = False
                Else
                    pPrintCompanyWebSite = True
                End If
                ' Email printing reads the PrintEmail column and follows the same rule: "N" means
                ' off and anything else means on.
                If oDBStation.PrintEmail = "N" Then
                    pPrintCompanyEmail = False
                Else
                    pPrintCompanyEmail = True
                End If

                If oDBStation.InvOptSCode = "N" Then
                    pPrintSalesCode = False
                Else
                    pPrintSalesCode = True
                End If
                ' This test differs from the others because it compares against "I". For example,
                ' InvOptItemSL = "I" gives PrintSLorItemID = False, while "S" or even "N" gives
                ' True.
                If oDBStation.InvOptItemSL = "I" Then
                    pPrintSLorItemID = False
                Else
                    pPrintSLorItemID = True
                End If
                ' Copied straight into a Char field with no check, unlike the Boolean flags around
                ' it.
                pDiscountMessage = oDBStation.InvOptMStyle
                If oDBStation.InvOpt2nd = "N" Then
                    pMoreThenOneLinePerItem = False
                Else
                    pMoreThenOneLinePerItem = True
                End If
                If oDBStation.InvOptSDesc = "N" Then
                    pPrintSubDesc = False
                Else
                    pPrintSubDesc = True
                End If

                If oDBStation.InvOptKit = "N" Then
                    pPrintKitContent = False
                Else
                    pPrintKitContent = True
                End If
                If oDBStation.InvOptSta = "N" Then
                    pPrintStationNum = False
                Else
                    pPrintStationNum = True
                End If
                If oDBStation.InvOptStore = "N" Then
                    pPrintStoreNum = False
                Else
                    pPrintStoreNum = True
                End If
                If oDBStation.InvOptNotes = "N" Then
                    pExtendedNotes = False
                Else
                    pExtendedNotes = True
                End If
                If oDBStation.InvOptARCode = "N" Then
                    pShipToARCode = False
                Else
                    pShipToARCode = True
                End If
                If oDBStation.InvOptCPhone = "N" Then
                    pShipToPhone = False
                Else
                    pShipToPhone = True
                End If
                If oDBStation.InvOptLName = "N" Then
                    pShipToLastName = False
                Else
                    pShipToLastName = True
                End If
                If oDBStation.InvOptFName = "N" Then
                    pShipToFirstName = False
                Else
                    pShipToFirstName = True
                End If
                If oDBStation.InvOptBus = "N" Then
                    pShipToBusiness = False
                Else
                    pShipToBusiness = True
                End If
                If oDBStation.InvOptAddr = "N" Then
                    pShipToAddress = False
                Else
                    pShipToAddress = True
                End If
                ' PrintInvoiceNum is set last, although its field is declared with the sales-code
                ' fields. It uses the same rule: only "N" gives False.
                If oDBStation.InvOptInvoice = "N" Then
                    pPrintInvoiceNum = False
                Else
                    pPrintInvoiceNum = True
                End If

            End Sub
        End Class

        ''' <summary>
        ''' Holds start-screen and item-entry behaviour for the POS, read only from the START SCREEN
        ''' section of the station INI.
        ''' </summary>
        Public Class cStartScreen

            Public ReadOnly Property ScreenDisplay As String
                Get
                    Return pScreenDisplay
                End Get
            End Property
            Public ReadOnly Property JumpToHK As Boolean
                Get
                    Return pJumpToHK
                End Get
            End Property
            Public ReadOnly Property SelectQKSet As String
                Get
                    Return pSelectQKSet
                End Get
            End Property
            Public ReadOnly Property KBOnNameAndItemLookup As String
                Get
                    Return pKBOnNameAndItemLookup
                End Get
            End Property
            Public ReadOnly Property ItemCostOnInvLookup As Boolean
                Get
                    Return pItemCostOnInvLookup
                End Get
            End Property
            Public ReadOnly Property StopOnQty As Boolean
                Get
                    Return pStopOnQty
                End Get
            End Property
            Public ReadOnly Property PrompQtyHK As Boolean
                Get
                    Return pPrompQtyHK
                End Get
            End Property
            Public ReadOnly Property ItemQtyBtnAsOnOff As Boolean
                Get
                    Return pItemQtyBtnAsOnOff
                End Get
            End Property
            Public ReadOnly Property MobDevImp As Boolean
                Get
                    Return pMobDevImp
                End Get
            End Property

            Public ReadOnly Property CannedRemarks As Boolean
                Get
                    Return pCannedRemarks
                End Get
            End Property

            ''' <summary>
            ''' These are backing fields, set once in the constructor and exposed through read-only
            ''' getters.
            ''' </summary>
            Private pScreenDisplay, pSelectQKSet, pKBOnNameAndItemLookup As String
            Private pJumpToHK, pCannedRemarks, pItemCostOnInvLookup, pStopOnQty, pPrompQtyHK, pItemQtyBtnAsOnOff, pMobDevImp As Boolean

            ''' <summary>
            ''' Reads three text values and seven yes/no values from one INI instance. The reads do
            ''' not depend on one another, so their order is free.
            ''' </summary>
            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation

                ' These three settings are stored verbatim. What values such as the quick key set
                ' or the keyboard option mean is left to the code that reads them.
                pScreenDisplay = oSettings.getvalue("START SCREEN", "Screen Display for POS", "")
                pSelectQKSet = oSettings.getvalue("START SCREEN", "Select Quick Key Set", "")
                pKBOnNameAndItemLookup = oSettings.getvalue("START SCREEN", "Show Keyboard on POS Name and Item Lookups", "")

                ' INI flags default to off, the reverse of the station-record flags in cPrinter.
                ' Only the exact text "Yes" gives True, so a missing entry, "Y" or "True" all give
                ' False.
                If oSettings.getvalue("START SCREEN", "Show Canned Remarks", "") = "Yes" Then
                    pCannedRemarks = True
                Else
                    pCannedRemarks = False
                End If

                If oSettings.getvalue("START SCREEN", "Jump to HotKeys", "") = "Yes" Then
                    pJumpToHK = True
                Else
                    pJumpToHK = False
                End If
                If oSettings.getvalue("START SCREEN", "Display Item Cost on Inventory Lookup", "") = "Yes" Then
                    pItemCostOnInvLookup = True
                Else
                    pItemCostOnInvLookup = False
                End If
                ' The key text includes the words "Always stop"; it must be passed exactly as
                ' written to reach the same INI entry.
                If oSettings.getvalue("START SCREEN", "Always stop on Quantity at POS", "") = "Yes" Then
                    pStopOnQty = True
                Else
                    pStopOnQty = False
                End If
                If oSettings.getvalue("START SCREEN", "Prompt for quantity when using Hot Keys", "") = "Yes" Then
                    pPrompQtyHK = True
                Else
                    pPrompQtyHK = False
                End If
                If oSettings.getvalue("START SCREEN", "Use Item Quantity button as ON/OFF switch", "") = "Yes" Then
                    pItemQtyBtnAsOnOff = True
                Else
                    pItemQtyBtnAsOnOff = False
                End If
                ' Same "Yes"-only rule. Any other stored text leaves mobile device import off.
                If oSettings.getvalue("START SCREEN", "Mobile Device Import", "") = "Yes" Then
                    pMobDevImp = True
                Else
                    pMobDevImp = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds detail-screen choices for name and inventory lookups, read from the POSDETAIL
        ''' section.
        ''' </summary>
        Public Class cPOSDetail
            Public ReadOnly Property NameDetailLevel As String
                Get
                    Return pNameDetailLevel
                End Get
            End Property
            Public ReadOnly Property InventDetailLevel As String
                Get
                    Return pInventDetailLevel
                End Get
            End Property
            Public ReadOnly Property DateLastSold As Boolean
                Get
                    Return pDateLastSold
                End Get
            End Property
            Public ReadOnly Property NameSelcted As String
                Get
                    Return pNameSelcted
                End Get
            End Property

            Private pNameDetailLevel, pInventDetailLevel, pNameSelcted As String
            Private pDateLastSold As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation

                ' The two detail-level keys differ only in the space after "(faster)". Each is
                ' passed exactly as written, so editing either string changes which INI entry is
                ' read.
                pNameDetailLevel = oSettings.getvalue("POSDETAIL", "Show which Screen for POS Name Detail. Limited(faster)or All Details.", "")
                pInventDetailLevel = oSettings.getvalue("POSDETAIL", "Show which Screen for POS Inventory Detail. Limited(faster) or All Details.", "")
                ' This value is stored as raw text. Interpreting it is up to the code that reads
                ' it.
                pNameSelcted = oSettings.getvalue("POSDETAIL", "When Name Selected Show", "")
                ' Only the exact text "Yes" makes DateLastSold True; anything else leaves it
                ' False.
                If oSettings.getvalue("POSDETAIL", "Show Date Last Sold", "") = "Yes" Then
                    pDateLastSold = True
                Else
                    pDateLastSold = False
                End If

            End Sub

        End Class

        ''' <summary>
        ''' Holds a single yes/no setting from the SECURITY MESSAGE section. It is True only when
        ''' the INI value is exactly "Yes".
        ''' </summary>
        Public Class cSecurityMessage
            Public ReadOnly Property MsgAtStartup As Boolean
                Get
                    Return pMsgAtStartup
                End Get
            End Property

            Private pMsgAtStartup As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                If oSettings.getvalue("SECURITY MESSAGE", "Display Message at start up POS", "") = "Yes" Then
                    pMsgAtStartup = True
                Else
                    pMsgAtStartup = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds a single yes/no setting from the ORDER ENTRY section. It follows the same
        ''' "Yes"-only rule as the other INI flags.
        ''' </summary>
        Public Class cOrderEntry
            Public ReadOnly Property PicklistInWareHouse As Boolean
                Get
                    Return pPicklistInWareHouse
                End Get
            End Property

            Private pPicklistInWareHouse As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                If oSettings.getvalue("ORDER ENTRY", "Use PickList in Warehouse", "") = "Yes" Then
                    pPicklistInWareHouse = True
                Else
                    pPicklistInWareHouse = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds lookup search modes and display options from the DISPLAY section of the station
        ''' INI.
        ''' </summary>
        Public Class cDisplay

            Public ReadOnly Property SearchInvBy As String
                Get
                    Return pSearchInvBy
                End Get
            End Property
            Public ReadOnly Property SearchNameBy As String
                Get
                    Return pSearchNameBy
                End Get
            End Property
            Public ReadOnly Property LargersKeyPad As Boolean
                Get
                    Return pLargersKeyPad
                End Get
            End Property
            Public ReadOnly Property BreakPackLink As Boolean
                Get
                    Return pBreakPackLink
                End Get
            End Property


            Private pSearchInvBy, pSearchNameBy As String
            Private pLargersKeyPad, pBreakPackLink As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                ' The two search keys end with a colon, and the colon is part of the key text
                ' passed to getvalue. Both results are kept as raw text.
                pSearchInvBy = oSettings.getvalue("DISPLAY", "Search for Inventory by:", "")
                pSearchNameBy = oSettings.getvalue("DISPLAY", "Search for Name by:", "")

                ' The Break Pack flag is read before the keypad flag. The two are independent, and
                ' each is True only for the exact value "Yes".
                If oSettings.getvalue("DISPLAY", "Display Selection Bar on Break Pack Items", "") = "Yes" Then
                    pBreakPackLink = True
                Else
                    pBreakPackLink = False
                End If
                If oSettings.getvalue("DISPLAY", "Use Larger keypad for POS Lookup Lists", "") = "Yes" Then
                    pLargersKeyPad = True
                Else
                    pLargersKeyPad = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds two text settings from the ADVERTISEMENT section, stored as read. Nothing here
        ''' checks that either one names an existing file.
        ''' </summary>
        Public Class cAdvertisement

            Public ReadOnly Property FileName As String
                Get
                    Return pFileName
                End Get
            End Property
            Public ReadOnly Property AdFile As String
                Get
                    Return pAdFile
                End Get
            End Property

            Private pFileName, pAdFile As String

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation

                ' This key is in capitals ("FILE NAME"), unlike the mixed-case key on the next
                ' line. Each is passed exactly as written.
                pFileName = oSettings.getvalue("ADVERTISEMENT", "FILE NAME", "")
                pAdFile = oSettings.getvalue("ADVERTISEMENT", "Advertisement File", "")
            End Sub
        End Class

        ''' <summary>
        ''' Holds grid column options for inventory lookups, read from the INVENTORY section.
        ''' </summary>
        Public Class cInventory
            Public ReadOnly Property DisplayItemUID As Boolean
                Get
                    Return pDisplayItemUID
                End Get
            End Property
            Public ReadOnly Property DisplayDepDesc As Boolean
                Get
                    Return pDisplayDepDesc
                End Get
            End Property

            Private pDisplayItemUID, pDisplayDepDesc As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                ' Each of the two flags is True only for the exact value "Yes"; a missing entry
                ' leaves the column option off.
                If oSettings.getvalue("INVENTORY", "Display Item UID on Back Office Inventory Lookup Grid", "") = "Yes" Then
                    pDisplayItemUID = True
                Else
                    pDisplayItemUID = False
                End If

                If oSettings.getvalue("INVENTORY", "Display Department Description on Inventory Lookup Grid", "") = "Yes" Then
                    pDisplayDepDesc = True
                Else
                    pDisplayDepDesc = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds the STARTUP section option for weekly backups. This class only reads the flag and
        ''' does not perform a backup itself.
        ''' </summary>
        Public Class cStartup
            Public ReadOnly Property WeeklyBackup As Boolean
                Get
                    Return pWeeklyBackup
                End Get
            End Property

            Private pWeeklyBackup As Boolean

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                ' Only the exact value "Yes" enables the option; any other value turns it off.
                If oSettings.getvalue("STARTUP", "Make weekly Backup of Sales File", "") = "Yes" Then
                    pWeeklyBackup = True
                Else
                    pWeeklyBackup = False
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Holds the data path from the MISCELLANEOUS section.
        ''' </summary>
        Public Class cMisc
            Public ReadOnly Property DataPath As String
                Get
                    Return pDataPath
                End Get
            End Property

            Private pDataPath As String

            Public Sub New()
                Dim oSettings As INI = INI.getInstanceStation
                ' The path is stored exactly as read, with no check that it exists and no
                ' normalisation such as adding a trailing separator.
                pDataPath = oSettings.getvalue("MISCELLANEOUS", "Datapath", "")
            End Sub
        End Class

    End Class
End Namespace
