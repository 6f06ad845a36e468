''' <summary>
''' Maps rows of the SalesItemStoreNumber table onto sale line properties, reading them from an
''' OleDb reader and writing them back as text queries built by the DBTable base. Load and LoadList
''' pass a fresh instance and the table name to base helpers that run the given conditions, and
''' LoadByID collects every line of one sale. Save first loads the row keyed by SaleID and LineNum
''' to decide between insert and update. It then fills each @ placeholder in the query template with
''' a property value and executes the query. SL is unpacked on read and packed on write through
''' DBInventory, so in memory it holds the unpacked form.
''' </summary>
Public Class DBSaleLine
    Inherits DBTable
    ''' <summary>
    ''' Table name handed to every load and query helper below.
    ''' </summary>
    Private Const DBName = "SalesItemStoreNumber"
    ''' <summary>
    ''' DiscountType values as LineItem sets them: 0 none, 1 promo, 5 dollar discount, 6 percent discount.
    ''' </summary>
    Public Enum DiscountTypes
        None = 0
        PromoOff = 1
        AmountOff = 5
        PercentOff = 6
    End Enum

    Public Property SalesID As Integer
    Public Property Store As Integer
    Public Property Invoice As String
    Public Property LineNum As Integer
    Public Property SCode As String
    Public Property InvUID As Integer
    Public Property Dept As String
    Public Property Vendor As String
    Public Property Ordered As Double
    Public Property Shipped As Double
    Public Property Cost As Decimal
    ''' <summary>
    ''' Read from and written to the ListPrice column.
    ''' </summary>
    Public Property InvtPrice As Decimal
    Public Property ItemPrice As Decimal
    Public Property LineTotal As Decimal
    Public Property Taxed As Char
    Public Property DiscountP As Double
    Public Property DiscountD As Decimal
    Public Property DiscountType As Integer
    ''' <summary>
    ''' Starts as "Empty" rather than Nothing, so a line built in code and saved without a
    ''' description writes that text.
    ''' </summary>
    Public Property Description As String = "Empty"
    Public Property Kit As Char
    Public Property KitPrice As Decimal
    Public Property TaxRate As Double
    Public Property LineTax As Decimal
    Public Property Poll As String
    Public Property Status As String
    Public Property SaleDate As String
    Public Property Spare1 As Decimal
    ''' <summary>
    ''' Brackets let the property share the System.Exception type name; it maps to the Exception
    ''' column.
    ''' </summary>
    Public Property [Exception] As String
    Public Property Reference As String
    Public Property SL As String
    Public Property Spare2 As String
    ''' <summary>
    ''' Maps to the HubUID column.
    ''' </summary>
    Public Property HubDummy As Integer
    ''' <summary>
    ''' Maps to the ListCost column, not a KitCost column.
    ''' </summary>
    Public Property KitCost As Decimal

    ''' <summary>
    ''' Expects the reader to be positioned on a row already. Several column names differ from
    ''' property names (SaleID, StoreNum, ListPrice, DiscountPC, DiscountAmt, ListCost, HubUID).
    ''' Renaming either side means changing this method and the matching placeholder in Save.
    ''' </summary>
    Public Sub Initalize(ByRef pReader As OleDb.OleDbDataReader)
        Read(SalesID, pReader, "SaleID")
        Read(Store, pReader, "StoreNum")
        Read(Invoice, pReader, "Invoice")
        Read(LineNum, pReader, "LineNum")
        Read(SCode, pReader, "SCode")
        Read(InvUID, pReader, "InvUID")
        Read(Dept, pReader, "Dept")
        Read(Vendor, pReader, "Vendor")
        Read(Ordered, pReader, "Ordered")
        Read(Shipped, pReader, "Shipped")
        Read(Cost, pReader, "Cost")
        Read(InvtPrice, pReader, "ListPrice")
        Read(ItemPrice, pReader, "ItemPrice")
        Read(LineTotal, pReader, "LineTotal")
        Read(Taxed, pReader, "Taxed")
        Read(DiscountP, pReader, "DiscountPC")
        Read(DiscountD, pReader, "DiscountAmt")
        Read(DiscountType, pReader, "DiscountType")
        Read(Description, pReader, "Description")
        Read(Kit, pReader, "Kit")
        Read(KitPrice, pReader, "KitPrice")
        Read(KitCost, pReader, "ListCost")
        Read(TaxRate, pReader, "TaxRate")
        Read(LineTax, pReader, "LineTax")
        Read(Poll, pReader, "Poll")
        Read(Status, pReader, "Status")
        Read(SaleDate, pReader, "SaleDate")
        Read(Spare1, pReader, "Spare1")
        Read([Exception], pReader, "Exception")
        Read(Reference, pReader, "Reference")
        Read(SL, pReader, "SL")
        ' Converts SL from its stored packed form. Save calls sSLPack before writing, so the two
        ' conversions must stay inverse to each other.
        SL = DBInventory.sSLUnpack(SL)
        Read(Spare2, pReader, "Spare2")
        Read(HubDummy, pReader, "HubUID")
    End Sub

    Public Sub Save(Optional ByVal InDatabaseStatus As RecordInDatabaseStatus = RecordInDatabaseStatus.RecordInDatabase)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim aDBCondition As DBCondition
        ' A line is identified by SaleID plus LineNum. The last argument is the word that joins
        ' each condition into the clause.
        aDBCondition = New DBCondition("SaleID", "=", CStr(SalesID), "Where")
        lstDBCondition.Add(aDBCondition)
        aDBCondition = New DBCondition("LineNum", "=", CStr(LineNum), "And")
        lstDBCondition.Add(aDBCondition)
        ' Used only as an existence probe: its InDatabaseStatus decides whether an insert or an
        ' update query is built.
        Dim TestThisDBSaleLine As DBSaleLine = Load(lstDBCondition)

        Dim success As Boolean = False
        Dim MyQuery As String = ""
        Dim cmd As OleDb.OleDbCommand
        Dim DBConnection As OleDb.OleDbConnection = Data.DBMgr.getDBConnection.DBConnection
        If TestThisDBSaleLine.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
            'insert
            lstDBCondition.Clear()
            success = bGetQuery(DBName, lstDBCondition, MyQuery, "Insert")
        Else
            'update
            success = bGetQuery(DBName, lstDBCondition, MyQuery, "Update")
        End If
        ' If no query template could be built, nothing runs and Save returns without any signal.
        If success = True Then
            ' Each call swaps one named placeholder in the template for the current property
            ' value, covering every column read in Initalize.
            MyQuery = ReplaceLine(MyQuery, "@LineNum", LineNum)
            MyQuery = ReplaceLine(MyQuery, "@InvUID", InvUID)
            MyQuery = ReplaceLine(MyQuery, "@Dept", Dept)
            MyQuery = ReplaceLine(MyQuery, "@Vendor", Vendor)
            MyQuery = ReplaceLine(MyQuery, "@Ordered", Ordered)
            MyQuery = ReplaceLine(MyQuery, "@Shipped", Shipped)
            MyQuery = ReplaceLine(MyQuery, "@Cost", Cost)
            MyQuery = ReplaceLine(MyQuery, "@ListPrice", InvtPrice)
            MyQuery = ReplaceLine(MyQuery, "@ItemPrice", ItemPrice)
            MyQuery = ReplaceLine(MyQuery, "@LineTotal", LineTotal)
            MyQuery = ReplaceLine(MyQuery, "@Taxed", Taxed)
            MyQuery = ReplaceLine(MyQuery, "@DiscountPC", DiscountP)
            MyQuery = ReplaceLine(MyQuery, "@DiscountAmt", DiscountD)
            MyQuery = ReplaceLine(MyQuery, "@DiscountType", DiscountType)
            MyQuery = ReplaceLine(MyQuery, "@Description", Description)
            MyQuery = ReplaceLine(MyQuery, "@Kit", Kit)
            MyQuery = ReplaceLine(MyQuery, "@KitPrice", KitPrice)
            MyQuery = ReplaceLine(MyQuery, "@ListCost", KitCost)
            MyQuery = ReplaceLine(MyQuery, "@TaxRate", TaxRate)
            MyQuery = ReplaceLine(MyQuery, "@LineTax", LineTax)
            MyQuery = ReplaceLine(MyQuery, "@SaleDate", SaleDate)
            MyQuery = ReplaceLine(MyQuery, "@Spare1", Spare1)
            MyQuery = ReplaceLine(MyQuery, "@Exception", [Exception])

            ' Packs SL back to its stored form, reversing the unpack done in Initalize.
            MyQuery = ReplaceLine(MyQuery, "@SL", DBInventory.sSLPack(SL))
            MyQuery = ReplaceLine(MyQuery, "@SaleID", SalesID)
            MyQuery = ReplaceLine(MyQuery, "@SCode", SCode)
            MyQuery = ReplaceLine(MyQuery, "@Invoice", Invoice)
            MyQuery = ReplaceLine(MyQuery, "@StoreNum", Store)
            MyQuery = ReplaceLine(MyQuery, "@Poll", Poll)
            MyQuery = ReplaceLine(MyQuery, "@Status", Status)
            MyQuery = ReplaceLine(MyQuery, "@Reference", Reference)
            MyQuery = ReplaceLine(MyQuery, "@Spare2", Spare2)
            ' Only this final substitution passes True as the extra argument.
            MyQuery = ReplaceLine(MyQuery, "@HubUID", HubDummy, True)

            ' Runs the completed text on the connection from Data.DBMgr. The affected row count is
            ' discarded.
            cmd = New OleDb.OleDbCommand(MyQuery, DBConnection)
            cmd.CommandType = CommandType.Text
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Returns every line of one sale via LoadList. Which lines appear depends only on SaleID.
    ''' </summary>
    Public Shared Function LoadByID(ByVal SaleID As Integer) As List(Of DBSaleLine)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim aDBCondition As DBCondition
        aDBCondition = New DBCondition("SaleID", "=", CStr(SaleID), "Where")
        lstDBCondition.Add(aDBCondition)
        Return LoadList(lstDBCondition)
    End Function

    ''' <summary>
    ''' Passes a new instance as the template object, plus the table name, to the base Load that
    ''' runs the conditions.
    ''' </summary>
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBSaleLine
        Dim instance As New DBSaleLine
        Return Load(lstDBCondition, instance, DBName)
    End Function

    ''' <summary>
    ''' Lets generic code obtain a blank instance of this concrete type.
    ''' </summary>
    Public Overloads Function GetNewDBClass() As DBSaleLine
        Return (New DBSaleLine)
    End Function

    ''' <summary>
    ''' Returns an empty typed list for generic code to fill.
    ''' </summary>
    Public Overloads Function GetNewLstDBClass() As List(Of DBSaleLine)
        Return (New List(Of DBSaleLine))
    End Function

    ''' <summary>
    ''' Same pattern as Load, but the base helper returns every matching row as a list.
    ''' </summary>
    Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBSaleLine)
        Dim instance As New DBSaleLine
        Return LoadList(lstDBCondition, instance, DBName)
    End Function

End Class
