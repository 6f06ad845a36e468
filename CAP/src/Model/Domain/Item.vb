' Holds one inventory item as a flat set of properties and moves it between those properties and
' the DBInventory record it came from. An Item is built from a record, from a record number, or
' from a text code. GetItem(String) resolves a text code by trying ItemID, SL, SL with a trailing
' dot and UPC, in the order the store's SellByOrder setting picks, and text lookups go through a
' shared cache. Initialize copies record fields in; the instance Save reloads the record by InvUID
' and writes the fields back. The shared Save subtracts a sold quantity, first refilling stock
' through BreakPadLink when a break-pack link is set. AddTaxRate and AddTax map tax codes A to D
' onto the configured TaxRate slots.
Namespace Model.Domain
Public Class Item
    Public Property SL As String
    Public Property ItemID As String
    Public Property Description As String
    Public Property SubDescription As String
    Public Property ListPrice As Decimal
    Public Property Cost As Decimal
    Public Property QuanOH As Double
    Public Property TaxCode As Char
    Public Property DeptCode As String
    Public Property UPC As String
    Public Property InvUID As Integer
    Public Property VenCode As String
    Public Property PriceFactor As Char
    Public Property AllowDiscounts As Char
    Public Property FoodStamp As Boolean
    Public Property FlgBPL As Char
    Public Property BPL1 As Integer
    Public Property BPL2 As Integer
    Public Property Serialized As Char
    Public Property PriceIncTax As Decimal
    Public Property Price2 As Decimal
    Public Property LinkItem As String
    Public Property LocFront As String
    Public Property LocBack As String
    Public Property Flags As String
    Public Property Notes As Boolean

