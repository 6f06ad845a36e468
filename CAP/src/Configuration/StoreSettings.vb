' Loads the point-of-sale store options once and makes them available through one shared
' StoreSettings object. getInstance creates that object on first use under a lock. The constructor
' then fills the backing properties in a single pass from four sources: the registry through
' GetSetting for the mail settings, the INI object, the shared Common object, and the Notes text
' loaders. Most options sit in private backing properties behind read-only wrappers, so they stay
' fixed for the life of the object. Only the mail settings and Country can be reassigned by
' callers. The instance is never rebuilt, so changes made to those sources after first use are not
' seen.
Imports CAP.DAL
Imports CAP.Model.Domain
Namespace Configuration
    Public Class StoreSettings

        ''' <summary>
        ''' The one shared instance. It stays Nothing until the first getInstance call and is never
        ''' cleared afterwards, so every caller reads the values captured at that moment.
        ''' </summary>
        Private Shared pStoreSettings As StoreSettings
        ''' <summary>
        ''' The mail settings are plain read/write properties, unlike the options further down. Any
        ''' caller can overwrite them on the shared instance, and all other readers then see the
        ''' change.
        ''' </summary>
        Public Property SMPTPort As String
        Public Property SMTPServer As String
        Public Property UserID As String
        Public Property UserPasssword As String

        ''' <summary>
        ''' Guards only the creation step; reading an existing instance takes no lock.
        ''' </summary>
        Private Shared classLocker As New Object()
        ''' <summary>
        ''' Double-checked creation. The outer test skips the lock once the instance exists. The
        ''' inner test, run under the lock, stops a second thread that passed the outer test at the
        ''' same moment from building another object. The constructor catches its own errors, so a
        ''' partly failed load still produces an object; the options it did not reach keep their
        ''' type defaults (False, Nothing or 0).
        ''' </summary>
        Public Shared Function getInstance() As StoreSettings
            Try
                If pStoreSettings Is Nothing Then
                    SyncLock (classLocker)
                        If (pStoreSettings Is Nothing) Then
                            pStoreSettings = New StoreSettings()
                        End If
                    End SyncLock
                End If
            Catch ex As Exception
                ' The message box is the only report. The method then returns whatever the field
                ' holds, which is Nothing if creation did not finish, and the next call tries
                ' again.
                MsgBox("Error in StoreSetting getInstance: " & ex.Message)
            End Try


            Return pStoreSettings

        End Function
        ''' <summary>
        ''' Each option from here on is a private auto property paired with a read-only wrapper. The
        ''' constructor is the only code in this class that assigns the private side.
        ''' </summary>
        Private Property pLayawayPull As Boolean
        ReadOnly Property LayawayPull As Boolean
            Get
                Return pLayawayPull
            End Get
        End Property
        Private Property pStrongPassword As Boolean
        ReadOnly Property StrongPassword As Boolean
            Get
                Return pStrongPassword
            End Get
        End Property
        ''' <summary>
        ''' This backing property has no As clause, so it holds an Object. The constructor stores a
        ''' Boolean in it, and the wrapper converts the value back to Boolean when returning it.
        ''' </summary>
        Private Property pShowPhoneOrARCode
        ReadOnly Property ShowPhoneOrARCode As Boolean
            Get
                Return pShowPhoneOrARCode
            End Get
        End Property
        Private Property pDateFormat As Boolean
        ReadOnly Property DateFormat As Boolean
            Get
                Return pDateFormat
            End Get
        End Property
        Private Property pMandetoryName As Boolean
        ReadOnly Property MandetoryName As Boolean
            Get
                Return pMandetoryName
            End Get
        End Property
        Private Property pCreditLimit As Boolean
        ReadOnly Property CreditLimit As Boolean
            Get
                Return pCreditLimit
            End Get
        End Property
        Private Property pSellByOrder As Char
        ReadOnly Property SellByOrder As Char
            Get
                Return pSellByOrder
            End Get
        End Property
        Private Property pAllowChangeDiscount As Boolean
        ReadOnly Property AllowChangeDiscount As Boolean
            Get
                Return pAllowChangeDiscount
            End Get
        End Property
        Private Property pWarnIfBelowCost As Boolean
        ReadOnly Property WarnIfBelowCost As Boolean
            Get
                Return pWarnIfBelowCost
            End Get
        End Property
        Private Property pAllowPLToExceedRetailPrice As Boolean
        ReadOnly Property AllowPLToExceedRetailPrice As Boolean
            Get
                Return pAllowPLToExceedRetailPrice
            End Get
        End Property
        Private Property pShowSubDescOnMain As Boolean
        ReadOnly Property ShowSubDescOnMain As Boolean
            Get
                Return pShowSubDescOnMain
            End Get
        End Property
        Private Property pPromptPriceOnHKIs0 As Boolean
        ReadOnly Property PromptPriceOnHKIs0 As Boolean
            Get
                Return pPromptPriceOnHKIs0
            End Get
        End Property
        Private Property pDisc0PriceItem As Boolean
        ReadOnly Property Disc0PriceItem As Boolean
            Get
                Return pDisc0PriceItem
            End Get
        End Property
        Private Property pAllowSerialAdd As Boolean
        ReadOnly Property AllowSerialAdd As Boolean
            Get
                Return pAllowSerialAdd
            End Get
        End Property
        Private Property pEnterSerialWhenItemAdded As Boolean
        ReadOnly Property EnterSerialWhenItemAdded As Boolean
            Get
                Return pEnterSerialWhenItemAdded
            End Get
        End Property
        Private Property pAutoSelectSerial As Boolean
        ReadOnly Property AutoSelectSerial As Boolean
            Get
                Return pAutoSelectSerial
            End Get
        End Property
        Private Property pAllowVoidsForPastDays As Boolean
        ReadOnly Property AllowVoidsForPastDays As Boolean
            Get
                Return pAllowVoidsForPastDays
            End Get
        End Property
        Private Property pTrackReturns As Boolean
        ReadOnly Property TrackReturns As Boolean
            Get
                Return pTrackReturns
            End Get
        End Property
        Private Property pShowCustBalance As Boolean
        ReadOnly Property ShowCustBalance As Boolean
            Get
                Return pShowCustBalance
            End Get
        End Property
        Private Property pLayawayMessage As String
        ReadOnly Property LayawayMessage As String
            Get
                Return pLayawayMessage
            End Get
        End Property
        Private Property pReciptMessage As String
        ReadOnly Property ReciptMessage As String
            Get
                Return pReciptMessage
            End Get
        End Property
        Private Property pReciptTerms As String
        ReadOnly Property ReciptTerms As String
            Get
                Return pReciptTerms
            End Get
        End Property
        Private Property pQuoteMessage As String
        ReadOnly Property QuoteMessage As String
            Get
                Return pQuoteMessage
            End Get
        End Property
        Private Property pReciptInvoiceMessage As String
        ReadOnly Property ReciptInvoiceMessage As String
            Get
                Return pReciptInvoiceMessage
            End Get
        End Property
        Private Property pPrintEDCSignatureLine40 As String
        ReadOnly Property PrintEDCSignatureLine40 As String
            Get
                Return pPrintEDCSignatureLine40
            End Get
        End Property
        Private Property pPrintEDCSignatureLine80 As String
        ReadOnly Property PrintEDCSignatureLine80 As String
            Get
                Return pPrintEDCSignatureLine80
            End Get
        End Property
        Private Property pPrintTaxExcemptSignatureLine As String
        ReadOnly Property PrintTaxExcemptSignatureLine As String
            Get
                Return pPrintTaxExcemptSignatureLine
            End Get
        End Property
        Private Property pPrintReturnSignatureLine As String
        ReadOnly Property PrintReturnSignatureLine As String
            Get
                Return pPrintReturnSignatureLine
            End Get
        End Property
        Private Property pReprintMessage As String
        ReadOnly Property ReprintMessage As String
            Get
                Return pReprintMessage
            End Get
        End Property
        Private Property pPrintSignCopyNoLineItems As Boolean
        ReadOnly Property PrintSignCopyNoLineItems As Boolean
            Get
                Return pPrintSignCopyNoLineItems
            End Get
        End Property
        Private Property pPrintSignCopyLayawayReci As String
        ReadOnly Property PrintSignCopyLayawayReci As String
            Get
                Return pPrintSignCopyLayawayReci
            End Get
        End Property
        Private Property pPrintSignCopyChargeOnAccountReci As String
        ReadOnly Property PrintSignCopyChargeOnAccountReci As String
            Get
                Return pPrintSignCopyChargeOnAccountReci
            End Get
        End Property
        Private Property pPrintSignCopyTaxExcemptReci As String
        ReadOnly Property PrintSignCopyTaxExcemptReci As String
            Get
                Return pPrintSignCopyTaxExcemptReci
            End Get
        End Property
        Private Property pPrintSignCopyReturnReci As String
        ReadOnly Property PrintSignCopyReturnReci As String
            Get
                Return pPrintSignCopyReturnReci
            End Get
        End Property
        Private Property pPrintDiscountDetails As Boolean
        ReadOnly Property PrintDiscountDetails As Boolean
            Get
                Return pPrintDiscountDetails
            End Get
        End Property
        Private Property pShowEachSaleItemAlone As Boolean
        ReadOnly Property ShowEachSaleItemAlone As Boolean
            Get
                Return pShowEachSaleItemAlone
            End Get
        End Property
        Private Property pPrintGiftReci As Boolean
        ReadOnly Property PrintGiftReci As Boolean
            Get
                Return pPrintGiftReci
            End Get
        End Property
        Private Property pGiftReciRemarks As String
        ReadOnly Property GiftReciRemarks As String
            Get
                Return pGiftReciRemarks
            End Get
        End Property
        Private Property pOhioTaxTables As Boolean
        ReadOnly Property OhioTaxTables As Boolean
            Get
                Return pOhioTaxTables
            End Get
        End Property
        ''' <summary>
        ''' Passing this property to TryParse relies on Visual Basic copying a ByRef property
        ''' argument back after the call. When the INI text does not parse, the value written back
        ''' is Date.MinValue.
        ''' </summary>
        Private Property pMonthlyInv As Date
        ReadOnly Property MonthlyInv As Date
            Get
                Return pMonthlyInv
            End Get
        End Property
        Private Property pPartialApproval As Boolean
        ReadOnly Property PartialApproval As Boolean
            Get
                Return pPartialApproval
            End Get
        End Property
        Private Property pAllowTips As Boolean
        ReadOnly Property AllowTips As Boolean
            Get
                Return pAllowTips
            End Get
        End Property
        ''' <summary>
        ''' Created in the constructor right after the INI object is fetched, so it is set unless
        ''' that first call fails. As a public read/write property, it can be replaced by callers.
        ''' </summary>
        Public Property Country As Country
        Private Property pWOUseOn As Boolean
        ReadOnly Property WOUseOn As Boolean
            Get
                Return pWOUseOn
            End Get
        End Property
        Private Property pWOType As String
        ReadOnly Property WOType As String
            Get
                Return pWOType
            End Get
        End Property
        Private Property pWOMessage As String
        ReadOnly Property WOMessage As String
            Get
                Return pWOMessage
            End Get
        End Property
        ''' <summary>
        ''' Holds the number read from the INI entry for the product ID length of price-embedded bar
        ''' codes. The constructor substitutes 3 when the entry is blank.
        ''' </summary>
        Private Property pPriceEmbBarCode As Integer
        ReadOnly Property PriceEmbBarCode As Integer
            Get
                Return pPriceEmbBarCode
            End Get
        End Property
        ''' <summary>
        ''' Reads every option in a fixed order inside one Try block. A failure at any step jumps to
        ''' the Catch. Options read earlier keep their values, and all later ones stay at their type
        ''' defaults. Moving a read that can fail toward the top therefore blanks more settings when
        ''' it fails.
        ''' </summary>
        Sub New()
            Try
                ' Fetched once and reused for every INI lookup below. Each lookup passes an empty
                ' default, which never equals "Yes", so an option whose key yields that default
                ' reads as False.
                Dim settingsIni = INI.getInstance()
                Country = New Country()

                ' GetSetting reads from the per-user Visual Basic program settings area of the
                ' registry, under the application name "CAP Settings" and section "EMAIL". It
                ' returns the empty default when a key is absent. The key strings must stay
                ' exactly as stored, whatever the properties are called.
                SMPTPort = GetSetting("CAP Settings", "EMAIL", "SMPTPort", "")
                SMTPServer = GetSetting("CAP Settings", "EMAIL", "SMTPServer", "")
                UserID = GetSetting("CAP Settings", "EMAIL", "UserID", "")
                UserPasssword = GetSetting("CAP Settings", "EMAIL", "UserPasssword", "")


                ' INI flags are True only when the stored text equals "Yes". Any other text,
                ' including "Y" or an empty value, gives False.
                If settingsIni.getvalue("DISPLAY", "Strong Security Password required", "") = "Yes" Then
                    pStrongPassword = True
                Else
                    pStrongPassword = False
                End If
                If settingsIni.getvalue("DISPLAY", "Show Phone not ARCode on Lookup: Name List", "") = "Yes" Then
                    pShowPhoneOrARCode = True
                Else
                    pShowPhoneOrARCode = False
                End If
                ' Holds a flag rather than a format pattern. For example, USEurope "U" gives True,
                ' while "E" or an empty value gives False.
                If Common.Instance().USEurope = "U" Then
                    pDateFormat = True
                Else
                    pDateFormat = False
                End If
                ' The test is inverted compared with its neighbours. Anything other than "N",
                ' including an empty value, makes the name mandatory.
                If Common.Instance().MandatoryName = "N" Then
                    pMandetoryName = False
                Else
                    pMandetoryName = True
                End If
                ' Only "Y" turns the credit limit on; any other value leaves it off.
                If Common.Instance().CRLimmitActive = "Y" Then
                    pCreditLimit = True
                Else
                    pCreditLimit = False
                End If
                ' Stored as a Char. If Common hands back a longer text value, Visual Basic's
                ' conversion keeps only its first character.
                pSellByOrder = Common.Instance().OrderOfLookup
                ' Only an exact "Y" allows a line's discount to be changed.
                If Common.Instance().AllowChangeDiscount = "Y" Then
                    pAllowChangeDiscount = True
                Else
                    pAllowChangeDiscount = False
                End If
                ' MinPriceWarn, and PullLayaway further down, are tested directly as conditions.
                ' The other Common settings are compared against a code letter.
                If Common.Instance().MinPriceWarn Then
                    pWarnIfBelowCost = True
                Else
                    pWarnIfBelowCost = False
                End If

                ' From here the INI keys are full prompt sentences under sections such as DISPLAY,
                ' DISCOUNTS and INVENTORY. A key must be spelled exactly as it is stored, or the
                ' lookup falls back to the empty default and the option reads False.
                If settingsIni.getvalue("DISCOUNTS", "Allow Price Level to Exceed Current Retail Price", "") = "Yes" Then
                    pAllowPLToExceedRetailPrice = True
                Else
                    pAllowPLToExceedRetailPrice = False
                End If
                If settingsIni.getvalue("DISPLAY", "Show Sub Description on Grid when Selling", "") = "Yes" Then
                    pShowSubDescOnMain = True
                Else
                    pShowSubDescOnMain = False
                End If
                If settingsIni.getvalue("DISPLAY", "Prompt for Price when Price $0.00", "") = "Yes" Then
                    pPromptPriceOnHKIs0 = True
                Else
                    pPromptPriceOnHKIs0 = False
                End If
                If settingsIni.getvalue("DISPLAY", "Allow Discount on item with Original Price of $0.00", "") = "Yes" Then
                    pDisc0PriceItem = True
                Else
                    pDisc0PriceItem = False
                End If
                If settingsIni.getvalue("DISPLAY", "Allow Serial Numbers to be Added in POS", "") = "Yes" Then
                    pAllowSerialAdd = True
                Else
                    pAllowSerialAdd = False
                End If
                If settingsIni.getvalue("DISPLAY", "Enter Serial # when product added to sale", "") = "Yes" Then
                    pEnterSerialWhenItemAdded = True
                Else
                    pEnterSerialWhenItemAdded = False
                End If
                If settingsIni.getvalue("DISPLAY", "Allow Auto Fill of Serial Numbers when Selling", "") = "Yes" Then
                    pAutoSelectSerial = True
                Else
                    pAutoSelectSerial = False
                End If
                If settingsIni.getvalue("DISPLAY", "Allow Voiding of a Previous Day's Receipt", "") = "Yes" Then
                    pAllowVoidsForPastDays = True
                Else
                    pAllowVoidsForPastDays = False
                End If
                If settingsIni.getvalue("INVENTORY", "Add tracking for returned Items", "") = "Yes" Then
                    pTrackReturns = True
                Else
                    pTrackReturns = False
                End If
                If settingsIni.getvalue("INVENTORY", "Show Consolidated Account Balance in Name", "") = "Yes" Then
                    pShowCustBalance = True
                Else
                    pShowCustBalance = False
                End If
                If Common.Instance().PullLayaway Then
                    pLayawayPull = True
                Else
                    pLayawayPull = False
                End If
                ' Affects only the signature copy of an invoice. The per-sale-type signature-copy
                ' choices are read a few lines below.
                If settingsIni.getvalue("TRANSACTION", "No Line item Details on Invoice signature copy", "") = "Yes" Then
                    pPrintSignCopyNoLineItems = True
                Else
                    pPrintSignCopyNoLineItems = False
                End If
                ' WOUseOn is a Yes flag. The following WOType keeps the raw text of its entry
                ' unchanged, which is empty when the entry is absent.
                If settingsIni.getvalue("WORK ORDER", "Define Customer Items for use on Work Orders", "") = "Yes" Then
                    pWOUseOn = True
                Else
                    pWOUseOn = False
                End If
                pWOType = settingsIni.getvalue("WORK ORDER", "Work Orders used on", "")
                ' The four signature-copy options are kept as raw INI text rather than converted
                ' to flags, so code that uses them must interpret the stored values itself.
                pPrintSignCopyLayawayReci = settingsIni.getvalue("TRANSACTION", "Signature copy for Layaway", "")
                pPrintSignCopyChargeOnAccountReci = settingsIni.getvalue("TRANSACTION", "Signature copy for Charge Sales", "")
                pPrintSignCopyTaxExcemptReci = settingsIni.getvalue("TRANSACTION", "Signature copy for Tax Exempt Sales", "")
                pPrintSignCopyReturnReci = settingsIni.getvalue("TRANSACTION", "Signature copy for Sales Returns", "")
                ' Worked values: an entry of "5" gives 5, and an empty entry is replaced by "3"
                ' and gives 3. Text that CInt cannot convert, such as letters, throws and ends the
                ' whole load in the Catch. Every option read after this point is then left at its
                ' default, including all the message texts.
                Dim BarCodeLen As String = settingsIni.getvalue("DISPLAY", "Price Embedded Bar Codes: Select length of Product ID", "")
                If BarCodeLen = "" Then
                    BarCodeLen = "3"
                End If
                pPriceEmbBarCode = CInt(BarCodeLen)
                ' This INVOICE flag is compared with "Y", not "Yes", unlike the INI flags around
                ' it.
                If settingsIni.getvalue("INVOICE", "ShowDiscountLine", "") = "Y" Then
                    pPrintDiscountDetails = True
                Else
                    pPrintDiscountDetails = False
                End If
                ' True only when the NoConsolidate entry is "Yes". The value is exposed as
                ' ShowEachSaleItemAlone.
                If settingsIni.getvalue("TRANSACTION", "NoConsolidate", "") = "Yes" Then
                    pShowEachSaleItemAlone = True
                Else
                    pShowEachSaleItemAlone = False
                End If
                If settingsIni.getvalue("INVOICE", "Print Gift Receipt", "") = "Yes" Then
                    pPrintGiftReci = True
                Else
                    pPrintGiftReci = False
                End If
                If settingsIni.getvalue("TAXES", "Ohio Tax Tables", "") = "Yes" Then
                    pOhioTaxTables = True
                Else
                    pOhioTaxTables = False
                End If
                ' Text that is not a date, using the current culture, leaves the date unset.
                Date.TryParse(settingsIni.getvalue("INVENTORY", "Make End of Month BackUp of Inventory", ""), pMonthlyInv)
                ' Partial approval and tips below both come from the CREDITCARD section and follow
                ' the same "Yes" rule.
                If settingsIni.getvalue("CREDITCARD", "Partial Approval", "") = "Yes" Then
                    pPartialApproval = True
                Else
                    pPartialApproval = False
                End If
                ' Message texts come from the Notes loaders, using selector arguments that are
                ' passed exactly as written. If an earlier step failed, these strings stay Nothing
                ' rather than empty text, so callers that print them need to handle that.
                pWOMessage = Notes.LoadNotes("W", "T")
                If settingsIni.getvalue("CREDITCARD", "Allow Tips", "") = "Yes" Then
                    pAllowTips = True
                Else
                    pAllowTips = False
                End If
                pLayawayMessage = Notes.LoadLayawayNotes()
                ' LoadMNotes takes a numeric selector. The receipt message, quote message, invoice
                ' message and gift-receipt remarks each use a different number, so swapping
                ' numbers swaps which stored note feeds which property.
                pReciptMessage = Notes.LoadMNotes(2)
                ' The "s" notes supply the receipt terms and four signature-line texts, each
                ' chosen by its own number. Changing one of these numbers changes which stored
                ' note the property receives.
                pReciptTerms = Notes.LoadNotes("s", 0)
                pQuoteMessage = Notes.LoadMNotes(5)
                pReciptInvoiceMessage = Notes.LoadMNotes(1)
                pPrintEDCSignatureLine40 = Notes.LoadNotes("s", 3)
                pPrintEDCSignatureLine80 = Notes.LoadNotes("s", 4)
                pPrintTaxExcemptSignatureLine = Notes.LoadNotes("s", 5)
                pPrintReturnSignatureLine = Notes.LoadNotes("s", 6)
                ' The reprint text comes from Common rather than Notes, so it reflects whatever
                ' Common holds when the instance is built.
                pReprintMessage = Common.Instance().ReprintMessage
                pGiftReciRemarks = Notes.LoadMNotes(4)
            Catch ex As Exception
                ' The error is shown in a message box and not rethrown, so the constructor still
                ' returns and getInstance hands out the partly filled object.
                MsgBox("Error in StoreSetting New" & ex.Message)
            End Try

        End Sub
    End Class
End Namespace
