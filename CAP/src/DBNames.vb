Imports System.Data.OleDb
Imports CAP.Data
Imports CAP.PresentationModel

Public Class DBNames
    Inherits DBTable
    Const DBName As String = "Names"

    Public Property NameID As Integer
    Public Property Arcode As String
    Public Property Business As String
    Public Property LastName As String
    Public Property Zip As String
    Public Property Mail As String
    Public Property FirstName As String
    Public Property Address As String
    Public Property City As String
    Public Property State As String
    Public Property Phone As String
    Public Property Fax As String
    Public Property Discount As Integer
    Public Property TotalSales As Decimal
    Public Property sDate As String
    Public Property Balance As Decimal
    Public Property TaxCode As Char
    Public Property Limit As Decimal
    Public Property Notes As Char
    Public Property PrevStDate As String
    Public Property StmntDate As String
    Public Property MinPayment As String
    Public Property PriceLevelExp As String
    Public Property PriceLevel As Char
    Public Property Modified As String
    Public Property StoreNum As Integer
    Public Property BalLastStmnt As Decimal
    Public Property Country As String
    Public Property DeleteFlag As Char
    Public Property PaymentTerm As Integer
    Public Property RecurAmount As Decimal
    Public Property RecurAmtDesc As String
    Public Property NextInvDate As String
    Public Property Poll As Char
    Public Property FreqBuyer As Char
    Public Property ConsolidatedBalance As Decimal
    Public Property BalanceFwd As Decimal
    Public Property Address2 As String
    Public Property Email As String
    Public Property Title As String
    Public Property CostPlus As Double
    Public Property Flags As String
    Public Property PhoneExtn As String
    Public Property AddedDate As String
    Public Property CellPhone As String
    Public Property TaxID As String
    Public Property LayawayBalance As Decimal
    Public Property Membership As Char
    Public Property MembType As Char
    Public Property MDateStart As String
    Public Property MDateExpiry As String
    Public Property PhoneIndex As String

    Public Sub New()

        NameID = 0
        Business = "Empty"
        LastName = ""
        Zip = ""
        Mail = ""
        FirstName = ""
        Address = ""
        City = ""
        State = ""
        Phone = ""
        Fax = ""
        Discount = 0
        TotalSales = 0
        sDate = ""
        Balance = 0
        TaxCode = " "
        Limit = 0
        Notes = " "
        PrevStDate = ""
        StmntDate = ""
        MinPayment = ""
        PriceLevelExp = ""
        PriceLevel = " "
        Modified = ""
        StoreNum = 0

        BalLastStmnt = 0
        DeleteFlag = " "
        PaymentTerm = 0
        RecurAmount = 0
        RecurAmtDesc = ""
        NextInvDate = ""
        Poll = " "
        FreqBuyer = " "
        ConsolidatedBalance = 0
        BalanceFwd = 0
        Address2 = ""
        Email = ""
        Title = ""
        CostPlus = 0
        Flags = ""
        PhoneExtn = ""
        AddedDate = ""
        CellPhone = ""
        TaxID = ""
        LayawayBalance = 0
        Membership = " "
        MembType = " "
        MDateStart = ""
        MDateExpiry = ""
        PhoneIndex = ""

        Country = ""

    End Sub

    Public Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
        Read(NameID, pReader, "NameID")
        Read(Arcode, pReader, "Arcode")
        Read(Business, pReader, "Business")
        Read(LastName, pReader, "LastName")
        Read(Zip, pReader, "Zip")
        Read(Mail, pReader, "Mail")
        Read(FirstName, pReader, "FirstName")
        Read(Address, pReader, "Address")
        Read(City, pReader, "City")
        Read(State, pReader, "State")
        Read(Phone, pReader, "Phone")
        Read(Fax, pReader, "Fax")

        Read(Discount, pReader, "Discount")
        Read(TotalSales, pReader, "TotalSales")
        Read(sDate, pReader, "LastDate")
        Read(Balance, pReader, "Balance")
        Read(TaxCode, pReader, "TaxCode")
        Read(Limit, pReader, "Limit")
        Read(Notes, pReader, "Notes")
        Read(PrevStDate, pReader, "PrevStDate")
        Read(StmntDate, pReader, "StmntDate")

        Read(MinPayment, pReader, "MinPayment")
        Read(PriceLevelExp, pReader, "PriceLevelExpDate")
        Read(PriceLevel, pReader, "PriceLevel")
        Read(Modified, pReader, "Modified")
        Read(StoreNum, pReader, "StoreNum")
        Read(BalLastStmnt, pReader, "BalLastStmnt")
        Read(DeleteFlag, pReader, "DeleteFlag")
        Read(PaymentTerm, pReader, "PaymentTerm")

        Read(RecurAmount, pReader, "RecurAmount")
        Read(RecurAmtDesc, pReader, "RecurAmountDesc")
        Read(NextInvDate, pReader, "NextInvDate")
        Read(Poll, pReader, "Poll")
        Read(FreqBuyer, pReader, "FreqBuyer")
        Read(ConsolidatedBalance, pReader, "ConsolidatedBalance")
        Read(BalanceFwd, pReader, "BalanceFwd")
        Read(Address2, pReader, "Address2")
        Read(Email, pReader, "Email")
        Read(Title, pReader, "Title")
        Read(CostPlus, pReader, "CostPlus")
        Read(Flags, pReader, "Flags")
        Read(PhoneExtn, pReader, "PhoneExtn")

        Read(AddedDate, pReader, "AddedDate")
        Read(CellPhone, pReader, "CellPhone")
        Read(TaxID, pReader, "TaxID")
        Read(LayawayBalance, pReader, "LayawayBalance")
        Read(Membership, pReader, "Membership")
        Read(MembType, pReader, "MembType")
        Read(MDateStart, pReader, "MStartDate")
        Read(MDateExpiry, pReader, "MExpiryDate")
        Read(PhoneIndex, pReader, "PhoneIndex")

        Read(Country, pReader, "Country")

    End Sub

    Public Function Save() As SaveResult
        Dim Query As String = ""
        Try
            Dim con As OleDbConnection
            Dim Cmd As OleDbCommand
            Dim lstDBCondition As New List(Of DBCondition)
            Dim oDBCondition As New DBCondition("arcode", "=", Arcode, "Where")
            lstDBCondition.Add(oDBCondition)

            Dim oDBNames As DBNames = Load(lstDBCondition)
            Dim bSuccess As Boolean = False

            Dim UniqueArcode As Boolean = False

            con = DBMgr.getDBConnection.DBConnection

            If oDBNames.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
                lstDBCondition.Clear()

                bSuccess = oDBNames.bGetQuery(DBName, lstDBCondition, Query, "Insert")

                Dim sqlNameID As String = "SELECT NameID FROM Names order by NameID desc"
                Dim cmdNameID As OleDbCommand
                cmdNameID = New OleDbCommand(sqlNameID, con)
                Dim drNameID As OleDbDataReader = cmdNameID.ExecuteReader

                If drNameID.Read() Then
                    NameID = drNameID("NameID") + 1
                Else
                    NameID = 1
                End If
                drNameID.Close()

                Do
                    Dim condition As New List(Of DBCondition)
                    Dim oConDBCondition As New DBCondition("arcode", "=", CStr(NameID), "Where")
                    condition.Add(oConDBCondition)

                    Dim existingName As DBNames = Load(condition)
                    If existingName.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
                        Arcode = CStr(NameID)
                        UniqueArcode = True
                    Else
                        NameID = NameID + 1
                    End If
                Loop While Not (UniqueArcode)

            Else
                bSuccess = oDBNames.bGetQuery(DBName, lstDBCondition, Query, "Update")
            End If

            If bSuccess Then

                Query = ReplaceLine(Query, "@NameID", NameID, False)
                Query = ReplaceLine(Query, "@arcode", Arcode, False)
                Query = ReplaceLine(Query, "@BUSINESS", Business, False)
                Query = ReplaceLine(Query, "@LASTNAME", LastName, False)
                Query = ReplaceLine(Query, "@ZIP", Zip, False)
                Query = ReplaceLine(Query, "@MAIL", Mail, False)
                Query = ReplaceLine(Query, "@FIRSTNAME", FirstName, False)
                Query = ReplaceLine(Query, "@Address2", Address2, False)
                Query = ReplaceLine(Query, "@ADDRESS", Address, False)
                Query = ReplaceLine(Query, "@CITY", City, False)
                Query = ReplaceLine(Query, "@STATE", State, False)
                Query = ReplaceLine(Query, "@FAX", Fax, False)

                Query = ReplaceLine(Query, "@DISCOUNT", Discount, False)
                Query = ReplaceLine(Query, "@TOTALSALES", TotalSales, False)
                Query = ReplaceLine(Query, "@LastDATE", sDate, False)
                Query = ReplaceLine(Query, "@BALANCE", Balance, False)
                Query = ReplaceLine(Query, "@TAXCODE", TaxCode, False)
                Query = ReplaceLine(Query, "@LIMIT", Limit, False)
                Query = ReplaceLine(Query, "@NOTES", Notes, False)
                Query = ReplaceLine(Query, "@PREVSTDATE", PrevStDate, False)
                Query = ReplaceLine(Query, "@STMNTDATE", StmntDate, False)

                Query = ReplaceLine(Query, "@MinPayment", MinPayment, False)
                Query = ReplaceLine(Query, "@PriceLevelExpDate", PriceLevelExp, False)
                Query = ReplaceLine(Query, "@PRICELEVEL", PriceLevel, False)
                Query = ReplaceLine(Query, "@MODIFIED", Modified, False)
                Query = ReplaceLine(Query, "@STORENUM", StoreNum, False)
                Query = ReplaceLine(Query, "@BalLastStmnt", BalLastStmnt, False)
                Query = ReplaceLine(Query, "@Country", Country, False)
                Query = ReplaceLine(Query, "@DeleteFLAG", DeleteFlag, False)
                Query = ReplaceLine(Query, "@PAYMENTTERM", PaymentTerm, False)

                Query = ReplaceLine(Query, "@RECURAMOUNT", RecurAmount, False)
                Query = ReplaceLine(Query, "@RecurAmountDesc", RecurAmtDesc, False)
                Query = ReplaceLine(Query, "@NEXTINVDATE", NextInvDate, False)
                Query = ReplaceLine(Query, "@POLL", Poll, False)
                Query = ReplaceLine(Query, "@FreqBuyer", FreqBuyer, False)
                Query = ReplaceLine(Query, "@ConsolidatedBalance", ConsolidatedBalance, False)
                Query = ReplaceLine(Query, "@BalanceFwd", BalanceFwd, False)
                Query = ReplaceLine(Query, "@EMail", Email, False)
                Query = ReplaceLine(Query, "@Title", Title, False)
                Query = ReplaceLine(Query, "@CostPlus", CostPlus, False)
                Query = ReplaceLine(Query, "@Flags", Flags, False)
                Query = ReplaceLine(Query, "@PhoneExtn", PhoneExtn, False)

                Query = ReplaceLine(Query, "@AddedDate", AddedDate, False)
                Query = ReplaceLine(Query, "@CellPhone", CellPhone, False)
                Query = ReplaceLine(Query, "@TaxID", TaxID, False)
                Query = ReplaceLine(Query, "@LayawayBalance", LayawayBalance, False)
                Query = ReplaceLine(Query, "@Membership", Membership, False)
                Query = ReplaceLine(Query, "@MembType", MembType, False)
                Query = ReplaceLine(Query, "@MStartDate", MDateStart, False)
                Query = ReplaceLine(Query, "@MExpiryDate", MDateExpiry, False)

                Query = ReplaceLine(Query, "@PHONE", Phone, False)
                Query = ReplaceLine(Query, "@PhoneIndex", PhoneIndex, True)

                Cmd = New OleDbCommand(Query, con)
                Cmd.ExecuteNonQuery()
                Return SaveResult.Success
            Else
                ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Queries.xml", "Get Latest Update", ErrorType.Critical)
                Return SaveResult.Failed
            End If
        Catch ex As OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "Database Error", ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function


    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBNames
        Dim oTable As New DBNames
        Return DBTable.Load(lstDBCondition, oTable, DBName)
    End Function

    Public Function GetNewDBClass() As DBNames
        Return New DBNames
    End Function

    Public Function GetNewLstDBClass() As List(Of DBNames)
        Return New List(Of DBNames)
    End Function

    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBNames)
        Dim oTable As New DBNames
        Return DBTable.LoadList(lstDBCondition, oTable, DBName)
    End Function

End Class
