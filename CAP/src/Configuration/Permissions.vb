' Decides whether an action is allowed by reading one character of a permission string. The string
' is a row of flags with one character per right, and the PermissionFor enum gives the zero-based
' position of each right. CheckPermission is the single lookup: callers pass the raw string and an
' enum member, and get True only when that position holds the character ChrW(2).
Namespace Configuration
Public Class Permissions

#Region "CheckPermissions"
    ''' <summary>
    ''' Shared, so callers need no instance. The result depends only on the two arguments, and
    ''' nothing is cached, so changing the string between calls changes the answer at once. The enum
    ''' value is used directly as a character index through the String default Chars property, with
    ''' no bounds check first.
    ''' </summary>
    Public Shared Function CheckPermission(ByVal permissionLine As String, ByVal permissonType As PermissionFor) As Boolean
        ' A missing string means no rights at all: every permission is denied rather than an
        ' exception being raised.
        If permissionLine Is Nothing Then
            Return False
        Else
            ' Only the exact character ChrW(2) grants the right. Any other character at that
            ' position, including a space or a digit, denies it. For example, for Sell_Void (4)
            ' and a string whose fifth character is ChrW(2), the result is True. If the string is
            ' not longer than the index, as when a 4-character string is checked for Sell_Void,
            ' the indexer throws IndexOutOfRangeException instead of returning False.
            If permissionLine(permissonType) = ChrW(2) Then Return True Else Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' Each member's value is the zero-based offset of its flag within the permission string.
    ''' Renumbering or reordering members would therefore make every stored string grant different
    ''' rights. Values run without gaps from 0 to 199.
    ''' </summary>
    Public Enum PermissionFor
        ''' <summary>
        ''' Offset 0 is the first character, so this right is read from permissionLine(0).
        ''' </summary>
        Sell_AddItemsInvt = 0
        Sell_Paidout = 1
        Sell_FindInvoice = 2
        Sell_ReprintInvoice = 3
        Sell_Void = 4
        Sell_Margin = 5
        Sell_Quote = 6
        Sell_PackingList = 7
        Sell_Security = 8
        Sell_TaxOverRide = 9
        Sell_Cancel = 10
        Sell_Discounts = 11
        Sell_EditPrice = 12
        Sell_HidePrices = 13
        Sell_Returns = 14
        Reports_SalesSummary = 15
        Reports_InvoiceDetail = 16
        Reports_InvoiceSummary = 17
        Reports_CashDrawStat = 18
        Reports_CashDrawScode = 19
        Reports_DollarLeaders = 20
        Reports_QuantLeaders = 21
        Reports_TenderType = 22
        Reports_Executive = 23
        Reports_Layaway = 24
        Reports_Department = 25
        Reports_Items = 26
        Reports_Names = 27
        Reports_SalesCode = 28
        Reports_Tax = 29
        Reports_Vendor = 30
        Reports_ShiftReports = 31
        Reports_EmployeeHrs = 32
        Reports_HourlyActivty = 33
        Reports_POHistory = 34
        Inventory_QtyPricing = 35
        Inventory_Serial = 36
        Inventory_Warranty = 37
        Inventory_InventoryCk = 38
        Inventory_ValueAnalysis = 39
        Inventory_OverUndrStock = 40
        Inventory_PriceLevels = 41
        Inventory_BackOrders = 42
        Inventory_ZeroSales = 43
        Inventory_Tags_Labels = 44
        Inventory_SeeCosts = 45
        Inventory_AddCost = 46
        Inventory_ChangeCost = 47
        Inventory_DeleteCost = 48
        Inventory_ViewNotes = 49
        Inventory_HistoryCost = 50
        Inventory_ViewKits = 51
        Inventory_EditKits = 52
        Inventory_Description = 53
        Inventory_PriceRetail = 54
        Config_StationSettings = 55
        Config_StationHardware = 56
        Config_StoreSetting = 57
        Config_PhoneNumbers = 58
        Config_SecSalesCodes = 59
        Config_SoundEffects = 60
        Config_OtherStores = 61
        Config_Layaway = 62
        Config_Departmntcode = 63
        Config_Registration = 64
        Config_Tax = 65
        Config_Backup = 66
        Config_Utilities = 67
        Config_PrinterSetup = 68
        Config_InvoiceOption = 69
        Names_SeeBalance = 70
        Names_Add = 71
        Names_Change = 72
        Names_Delete = 73
        Names_History = 74
        Names_AR = 75
        Names_ViewNotes = 76
        Names_Owe = 77
        Names_Layaway = 78
        Names_Labels = 79
        Names_Write = 80
        OrderRecv_EditOrder = 81
        OrderRecv_Receive = 82
        OrderRecv_ChngQtyOnly = 83
        Security84 = 84
        Security85 = 85
        Tech_User1Bat = 86
        Tech_User2Bat = 87
        Tech_User3Bat = 88
        Tech_Accounting = 89
        Tech_QuitToDOS = 90
        Tech_DataBackup = 91
        Tech_EMail = 92
        Vendors_Add = 93
        Vendors_Change = 94
        Vendors_Delete = 95
        Vendors_Labels = 96
        Vendors_Write = 97
        Vendors_ViewNotes = 98
        Config_Date = 99
        Config_Path = 100
        Sell_CashDrwHotKey = 101
        Security102 = 102
        Main_TechSupport = 103
        Main_OrderReceive = 104
        Main_Config = 105
        Main_Sell = 106
        Main_Inventory = 107
        Main_Names = 108
        Main_Vendors = 109
        Main_Reports = 110
        Config_HotKeys = 111
        Config_Additional = 112
        Inventory_EditMinMaxOnly = 113
        Sell_Layaways = 114 'Allow to use layaways function in Main Screen
        Sell_Discounts_LineItem = 115
        Sell_Returns_Lineitem = 116
        Sell_AllowMinimize = 117
        Sell_Cancell_Lineitem = 118
        Inventory_ChangeQuantity = 119
        Sell_AuthorizeCreditCard = 120
        SellOverRideCreditLimit = 121
        TimeClockEdit = 122
        Sell_InternalUse = 123
        Sell_NonStock = 124
        Config_Terms = 125
        NamesTT_HAT = 126
        Names_CreditLimit = 127
        EncryptionPwd = 128
        Sell_AllowNotInStockSale = 129
        OrderRecv_AllowReturns = 130
        OrderRecv_AllowRecMoreThanOrder = 131
        dbc_Inventory_FullDetailsAccess = 132
        Sell_AllowCoupons = 133
        Sell_OverRideNameDiscount = 134
        CalendarChangeALL = 135
        Names_ChangePricingOptions = 136
        CalendarChangeSCode = 137
        Config_Tenders = 138
        Sell_ShowLast4CCard = 139
        Sell_AddSerialNumber = 140
        ''' <summary>
        ''' The number in each ZNotAssigned name is one higher than its value. This member reads
        ''' offset 141, which is the 142nd character.
        ''' </summary>
        ZNotAssigned142 = 141
        Sell_DollarAmount = 142
        CashDrawerReport = 143
        Sell_Cancel_Layaways = 144
        Sell_MakeDrawerCountBeforeSelling = 145
        ZNotAssigned147 = 146
        ZNotAssigned148 = 147
        ZNotAssigned149 = 148
        ZNotAssigned150 = 149
        ZNotAssigned151 = 150
        ZNotAssigned152 = 151
        ZNotAssigned153 = 152
        ZNotAssigned154 = 153
        ZNotAssigned155 = 154
        ZNotAssigned156 = 155
        ZNotAssigned157 = 156
        ZNotAssigned158 = 157
        ZNotAssigned159 = 158
        Reports_Sales = 159
        Reports_SalesDetails = 160
        Reports_Inventory = 161
        Reports_Customer = 162
        Reports_AR = 163
        Reports_Employee = 164
        Reports_Graphs = 165
        Reports_Exports = 166
        Reports_Custom = 167
        Reports_Daily = 168
        Config_SecurityLogs = 169
        Config_SCodePasswordReset = 170
        Sell_Unvoid = 171
        SellCashDrop = 172
        Sell_SkipAgeVerification = 173
        Mail_AllowSend = 174
        Mail_AllowSendImmediate = 175
        SellAllowChangeOnSale = 176
        ZNotAssigned178 = 177
        ZNotAssigned179 = 178
        ZNotAssigned180 = 179
        ZNotAssigned181 = 180
        ZNotAssigned182 = 181
        ZNotAssigned183 = 182
        ZNotAssigned184 = 183
        ZNotAssigned185 = 184
        ZNotAssigned186 = 185
        ZNotAssigned187 = 186
        ZNotAssigned188 = 187
        ZNotAssigned189 = 188
        ZNotAssigned190 = 189
        ZNotAssigned191 = 190
        ZNotAssigned192 = 191
        ZNotAssigned193 = 192
        ZNotAssigned194 = 193
        ZNotAssigned195 = 194
        ZNotAssigned196 = 195
        ZNotAssigned197 = 196
        ZNotAssigned198 = 197
        ZNotAssigned199 = 198
        ''' <summary>
        ''' This is the highest offset in the enum, and checking it reads the 200th character. A
        ''' string therefore needs at least 200 characters for every member to be checkable without
        ''' an exception.
        ''' </summary>
        Sell_VoiceAuth = 199
    End Enum
End Class
End Namespace
