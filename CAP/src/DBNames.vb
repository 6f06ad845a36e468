Imports System.Data.OleDb
Imports CAP.Data
Imports CAP.PresentationModel

Public Class DBNames
    Inherits DBTable
    ''' <summary>
    ''' Table name passed to bGetQuery, DBTable.Load and DBTable.LoadList. The NameID lookup in Save
    ''' writes "Names" directly into its SQL, so renaming the table means changing both places.
    ''' </summary>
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

    ''' <summary>
    ''' Sets a default for every property except Arcode, which stays Nothing until Initalize or the
    ''' caller sets it. Business starts as "Empty", Char properties as a single space, numbers as
    ''' zero and the other strings as "".
    ''' </summary>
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
        ' The one-character string " " is converted to the Char property.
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

    ''' <summary>
    ''' Fills the properties from the current row of pReader, one column each, so pReader must
    ''' already be positioned on a row. Most columns share the property's name. The exceptions are
    ''' sDate from "LastDate", PriceLevelExp from "PriceLevelExpDate", RecurAmtDesc from
    ''' "RecurAmountDesc", MDateStart from "MStartDate" and MDateExpiry from "MExpiryDate". Keep
    ''' these in step with the parameter names in Save.
    ''' </summary>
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

    ''' <summary>
    ''' Inserts or updates this record depending on whether a row with the same Arcode already
    ''' exists. Success and Failed come back as a SaveResult. Only an OleDbException is caught; any
    ''' other exception propagates to the caller.
    ''' </summary>
    Public Function Save() As SaveResult
        Dim Query As String = ""
        Try
            Dim con As OleDbConnection
            Dim Cmd As OleDbCommand
            Dim lstDBCondition As New List(Of DBCondition)
            ' Looks up an existing row by this instance's current Arcode to choose between Insert
            ' and Update.
            Dim oDBCondition As New DBCondition("arcode", "=", Arcode, "Where")
            lstDBCondition.Add(oDBCondition)

            ' Only the InDatabaseStatus of the loaded record and its bGetQuery are used. The
            ' values written always come from this instance's properties.
            Dim oDBNames As DBNames = Load(lstDBCondition)
            Dim bSuccess As Boolean = False

            Dim UniqueArcode As Boolean = False

            con = DBMgr.getDBConnection.DBConnection

            ' New record: the lookup conditions are cleared so the Insert query gets no Where
            ' clause. NameID and Arcode are then assigned, overwriting any Arcode the caller had
            ' set.
            If oDBNames.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
                lstDBCondition.Clear()

                bSuccess = oDBNames.bGetQuery(DBName, lstDBCondition, Query, "Insert")

                ' Rows are read in descending NameID order, so the first row holds the highest
                ' NameID.
                Dim sqlNameID As String = "SELECT NameID FROM Names order by NameID desc"
                Dim cmdNameID As OleDbCommand
                cmdNameID = New OleDbCommand(sqlNameID, con)
                Dim drNameID As OleDbDataReader = cmdNameID.ExecuteReader

                ' Example: with a highest NameID of 41, the new NameID starts at 42. An empty
                ' table gives 1.
                If drNameID.Read() Then
                    NameID = drNameID("NameID") + 1
                Else
                    NameID = 1
                End If
                ' The reader is closed before the Arcode lookups in the loop below run.
                drNameID.Close()

                ' Searches upward from NameID for a number not yet used as an arcode. Example: if
                ' arcodes "42" and "43" exist, NameID ends at 44 and Arcode becomes "44". The loop
                ' runs once per lookup, so a long run of taken arcodes means many queries. NameID
                ' and Arcode end up with the same numeric text.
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
                ' Existing record: the arcode condition is kept so the Update query targets the
                ' matching row.
                bSuccess = oDBNames.bGetQuery(DBName, lstDBCondition, Query, "Update")
            End If

            ' bGetQuery left its text in Query. Each ReplaceParameter call receives the current
            ' text and returns the new text, and also collects the value into Values.
            If bSuccess Then

                Dim Values As New List(Of Object)
                ' The values in Values are bound positionally below, so the order they are added
                ' must match the order the placeholders end up in the SQL. Reordering these calls
                ' can put values in the wrong columns.
                Query = ReplaceParameter(Query, "@NameID", NameID, Values, False)
                Query = ReplaceParameter(Query, "@arcode", Arcode, Values, False)
                Query = ReplaceParameter(Query, "@BUSINESS", Business, Values, False)
                Query = ReplaceParameter(Query, "@LASTNAME", LastName, Values, False)
                Query = ReplaceParameter(Query, "@ZIP", Zip, Values, False)
                Query = ReplaceParameter(Query, "@MAIL", Mail, Values, False)
                Query = ReplaceParameter(Query, "@FIRSTNAME", FirstName, Values, False)
                ' @Address2 is handled before @ADDRESS. Keep that order when editing unless
                ' ReplaceParameter's matching is known to distinguish the two names.
                Query = ReplaceParameter(Query, "@Address2", Address2, Values, False)
                Query = ReplaceParameter(Query, "@ADDRESS", Address, Values, False)
                Query = ReplaceParameter(Query, "@CITY", City, Values, False)
                Query = ReplaceParameter(Query, "@STATE", State, Values, False)
                Query = ReplaceParameter(Query, "@FAX", Fax, Values, False)

                Query = ReplaceParameter(Query, "@DISCOUNT", Discount, Values, False)
                Query = ReplaceParameter(Query, "@TOTALSALES", TotalSales, Values, False)
                ' The sDate property maps to the LastDate column here, as in Initalize.
                Query = ReplaceParameter(Query, "@LastDATE", sDate, Values, False)
                Query = ReplaceParameter(Query, "@BALANCE", Balance, Values, False)
                Query = ReplaceParameter(Query, "@TAXCODE", TaxCode, Values, False)
                Query = ReplaceParameter(Query, "@LIMIT", Limit, Values, False)
                Query = ReplaceParameter(Query, "@NOTES", Notes, Values, False)
                Query = ReplaceParameter(Query, "@PREVSTDATE", PrevStDate, Values, False)
                Query = ReplaceParameter(Query, "@STMNTDATE", StmntDate, Values, False)

                Query = ReplaceParameter(Query, "@MinPayment", MinPayment, Values, False)
                Query = ReplaceParameter(Query, "@PriceLevelExpDate", PriceLevelExp, Values, False)
                Query = ReplaceParameter(Query, "@PRICELEVEL", PriceLevel, Values, False)
                Query = ReplaceParameter(Query, "@MODIFIED", Modified, Values, False)
                Query = ReplaceParameter(Query, "@STORENUM", StoreNum, Values, False)
                Query = ReplaceParameter(Query, "@BalLastStmnt", BalLastStmnt, Values, False)
                Query = ReplaceParameter(Query, "@Country", Country, Values, False)
                Query = ReplaceParameter(Query, "@DeleteFLAG", DeleteFlag, Values, False)
                Query = ReplaceParameter(Query, "@PAYMENTTERM", PaymentTerm, Values, False)

                Query = ReplaceParameter(Query, "@RECURAMOUNT", RecurAmount, Values, False)
                Query = ReplaceParameter(Query, "@RecurAmountDesc", RecurAmtDesc, Values, False)
                Query = ReplaceParameter(Query, "@NEXTINVDATE", NextInvDate, Values, False)
                Query = ReplaceParameter(Query, "@POLL", Poll, Values, False)
                Query = ReplaceParameter(Query, "@FreqBuyer", FreqBuyer, Values, False)
                Query = ReplaceParameter(Query, "@ConsolidatedBalance", ConsolidatedBalance, Values, False)
                Query = ReplaceParameter(Query, "@BalanceFwd", BalanceFwd, Values, False)
                Query = ReplaceParameter(Query, "@EMail", Email, Values, False)
                Query = ReplaceParameter(Query, "@Title", Title, Values, False)
                Query = ReplaceParameter(Query, "@CostPlus", CostPlus, Values, False)
                Query = ReplaceParameter(Query, "@Flags", Flags, Values, False)
                Query = ReplaceParameter(Query, "@PhoneExtn", PhoneExtn, Values, False)

                Query = ReplaceParameter(Query, "@AddedDate", AddedDate, Values, False)
                Query = ReplaceParameter(Query, "@CellPhone", CellPhone, Values, False)
                Query = ReplaceParameter(Query, "@TaxID", TaxID, Values, False)
                Query = ReplaceParameter(Query, "@LayawayBalance", LayawayBalance, Values, False)
                Query = ReplaceParameter(Query, "@Membership", Membership, Values, False)
                Query = ReplaceParameter(Query, "@MembType", MembType, Values, False)
                Query = ReplaceParameter(Query, "@MStartDate", MDateStart, Values, False)
                Query = ReplaceParameter(Query, "@MExpiryDate", MDateExpiry, Values, False)

                Query = ReplaceParameter(Query, "@PHONE", Phone, Values, False)
                ' This last call alone passes True as the final argument. Any parameter added
                ' after it would need to take over that role.
                Query = ReplaceParameter(Query, "@PhoneIndex", PhoneIndex, Values, True)

                ' OleDbCommand binds parameters by position, not by name, so each value is added
                ' with the "?" placeholder name in list order.
                Cmd = New OleDbCommand(Query, con)
                For Each Value In Values
                    Cmd.Parameters.AddWithValue("?", Value)
                Next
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


    ''' <summary>
    ''' Returns the single DBNames matching lstDBCondition, built by DBTable.Load from a fresh
    ''' DBNames and this table's name. Save relies on the result's InDatabaseStatus to detect a
    ''' missing row rather than on a Nothing result.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBNames
        Dim oTable As New DBNames
        Return DBTable.Load(lstDBCondition, oTable, DBName)
    End Function

    ''' <summary>
    ''' Instance factory returning a new default DBNames, with the defaults set by the constructor.
    ''' </summary>
    Public Function GetNewDBClass() As DBNames
        Return New DBNames
    End Function

    ''' <summary>
    ''' Instance factory returning an empty list typed for DBNames.
    ''' </summary>
    Public Function GetNewLstDBClass() As List(Of DBNames)
        Return New List(Of DBNames)
    End Function

    ''' <summary>
    ''' Like Load but returns all matching rows. The conditions are passed ByVal here, whereas Load
    ''' takes them ByRef.
    ''' </summary>
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBNames)
        Dim oTable As New DBNames
        Return DBTable.LoadList(lstDBCondition, oTable, DBName)
    End Function

End Class