#Region "Item Cache"
    ''' <summary>
    ''' Shared by every Item and keyed by the exact text the user entered, so one item reached by
    ''' UPC and by SL gets two entries. The whole cache is cleared by either Save, so later
    ''' lookups load the values again after a change.
    ''' </summary>
    Private Shared Property ItemCache As Dictionary(Of String, DBInventory)
    '*********************************************************************************
    ' Routine:              ItemCacheCheck       
    ' 
    ' Description:       Check if item exists inside item cache if so 
    '*********************************************************************************
    Private Sub ItemCacheCheck(ByVal ID As String)
        Try
            ' The cache is created lazily here because both Saves set it back to Nothing.
            If ItemCache Is Nothing Then
                ItemCache = New Dictionary(Of String, DBInventory)
            End If
            ' A key that is not yet cached makes the indexer throw KeyNotFoundException, which is
            ' how a miss reaches AddItemToCache below.
            Initialize(ItemCache(ID))
        Catch pException As KeyNotFoundException
            AddItemToCache(ID)
        End Try
    End Sub
    Private Function AddItemToCache(ByVal ID As String) As ItemSearchResult
        Dim lDBInventory = GetItem(ID)
        ' Unknown codes are never cached, so each later lookup of the same text queries the
        ' database again; only Description is set, and the other properties keep their defaults.
        If (lDBInventory.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase) Then
            Description = "Item Not Found"
            Return ItemSearchResult.ItemNotFound
        End If
        ' Add runs only after GetItem succeeded, and ItemCacheCheck reaches here only on a miss,
        ' so the key is not yet present.
        ItemCache.Add(ID, lDBInventory)
        Initialize(lDBInventory)
        Return ItemSearchResult.ItemFound
    End Function

#End Region

#Region "Constructors"
    Public Sub New()
    End Sub
    Public Sub New(psID As String)
        ' Goes through the shared cache, so a second Item built from the same text copies the
        ' cached record without another query.
        ItemCacheCheck(psID)
    End Sub
    Public Sub New(psInvID As Integer)
        ' Loads by record number and bypasses the cache entirely.
        Initialize(GetItem(psInvID))
    End Sub
    Public Sub New(ByRef pDBInventory As DBInventory)
        Initialize(pDBInventory)
        ' Initialize does not touch UPC, so it is set to empty here.
        UPC = ""
    End Sub
    ''' <summary>
    ''' InvUID, VenCode, AllowDiscounts and FoodStamp are copied here as well, so Save on this
    ''' instance looks up the item's own RecordNum.
    ''' </summary>
    Public Sub New(ByRef pDBInventory As DBInventory, ByRef pDBUPC As DBUPC)
        SL = pDBInventory.SL
        ItemID = pDBInventory.ItemID
        Description = pDBInventory.Description
        SubDescription = pDBInventory.SubDescription
        ListPrice = pDBInventory.Price
        Cost = pDBInventory.Cost
        QuanOH = pDBInventory.QuantityOnHand
        TaxCode = pDBInventory.TaxCode
        DeptCode = pDBInventory.DeptCode
        BPL1 = pDBInventory.BPL1
        BPL2 = pDBInventory.BPL2
        FlgBPL = pDBInventory.Flg1
        Serialized = pDBInventory.Serialized
        PriceIncTax = pDBInventory.PriceIncTax
        Price2 = pDBInventory.Price2
        LinkItem = pDBInventory.LinkItem
        LocFront = pDBInventory.LocFront
        LocBack = pDBInventory.LocBack
        Flags = pDBInventory.Flags
        If pDBInventory.Notes = "Y" Then
            Notes = True
        Else
            Notes = False
        End If
        If pDBUPC Is Nothing Then UPC = "" Else UPC = pDBUPC.UPC
        PriceFactor = pDBInventory.PriceFactor
        InvUID = pDBInventory.InvUID
        VenCode = pDBInventory.VendorCode
        AllowDiscounts = pDBInventory.AllowDiscounts
        If pDBInventory.FoodStamp = "Y" Then FoodStamp = True Else FoodStamp = False
    End Sub
#End Region


    ''' <summary>
    ''' Returns the record whose RecordNum equals piID; callers must check InDatabaseStatus to tell
    ''' a miss from a hit.
    ''' </summary>
    Public Function GetItem(piID As Integer) As DBInventory
        Dim lstDBCondition As New List(Of DBCondition)
        Dim cDBCondition As DBCondition
        Dim lDBMgr = CAP.Data.DBMgr.Instance
        Dim lDBConnection = lDBMgr.getDB
        Dim lCAPCONFIGCommon = Configuration.Common.Instance
        GetItem = New DBInventory

        'Get item using record number
        cDBCondition = New DBCondition("RecordNum", "=", piID, "Where") : lstDBCondition.Add(cDBCondition)
        GetItem = DBTable.Load(lstDBCondition, GetItem, "InvtStoreNumber")
    End Function
    ''' <summary>
    ''' Builds a fresh Item only when the SL lookup finds a record, otherwise returns Nothing; UPC
    ''' is left unset because Initialize never writes it.
    ''' </summary>
    Shared Function GetItemViaSL(SL As String) As Item
        Dim Inv As DBInventory
        Dim Result As New Item
        Inv = Result.GetItemBySL(SL)
        If (Inv.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase) Then
            Result.Initialize(Inv)
            Return Result
        End If
        Return Nothing
    End Function
    Public Function GetItem(psID As String) As DBInventory
        If Configuration.StoreSettings.getInstance.SellByOrder = "I" Then
            '*Try to look up item by item ID or SL or SL & UPC
            GetItem = GetItemByID(psID)
            If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                GetItem = GetItemBySL(psID)         'Item Not Found by ItemID try SL
                If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                    GetItem = GetItemBySL(psID & ".")   'Item Not Found by SL try SL & UPC
                    If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                        ' When the UPC is also missing, the not-found record from the previous
                        ' step is what gets returned.
                        Dim lDBUPC = DBUPC.LoadByUPC(psID)  'Item Not Found try UPC
                        If lDBUPC.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase Then
                            GetItem = GetItemBySL(lDBUPC.SL)
                        End If
                    End If
                End If
            End If
        ElseIf Configuration.StoreSettings.getInstance.SellByOrder = "S" Then
            '*Try to look up item by SL or SL & UPC or ItemID 
            GetItem = GetItemBySL(psID)
            If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                GetItem = GetItemBySL(psID & ".")   'Item Not Found by SL try SL & UPC
                If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                    GetItem = GetItemByID(psID)         'Item Not Found by SL try  ItemID
                    If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                        Dim lDBUPC = DBUPC.LoadByUPC(psID)  'Item Not Found try UPC
                        If lDBUPC.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase Then
                            GetItem = GetItemBySL(lDBUPC.SL)
                        End If
                    End If
                End If
            End If
        Else '*Try to look up item by UPC or SL or SL & UPC or ItemID 
            ' A UPC hit returns whatever the SL lookup of that UPC row gives, without falling back
            ' to the other keys.
            Dim lDBUPC = DBUPC.LoadByUPC(psID)  'try UPC
            If lDBUPC.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase Then
                GetItem = GetItemBySL(lDBUPC.SL)
            Else
                GetItem = GetItemBySL(psID)   '  item not found by UPC so try SL 
                If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                    GetItem = GetItemBySL(psID & ".")
                    If GetItem.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
                        GetItem = GetItemByID(psID)  '  item not found by UPC or SL or SL with UPC so try item ID
                    End If
                End If
            End If
        End If
    End Function
    Private Function GetItemByID(ID As String) As DBInventory
        Dim lstDBCondition As New List(Of DBCondition)
        ' The column is trimmed on both sides before comparing, so padding in the stored ItemID
        ' does not block a match, but ID itself is compared as given.
        Dim cDBCondition = New DBCondition("RTrim(Ltrim(ItemID))", "=", ID, "Where")
        lstDBCondition.Add(cDBCondition)
        Dim lDBInventory As New DBInventory
        Return DBTable.Load(lstDBCondition, lDBInventory, "InvtStoreNumber")
    End Function
    Private Function GetItemBySL(SL As String) As DBInventory
        ''   Get item using SL 
        Dim lstDBCondition As New List(Of DBCondition)
        Dim lDBInventory As New DBInventory
        ' The entered SL is packed with sSLPack so it matches the stored SL form.
        Dim cDBCondition As DBCondition = New DBCondition("SL", "=", DBInventory.sSLPack(SL), "Where") : lstDBCondition.Add(cDBCondition)
        Return DBTable.Load(lstDBCondition, lDBInventory, "InvtStoreNumber")
    End Function
    Shared Function GetItemLst() As List(Of Item)
        Dim clstItem As New List(Of Item)
        Dim lstDBCondition As New List(Of DBCondition)
        ' An empty condition list is passed, so LoadList receives no filter; each item goes
        ' through the one-record constructor, so its UPC is empty.
        For Each lDBInventory As DBInventory In DBInventory.LoadList(lstDBCondition)
            Dim lItem = New Item(lDBInventory)
            clstItem.Add(lItem)
        Next
        Return clstItem

    End Function
    ''' <summary>
    ''' Notes and FoodStamp become True only for exactly "Y"; any other value, including empty,
    ''' gives False. UPC is not touched, so it keeps whatever value it already had.
    ''' </summary>
    Private Sub Initialize(ByRef pDBInventory As DBInventory)
        SL = pDBInventory.SL
        ItemID = pDBInventory.ItemID
        Description = pDBInventory.Description
        SubDescription = pDBInventory.SubDescription
        ListPrice = pDBInventory.Price
        Cost = pDBInventory.Cost
        QuanOH = pDBInventory.QuantityOnHand
        TaxCode = pDBInventory.TaxCode
        DeptCode = pDBInventory.DeptCode
        InvUID = pDBInventory.InvUID
        VenCode = pDBInventory.VendorCode
        PriceFactor = pDBInventory.PriceFactor
        AllowDiscounts = pDBInventory.AllowDiscounts
        FlgBPL = pDBInventory.Flg1
        BPL1 = pDBInventory.BPL1
        BPL2 = pDBInventory.BPL2
        Serialized = pDBInventory.Serialized
        PriceIncTax = pDBInventory.PriceIncTax
        Price2 = pDBInventory.Price2
        LinkItem = pDBInventory.LinkItem
        LocBack = pDBInventory.LocBack
        LocFront = pDBInventory.LocFront
        Flags = pDBInventory.Flags
        If pDBInventory.Notes = "Y" Then
            Notes = True
        Else
            Notes = False
        End If
        If pDBInventory.FoodStamp = "Y" Then
            FoodStamp = True
        Else
            FoodStamp = False
        End If
    End Sub
    Sub Save()
        Dim lstDBCondition As New List(Of DBCondition)
        lstDBCondition.Add(New DBCondition("RecordNum", "=", InvUID, "Where"))
        Dim lDBInventory As DBInventory
        lDBInventory = New DBInventory
        ' The record is reloaded by InvUID so that columns this class does not hold keep their
        ' stored values when it is saved.
        lDBInventory = DBTable.Load(lstDBCondition, lDBInventory, "InvtStoreNumber")
        ' Notes, FoodStamp and UPC are not copied back, so changes to them on this object are not
        ' written.
        lDBInventory.SL = SL
        lDBInventory.ItemID = ItemID
        lDBInventory.Description = Description
        lDBInventory.SubDescription = SubDescription
        lDBInventory.Price = ListPrice
        lDBInventory.Cost = Cost
        lDBInventory.QuantityOnHand = QuanOH
        lDBInventory.TaxCode = TaxCode
        lDBInventory.DeptCode = DeptCode
        lDBInventory.InvUID = InvUID
        lDBInventory.VendorCode = VenCode
        lDBInventory.PriceFactor = PriceFactor
        lDBInventory.AllowDiscounts = AllowDiscounts
        lDBInventory.BPL1 = BPL1
        lDBInventory.BPL2 = BPL2
        lDBInventory.Flg1 = FlgBPL
        lDBInventory.Serialized = Serialized
        lDBInventory.PriceIncTax = PriceIncTax
        lDBInventory.Price2 = Price2
        lDBInventory.LinkItem = LinkItem
        lDBInventory.LocFront = LocFront
        lDBInventory.LocBack = LocBack
        lDBInventory.Flags = Flags
        lDBInventory.Save()
        ItemCache = Nothing
    End Sub
    Shared Sub Save(piInvUID As Integer, pdQuantityAdjustment As Double)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim lDBInventory As DBInventory
        lstDBCondition.Add(New DBCondition("RecordNum", "=", piInvUID, "Where"))
        lDBInventory = New DBInventory
        lDBInventory = DBTable.Load(lstDBCondition, lDBInventory, "InvtStoreNumber")

        ' Refill happens only for a record with a break-pack link, and only when on-hand stock is
        ' below the amount sold. For example, with 0 on hand, a sale of 3 and Pack 12, one linked
        ' unit is broken, on hand becomes 12, and after the subtraction 9 is saved.
        If Trim(lDBInventory.LinkBreakPack) <> "" Then
            If lDBInventory.QuantityOnHand < pdQuantityAdjustment Then
                ' The loop works on a rounded whole count, for example 1.5 becomes 2. The value
                ' passed is a copy, so pdQuantityAdjustment itself is not changed.
                BreakPadLink(CInt(pdQuantityAdjustment), lDBInventory)
            End If
        End If
        ' The subtraction runs whether or not the refill ran, so on-hand stock can go below zero
        ' when there is no link.
        lDBInventory.QuantityOnHand -= pdQuantityAdjustment
        lDBInventory.Save()
        ItemCache = Nothing
    End Sub
    ''''This will check if the child is smaller than the parent if it is then break and add
    Private Shared Sub BreakPadLink(ByRef qty As Integer, ByRef ldbInventory As DBInventory)
        ' Loads the record named by LinkBreakPack; that linked record is the one broken down, and
        ' ldbInventory is the one refilled.
        Dim lstDBCondition As New List(Of DBCondition)
        Dim gParentInventory As New DBInventory
        Dim ldbInventoryChild As DBInventory

        lstDBCondition.Add(New DBCondition("SL", "=", ldbInventory.LinkBreakPack, "Where"))
        ldbInventoryChild = DBTable.Load(lstDBCondition, gParentInventory, "InvtStoreNumber")
        ' When the loaded record's SL does not equal the unpacked link, the method returns without
        ' changing either record.
        If ldbInventoryChild.SL <> DBInventory.sSLUnpack(ldbInventory.LinkBreakPack) Then
            Exit Sub
        End If

        ' Each pass moves one unit out of the linked record and adds Pack units here until on-hand
        ' reaches qty. ldbInventory itself is not saved here; the caller saves it.
        While ldbInventory.QuantityOnHand < qty
            ldbInventoryChild.QuantityOnHand -= 1
            ldbInventory.QuantityOnHand += ldbInventory.Pack
            ' When the linked record drops below zero and has its own link, one unit of the next
            ' level is broken to refill it, and the nested call saves that level. Both sides of
            ' And are evaluated.
            If ldbInventoryChild.QuantityOnHand < 0 And Trim(ldbInventoryChild.LinkBreakPack) <> "" Then
                BreakPadLink(1, ldbInventoryChild)
            End If
        End While
        ' The linked record is saved once, after the loop has finished.
        ldbInventoryChild.Save()
    End Sub
    ''''returns the price with the tax
    Shared Function AddTaxRate(psTaxCode As Char, ByRef price As Decimal) As Decimal
        Dim lCAPCONFIGCommon = Configuration.Common.Instance
        ' Returns price plus price times the rate taken as a percentage; for example, if
        ' TaxRate(1) held 8, code "B" and price 10 give 8 * 10 / 100 + 10 = 10.8. Code "0" returns
        ' price unchanged, and any unknown code uses slot 0. price is read, not modified.
        Select Case psTaxCode
            Case "A"c
                AddTaxRate = lCAPCONFIGCommon.TaxRate(0) * price / 100 + price
            Case "B"c
                AddTaxRate = lCAPCONFIGCommon.TaxRate(1) * price / 100 + price
            Case "C"c
                AddTaxRate = lCAPCONFIGCommon.TaxRate(2) * price / 100 + price
            Case "D"c
                AddTaxRate = lCAPCONFIGCommon.TaxRate(3) * price / 100 + price
            Case "0"c
                AddTaxRate = price
            Case Else
                AddTaxRate = lCAPCONFIGCommon.TaxRate(0) * price / 100 + price
        End Select
    End Function
    ''''returns the just the tax
    Shared Function AddTax(psTaxCode As Char) As Decimal
        Dim lCAPCONFIGCommon = Configuration.Common.Instance
        ' Returns the configured rate for the code, not an amount derived from a price: code "0"
        ' gives 0, and any unlisted code falls back to TaxRate(0).
        Select Case psTaxCode
            Case "A"c
                AddTax = lCAPCONFIGCommon.TaxRate(0)
            Case "B"c
                AddTax = lCAPCONFIGCommon.TaxRate(1)
            Case "C"c
                AddTax = lCAPCONFIGCommon.TaxRate(2)
            Case "D"c
                AddTax = lCAPCONFIGCommon.TaxRate(3)
            Case "0"c
                AddTax = 0
            Case Else
                AddTax = lCAPCONFIGCommon.TaxRate(0)
        End Select
    End Function

End Class
End Namespace
