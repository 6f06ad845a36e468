Imports System.Data.Odbc
Imports System.Data.OleDb
Imports CAP.Configuration
Imports CAP.Data.DBMgr
Imports CAP.Utility


Public Class DBInventory : Inherits DBTable

    Private Const DBName = "InvtStoreNumber"

#Region "Constructor for initialization"

    ''' <summary>
    ''' Pads an SL code to eight characters and drops its dot. Spaces are added on the left until
    ''' the length is 8. The first seven characters are kept, then the last one, or a space if the
    ''' last one is a dot. Example: " 123456.7" is already 9 long, so it becomes " 123456" &amp; "7"
    ''' = " 1234567". Example: "123456." is padded to " 123456." and becomes " 123456 ".
    ''' </summary>
    Public Shared Function sSLPack(ByVal psSL As String) As String
        Dim sSL = psSL
        Dim count As Integer = Len(sSL)
        Do While count < 8
            sSL = " " & sSL
            count += 1
        Loop
        If Microsoft.VisualBasic.Right(sSL, 1) = "." Then
            sSL = Microsoft.VisualBasic.Left(sSL, 7) & " "
        Else
            sSL = Microsoft.VisualBasic.Left(sSL, 7) & Microsoft.VisualBasic.Right(sSL, 1)
        End If
        Return sSL
    End Function

    ''' <summary>
    ''' Reverses sSLPack by putting a dot before the last character. An 8-character " 1234567"
    ''' becomes " 123456.7". A shorter value first gets a trailing space, so "1234567" becomes
    ''' "1234567. ". Leading spaces are not trimmed.
    ''' </summary>
    Public Shared Function sSLUnpack(ByVal psSL As String) As String
        ' Special line codes (~DISCNT, ~NONSTK, ...) have no check digit: they come back as written.
        If Trim(psSL).StartsWith("~") Then Return Trim(psSL)
        Dim sSL = psSL
        If Len(sSL) < 8 Then
            sSL = sSL & " "
        End If
        sSL = Microsoft.VisualBasic.Left(sSL, 7) & "." & Microsoft.VisualBasic.Right(sSL, 1)
        Return sSL
    End Function

    ''' <summary>
    ''' These defaults stay for any field that Initalize never fills. Save checks for a row whose
    ''' RecordNum equals InvUID, so a fresh instance normally takes the insert path.
    ''' </summary>
    Public Sub New()
        Description = "Item Not Found"
        InvUID = -1
    End Sub

    ''' <summary>
    ''' Copies one reader row into the properties, one column per property. The column names here
    ''' must match the @ placeholders that Save substitutes. Some property names differ from their
    ''' columns: InvUID is RecordNum, Spare2 is VolumetrcUnit, Flg1 is FlgBPL, Reorder is
    ''' ReorderFlag.
    ''' </summary>
    Public Sub Initalize(pReader As OleDbDataReader)
        Read(SL, pReader, "SL")
        ' SL is stored packed, so it is unpacked here right after reading; Save packs it again
        ' before writing.
        SL = sSLUnpack(SL)
        Read(ItemID, pReader, "ItemID")
        Read(Description, pReader, "Description")
        Read(SubDescription, pReader, "SubDescription")
        Read(Reorder, pReader, "ReorderFlag")
        Read(Serialized, pReader, "Serialized")
        Read(HasSold, pReader, "HasSold")
        Read(VendorCode, pReader, "VendorCode")
        Read(Price, pReader, "Price")
        Read(Cost, pReader, "Cost")
        Read(QuantityOnHand, pReader, "QtyOnHand")
        Read(AvgCost, pReader, "AvgCost")
        Read(Notes, pReader, "Notes")
        Read(Kit, pReader, "Kit")
        Read(MinimumQuantity, pReader, "MinQ")
        Read(MaximumQuantity, pReader, "MaxQ")
        Read(Pack, pReader, "QtyInPack")
        Read(TaxCode, pReader, "TaxCode")
        Read(DeptCode, pReader, "DeptCode")
        Read(PriceFactor, pReader, "PriceFactor")
        Read(OnOrder, pReader, "OnOrder")
        Read(Poll, pReader, "Poll")
        Read(Scaleable, pReader, "Scalable")
        Read(FoodStamp, pReader, "FoodStamp")
        Read(LinkBreakPack, pReader, "LinkBreakPack")
        Read(LinkItem, pReader, "LinkItem")
        Read(LinkStock, pReader, "LinkStock")
        Read(FlgMatrix, pReader, "FlgMatrix")
        Read(FlgMatrixItem, pReader, "FlgMatrixItem")
        Read(AllowDiscounts, pReader, "AllowDiscounts")
        Read(Flags, pReader, "Flags")
        Read(RegionID, pReader, "RegionID")
        Read(PriceIncTax, pReader, "PriceIncTax")
        Read(DateLastSold, pReader, "LastSold")
        Read(Status, pReader, "Status")
        Read(Spare2, pReader, "VolumetrcUnit")
        Read(UOM, pReader, "UOM")
        Read(StoreRef, pReader, "StoreRef")
        Read(LocFront, pReader, "LocFront")
        Read(LocBack, pReader, "LocBack")
        Read(InvUID, pReader, "RecordNum")
        Read(NonDecrementing, pReader, "NonDecrement")
        Read(FlgPromo, pReader, "FlgPromoPrice")
        Read(FlgQtyPrice, pReader, "FlgQtyPrice")
        Read(WebEnabled, pReader, "FlgWebEnable")
        Read(FlgPriceLevel, pReader, "FlgPriceLevel")
        Read(Flg1, pReader, "FlgBPL")
        Read(NeverOrder, pReader, "NeverOrder")
        Read(SalesCommision, pReader, "SaleCommission")
        Read(ItemClass, pReader, "Class")
        Read(Spare1, pReader, "spare1")
        Read(Price2, pReader, "Price2")
        Read(UnitsPerUOM, pReader, "UnitsPerUOM")
        Read(BPL1, pReader, "BPL1")
        Read(BPL2, pReader, "BPL2")
    End Sub

#End Region

    ''' <summary>
    ''' Chooses insert or update by reloading the row whose RecordNum equals InvUID, then fills the
    ''' statement from bGetQuery with every property and runs it on the shared connection.
    ''' </summary>
    Public Sub Save()

        Dim profileInv As New DBInventory
        Dim dbCondition As New DBCondition("RecordNum", "=", InvUID, "Where")
        Dim lstDBCondition As New List(Of DBCondition)
        lstDBCondition.Add(dbCondition)
        ' Only profileInv.InDatabaseStatus is used from this reload; this object's own properties
        ' are the values that get written.
        profileInv = Load(lstDBCondition, profileInv, DBName)
        Dim query As String = ""
        Dim success As Boolean = False
        Dim com As OleDb.OleDbCommand
        Dim oleDbConnection As OleDbConnection = getDBConnection.DBConnection

        If profileInv.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
            ' The maximum RecordNum decides the key for the new row; the other two maxima are read
            ' but not used.
            query = "SELECT Max(RecordNum) as LastInvUID, Max(SL) as LastSL, Max(ItemID) as LastItemID FROM Invt" & Configuration.Common.Instance().StoreNumber
            Dim cmd As New System.Data.OleDb.OleDbCommand(query, oleDbConnection)
            Dim reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
            If reader.Read = True Then
                ' A new record takes the next number after the current maximum, for example 40
                ' becomes 41. An empty table gives NULL, and then 11 is used.
                InvUID = If(IsDBNull(reader("LastInvUID")), 11, reader("LastInvUID") + 1)
            End If
            reader.Close()
            ' The Where condition on the old InvUID is cleared, so the insert is built with no
            ' condition list.
            lstDBCondition.Clear()
            ' The code relies on bGetQuery leaving the statement template in query; the
            ' placeholder substitution below works on that text.
            success = profileInv.bGetQuery(DBName, lstDBCondition, query, "Insert")
        Else
            ' For an update, lstDBCondition still holds the RecordNum = InvUID condition, so only
            ' that row is targeted.
            success = profileInv.bGetQuery(DBName, lstDBCondition, query, "Update")
        End If

        ' If bGetQuery fails, nothing is executed and Save returns without signalling it.
        If success = True Then
            ' SL is written in packed form so that Load(String), which also packs its argument,
            ' can find the row.
            query = ReplaceLine(query, "@SL", sSLPack(SL))
            query = ReplaceLine(query, "@ItemID", ItemID)
            query = ReplaceLine(query, "@Description", Description)
            query = ReplaceLine(query, "@SubDescription", SubDescription)
            query = ReplaceLine(query, "@ReorderFlag", Reorder)
            query = ReplaceLine(query, "@Serialized", Serialized)
            query = ReplaceLine(query, "@HasSold", HasSold)
            query = ReplaceLine(query, "@VendorCode", VendorCode)
            query = ReplaceLine(query, "@PriceFactor", PriceFactor)
            query = ReplaceLine(query, "@PriceIncTax", PriceIncTax)
            query = ReplaceLine(query, "@Price", price)
            query = ReplaceLine(query, "@Cost", cost)
            query = ReplaceLine(query, "@QtyOnHand", QuantityOnHand)
            query = ReplaceLine(query, "@MinQ", MinimumQuantity)
            query = ReplaceLine(query, "@MaxQ", MaximumQuantity)
            query = ReplaceLine(query, "@QtyInPack", pack)
            query = ReplaceLine(query, "@TaxCode", TaxCode)
            query = ReplaceLine(query, "@DeptCode", DeptCode)
            query = ReplaceLine(query, "@OnOrder", OnOrder)
            query = ReplaceLine(query, "@AvgCost", AvgCost)
            query = ReplaceLine(query, "@Notes", Notes)
            query = ReplaceLine(query, "@Kit", Kit)
            query = ReplaceLine(query, "@Poll", Poll)
            query = ReplaceLine(query, "@Scalable", Scaleable)
            query = ReplaceLine(query, "@FoodStamp", FoodStamp)
            query = ReplaceLine(query, "@LinkBreakPack", LinkBreakPack)
            query = ReplaceLine(query, "@LinkItem", LinkItem)
            query = ReplaceLine(query, "@LinkStock", LinkStock)
            query = ReplaceLine(query, "@FlgMatrixItem", FlgMatrixItem)
            query = ReplaceLine(query, "@FlgMatrix", FlgMatrix)
            query = ReplaceLine(query, "@AllowDiscounts", AllowDiscounts)
            query = ReplaceLine(query, "@Flags", Flags)
            query = ReplaceLine(query, "@RegionID", RegionID)
            query = ReplaceLine(query, "@LastSold", DateLastSold)
            query = ReplaceLine(query, "@Status", Status)
            query = ReplaceLine(query, "@VolumetrcUnit", Spare2)
            query = ReplaceLine(query, "@UOM", UOM)
            query = ReplaceLine(query, "@StoreRef", StoreRef)
            query = ReplaceLine(query, "@LocFront", LocFront)
            query = ReplaceLine(query, "@LocBack", LocBack)
            ' On insert, this is the InvUID just assigned from the maximum; on update, it is the
            ' existing key.
            query = ReplaceLine(query, "@RecordNum", InvUID)
            query = ReplaceLine(query, "@NonDecrement", NonDecrementing)
            query = ReplaceLine(query, "@FlgPromoPrice", FlgPromo)
            query = ReplaceLine(query, "@FlgQtyPrice", FlgQtyPrice)
            query = ReplaceLine(query, "@FlgWebEnable", WebEnabled)
            query = ReplaceLine(query, "@FlgPriceLevel", FlgPriceLevel)
            query = ReplaceLine(query, "@FlgBPL", Flg1)
            query = ReplaceLine(query, "@NeverOrder", NeverOrder)
            query = ReplaceLine(query, "@SaleCommission", SalesCommision)
            query = ReplaceLine(query, "@Class", ItemClass)
            query = ReplaceLine(query, "@spare1", Spare1)
            query = ReplaceLine(query, "@Price2", Price2)
            query = ReplaceLine(query, "@UnitsPerUOM", UnitsPerUOM)
            query = ReplaceLine(query, "@BPL1", BPL1)
            ' Only this last substitution passes True to ReplaceLine.
            query = ReplaceLine(query, "@BPL2", BPL2, True)

            com = New System.Data.OleDb.OleDbCommand(query, oleDbConnection)
            com.CommandType = CommandType.Text
            com.ExecuteNonQuery()
        End If

    End Sub

#Region "Load Inventory"

    ''' <summary>
    ''' Looks an item up by SL. The argument is packed first because rows store SL packed, so "
    ''' 123456.7" matches the stored " 1234567".
    ''' </summary>
    Public Overloads Shared Function Load(ByVal psID As String) As DBInventory
        Dim lstDBCondition As New List(Of DBCondition)
        psID = sSLPack(psID)

        Dim dbCondition As New DBCondition("SL", "=", psID, "Where")
        lstDBCondition.Add(dbCondition)

        Return Load(lstDBCondition)
    End Function

    ''' <summary>
    ''' Looks an item up by its RecordNum key rather than by SL.
    ''' </summary>
    Public Overloads Shared Function Load(ByVal psID As Integer) As DBInventory
        Dim lstDBCondition As New List(Of DBCondition)
        psID = sSLPack(psID)

        Dim dbCondition As New DBCondition("RecordNum", "=", psID, "Where")
        lstDBCondition.Add(dbCondition)

        Return Load(lstDBCondition)
    End Function

    ''' <summary>
    ''' All single-record lookups end here: a blank DBInventory and the table constant are handed to
    ''' DBTable.Load, and its result is returned.
    ''' </summary>
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBInventory
        Dim profile As New DBInventory
        profile = DBTable.Load(lstDBCondition, profile, DBName)
        Return profile
    End Function

    ''' <summary>
    ''' Returns a new empty instance each call, with the constructor defaults.
    ''' </summary>
    Public Function GetNewDBClass() As DBInventory
        Return New DBInventory
    End Function

    ''' <summary>
    ''' Returns a new empty list each call.
    ''' </summary>
    Public Function GetNewLstDBClass() As List(Of DBInventory)
        Return New List(Of DBInventory)
    End Function

    ''' <summary>
    ''' Like Load, but the blank instance only tells DBTable.LoadList which type and table to use,
    ''' and it returns every matching row.
    ''' </summary>
    Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBInventory)
        Dim profile As New DBInventory
        Return DBTable.LoadList(lstDBCondition, profile, DBName)
    End Function

