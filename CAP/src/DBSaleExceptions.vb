''' <summary>
''' Holds one SaleExceptions row. Initalize copies the columns of the reader's current row into the
''' properties and marks the object as stored. SimpleSave writes the properties back: it loads the
''' row matching ExceptID through DBTable.Load and has that object build an insert query when
''' ExceptID is 0, or an update otherwise. It then fills each @ placeholder with the matching
''' property and runs the text on the shared database connection.
''' </summary>
Public Class DBSaleExceptions
    Inherits DBTable
    Public Property SaleDate() As String = ""
    ''' <summary>
    ''' Exceptions.Record sets this to the clock time as an HHmm number, so 14:05 is stored as 1405.
    ''' </summary>
    Public Property SaleTime() As Integer = 0
    Public Property sCode() As String = ""
    Public Property Invoice() As String = ""
    Public Property Store() As Integer = 0
    Public Property Station() As Integer = 0
    Public Property ExCode() As String = ""
    Public Property item() As String = ""
    Public Property Qty() As Decimal = 0
    Public Property NetPrice() As Decimal = 0
    Public Property SoldPrice() As Decimal = 0
    Public Property DiscAmount() As Decimal = 0
    Public Property DiscPC() As Decimal = 0
    Public Property PriceChange() As Decimal = 0
    Public Property Description() As String = ""
    ''' <summary>
    ''' Zero means the row has no number yet, and SimpleSave then numbers it and inserts it.
    ''' </summary>
    Public Property ExceptID() As Integer = 0
    Public Property Poll() As Char = ChrW(0)

    Public Sub Initalize(ByRef pReader As System.Data.OleDb.OleDbDataReader)
        Read(SaleDate, pReader, "SaleDate")
        Read(SaleTime, pReader, "SaleTime")
        Read(sCode, pReader, "SCode")
        Read(Invoice, pReader, "Invoice")
        Read(Store, pReader, "Store")
        Read(Station, pReader, "Station")
        Read(ExCode, pReader, "ExCode")
        Read(item, pReader, "item")
        Read(Qty, pReader, "Qty")
        Read(NetPrice, pReader, "NetPrice")
        Read(SoldPrice, pReader, "SoldPrice")
        Read(DiscAmount, pReader, "DiscAmount")
        Read(DiscPC, pReader, "DiscPC")
        Read(PriceChange, pReader, "PriceChange")
        Read(Description, pReader, "Description")
        Read(ExceptID, pReader, "ExceptID")
        Read(Poll, pReader, "Poll")
        Me.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase
    End Sub

    Public Function SimpleSave() As SaveResult

        ' Generates and sends a query, appropriate to what is required, to the database.
        Dim cnt As DBSaleExceptions
        Try
            Dim lstDBCondition As New List(Of DBCondition)

            Dim dbCondition As New DBCondition("ExceptID", "=", ExceptID, "Where")
            lstDBCondition.Add(dbCondition)

            cnt = New DBSaleExceptions
            ' The loaded object replaces the empty one, and its bGetQuery produces the SQL text
            ' used below.
            cnt = DBTable.Load(lstDBCondition, cnt, "SaleExceptions")

            Dim bQueryGenerated As Boolean = False
            Dim sqlText As String = ""
            Dim sqlCmd As System.Data.OleDb.OleDbCommand
            Dim sqlConn As System.Data.OleDb.OleDbConnection = Data.DBMgr.getDBConnection.DBConnection

            If ExceptID = 0 Then
                ' An insert needs no Where condition, so the ExceptID lookup condition is removed
                ' before the query is built.
                lstDBCondition.Clear()
                bQueryGenerated = cnt.bGetQuery("SaleExceptions", lstDBCondition, sqlText, "Insert")
                ' Gotta find out what the lastexceptID is before saving.
                Dim cmdText = "SELECT Max(ExceptID)  as LastExceptID FROM SaleExceptions"
                Dim cmd As New System.Data.OleDb.OleDbCommand(cmdText, sqlConn)
                Dim reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader
                ' The new number is one above the highest stored one: a highest of 41 gives 42,
                ' and an empty table (NULL max) gives 1. The query text was built before this, but
                ' placeholders are filled later, so @ExceptID still receives the new number.
                If reader.Read Then ExceptID = If(IsDBNull(reader("LastExceptID")), 0, reader("LastExceptID")) + 1
                ' The reader is closed before the save command runs on the same connection.
                reader.Close()

            Else
                ' An update keeps the ExceptID Where condition, so only that row changes.
                bQueryGenerated = cnt.bGetQuery("SaleExceptions", lstDBCondition, sqlText, "Update")
            End If
            If bQueryGenerated Then
                sqlText = ReplaceLine(sqlText, "@SaleDate", SaleDate, False)
                sqlText = ReplaceLine(sqlText, "@SaleTime", SaleTime, False)
                sqlText = ReplaceLine(sqlText, "@sCode", sCode, False)
                sqlText = ReplaceLine(sqlText, "@Invoice", Invoice, False)
                sqlText = ReplaceLine(sqlText, "@Store", Store, False)
                sqlText = ReplaceLine(sqlText, "@Station", Station, False)
                sqlText = ReplaceLine(sqlText, "@ExCode", ExCode, False)
                sqlText = ReplaceLine(sqlText, "@item", item, False)
                sqlText = ReplaceLine(sqlText, "@Qty", Qty, False)
                sqlText = ReplaceLine(sqlText, "@NetPrice", NetPrice, False)
                sqlText = ReplaceLine(sqlText, "@SoldPrice", SoldPrice, False)
                sqlText = ReplaceLine(sqlText, "@DiscAmount", DiscAmount, False)
                sqlText = ReplaceLine(sqlText, "@DiscPC", DiscPC, False)
                sqlText = ReplaceLine(sqlText, "@PriceChange", PriceChange, False)
                sqlText = ReplaceLine(sqlText, "@ExceptID", ExceptID, False)
                ' Only Description is trimmed before it goes into the query.
                sqlText = ReplaceLine(sqlText, "@Description", Trim(Description), False)
                sqlText = ReplaceLine(sqlText, "@Poll", Poll, True)
                sqlCmd = New System.Data.OleDb.OleDbCommand(sqlText, sqlConn)
                sqlCmd.CommandType = CommandType.Text
                sqlCmd.ExecuteNonQuery()
                Return SaveResult.Success
            Else
                ' Nothing is sent to the database when no query could be built.
                Return SaveResult.Failed
            End If
        Catch ex As OleDb.OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "Check that your database is running", PresentationModel.ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function
End Class