#End Region

    ''' <summary>
    ''' This is the RecordNum key that Save uses to choose between insert and update; it is -1 on a
    ''' new instance.
    ''' </summary>
    Public Property InvUID() As Integer

    ''' <summary>
    ''' After Initalize, SL holds the unpacked form; Save converts it back with sSLPack before
    ''' writing.
    ''' </summary>
    Public Property SL() As String

    ''' <summary>
    ''' Applies sSLUnpack to SL on each read; nothing is cached.
    ''' </summary>
    ReadOnly Property UnpackSL As String
        Get
            Return sSLUnpack(SL)
        End Get
    End Property

    Public Property ItemID() As String

    Public Property Description() As String

    Public Property SubDescription() As String

    Public Property Reorder() As Char

    Public Property Serialized() As Char

    Public Property HasSold() As Char

    Public Property VendorCode() As String

    Public Property Price() As Decimal

    Public Property Cost() As Decimal

    Public Property QuantityOnHand() As Double

    Public Property MinimumQuantity() As Integer

    Public Property MaximumQuantity() As Integer

    Public Property Pack() As Integer

    Public Property TaxCode() As Char

    Public Property DeptCode() As String

    Public Property PriceFactor() As Char

    Public Property OnOrder() As Double

    Public Property AvgCost() As Decimal

    Public Property Notes() As Char

    ' Whether item is a KIT or not
    Public Property Kit() As Char

    Public Property Poll() As Char

    Public Property Scaleable() As Char

    Public Property FoodStamp() As Char

    Public Property LinkBreakPack() As String

    Public Property LinkItem() As String

    Public Property LinkStock() As String

    Public Property FlgMatrix() As Char

    Public Property FlgMatrixItem() As Char

    Public Property AllowDiscounts() As Char

    Public Property Flags() As String

    Public Property RegionID() As Integer

    Public Property PriceIncTax() As Decimal

    Public Property DateLastSold() As String

    Public Property Status() As Char

    ''' <summary>
    ''' Read from and written to the VolumetrcUnit column.
    ''' </summary>
    Public Property Spare2() As String

    Public Property UOM() As String

    Public Property StoreRef() As String

    Public Property LocFront() As String

    Public Property LocBack() As String

    Public Property NonDecrementing() As Char

    Public Property FlgPromo() As Char

    Public Property FlgQtyPrice() As Char

    Public Property WebEnabled() As Char

    Public Property FlgPriceLevel() As Char

    ''' <summary>
    ''' Read from and written to the FlgBPL column.
    ''' </summary>
    Public Property Flg1() As Char

    Public Property NeverOrder() As Char

    Public Property SalesCommision() As String

    Public Property ItemClass() As String

    Public Property Spare1() As String

    Public Property Price2() As Decimal

    Public Property UnitsPerUOM() As Integer

    Public Property BPL1() As Integer

    Public Property BPL2() As Integer

End Class
