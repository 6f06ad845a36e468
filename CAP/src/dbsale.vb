Option Strict Off
Option Explicit On

Imports CAP.Data
Imports System.Data.OleDb

Public Class DBSale
    Inherits DBTable
    ''' <summary>
    ''' Table name handed to every DBTable.Load, DBTable.LoadList and bGetQuery call in this class.
    ''' </summary>
    Private Const DBName = "SalesHeadStoreNumber"
    Public Property SalesID() As Integer
    Public Property sDate() As String
    Public Property Time() As Integer
    Public Property SCode() As String
    Public Property Invoice() As String
    Public Property Store() As Integer
    Public Property Station() As Integer
    Public Property ARCode() As String
    Public Property TotalSale() As Decimal
    Public Property Discount() As Decimal
    Public Property Poll() As Char
    Public Property Status() As Char
    Public Property SubTotal() As Decimal
    ''' <summary>
    ''' Holds whatever was read from the Taxes column, but Save never writes it back; it writes a
    ''' count of tax slots with a positive amount in its place.
    ''' </summary>
    Public Property Taxes() As Integer
    Public Property Spare() As Decimal
    Public Property Reference() As String
    Public Property Description() As String
    Public Property Spare2() As String
    ''' <summary>
    ''' Filled from and saved to the HubUID column, not a column of this name.
    ''' </summary>
    Public Property HubDummy() As Integer
    ''' <summary>
    ''' Exactly five slots are expected: slot 0 pairs with the columns numbered 1, up to slot 4 with
    ''' the columns numbered 5, and Save indexes 0 to 4 directly.
    ''' </summary>
    Public Property Tax() As New List(Of DBTax)
    Public Property Tenders() As New List(Of DBTender)


    ''' <summary>
    ''' SalesID of -1 marks a record with no database id yet. Time is the "HHmm" string converted
    ''' implicitly to Integer, so 09:30 becomes 930. Description "Empty" is a placeholder that Save
    ''' turns into an empty string.
    ''' </summary>
    Public Sub New()
        SalesID = -1
        sDate = Now.ToShortDateString
        Time = Now.ToString("HHmm")
        Invoice = ""
        Store = 1
        Station = 1
        ARCode = ""
        TotalSale = 0
        Discount = 0
        Poll = "N"c
        Status = " "c
        SubTotal = 0
        Taxes = 0
        Spare = 0
        Reference = ""
        Description = "Empty"
        Spare2 = ""
        HubDummy = 0
        ' Five zeroed tax and tender slots are created so that Save can index all five even when
        ' no tax or tender was ever set.
        For i = 1 To 5
            Dim T As New DBTax
            Dim tend As New DBTender
            T.Rate = 0
            T.Amount = 0
            T.Tax = 0
            T.Code = " "c
            tend.Type = 0
            tend.Amount = 0
            tend.Ref = ""
            tend.Auth = ""
            Tax.Add(T)
            Tenders.Add(tend)
        Next
    End Sub
    ''' <summary>
    ''' Copies one row from the reader, relying on implicit conversions under Option Strict Off. The
    ''' column SaleID fills SalesID and HubUID fills HubDummy.
    ''' </summary>
    Public Sub Initalize(ByRef pReader As OleDbDataReader)
        SalesID = pReader("SaleID")
        sDate = pReader("SaleDate")
        Time = pReader("Time")
        SCode = pReader("SCode")
        Invoice = pReader("Invoice")
        Store = pReader("Store")
        Station = pReader("Station")
        ARCode = pReader("ARCode")
        TotalSale = pReader("TotalSale")
        Discount = pReader("Discount")
        Poll = pReader("Poll")
        Status = pReader("Status")
        SubTotal = pReader("SubTotal")
        Taxes = pReader("Taxes")
        Spare = pReader("Spare")
        Reference = pReader("Reference")
        Description = pReader("Description")
        Spare2 = pReader("Spare2")
        HubDummy = pReader("HubUID")
        ' Both lists are cleared before refilling, so each ends with exactly the five slots read
        ' from columns such as TendAmount1 to TendAmount5 and TaxRate1 to TaxRate5.
        Tenders.Clear()
        Tax.Clear()
        For i = 1 To 5
            Dim tend As New DBTender
            Dim oTax As New DBTax
            tend.Amount = pReader("TendAmount" & i)
            tend.Auth = pReader("TendAuth" & i)
            tend.Ref = pReader("TendRef" & i)
            tend.Type = pReader("TendType" & i)
            Tenders.Add(tend)

            oTax.Amount = pReader("TaxAmount" & i)
            oTax.Rate = pReader("TaxRate" & i)
            oTax.Tax = pReader("TaxTax" & i)
            oTax.Code = pReader("TaxCode" & i)
            Tax.Add(oTax)
        Next
    End Sub

    ''' <summary>
    ''' The default of True takes the insert path and False takes the update path. Either way, the
    ''' statement comes from bGetQuery on the stored row with the same SaleID. Its @ placeholders
    ''' are then replaced with this object's values and the result is executed.
    ''' </summary>
    Public Sub Save(Optional ByVal InDatabase As Boolean = True)
        Dim DBConditions As New List(Of DBCondition)
        Dim DBCondition As DBCondition
        DBCondition = New DBCondition("SaleID", "=", SalesID, "Where")

        DBConditions.Add(DBCondition)
        Dim storedSale As DBSale
        storedSale = Load(DBConditions)

        Dim BQueryCreated As Boolean = False
        Dim Query As String = ""
        If InDatabase Then
            InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase
        Else
            InDatabaseStatus = RecordInDatabaseStatus.RecordInDatabase
        End If

        ' One connection serves both the id lookup and the final statement.
        Dim oCon As OleDbConnection = DBMgr.getDBConnection.DBConnection
        If InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
            ' The SaleID condition is dropped for an insert, so bGetQuery gets no Where clause.
            DBConditions.Clear()
            BQueryCreated = storedSale.bGetQuery(DBSale.DBName, DBConditions, Query, "Insert")
            'Now we got to get the new SaleID.
            Dim _Query = "SELECT MAX(SALEID) + 1 AS SaleID, MAX(Invoice) + 1 AS Invoice From SALESHEAD" & Configuration.Common.Instance.StoreNumber & " WITH (nolock)"
            Dim oCmd = New OleDbCommand(_Query, oCon)
            Dim oRs = oCmd.ExecuteReader
            If oRs.Read = True Then
                SalesID = If(IsDBNull(oRs("SaleID")), 1, oRs("SaleID"))
                Invoice = If(IsDBNull(oRs("Invoice")), "1", oRs("Invoice"))
                ' Left-pads the invoice with zeros to seven characters, so 42 becomes "0000042".
                ' Longer values are left unchanged.
                While Invoice.Length < 7
                    Invoice = "0" & Invoice
                End While
            End If
            oRs.Close()
        Else
            BQueryCreated = storedSale.bGetQuery(DBSale.DBName, DBConditions, Query, "Update")
        End If
        ' When bGetQuery returns False, nothing is substituted or executed, and Save returns
        ' silently.
        If BQueryCreated Then
            If Description = "Empty" Then
                Description = ""
            End If

            ' ReplaceLine is called with False for every placeholder except @TaxCode5.
            Query = ReplaceLine(Query, "@SaleID", SalesID, False)
            Query = ReplaceLine(Query, "@SaleDate", sDate, False)
            Query = ReplaceLine(Query, "@Time", Time, False)
            Query = ReplaceLine(Query, "@SCode", SCode, False)
            Query = ReplaceLine(Query, "@Invoice", Invoice, False)
            Query = ReplaceLine(Query, "@Store", Store, False)
            Query = ReplaceLine(Query, "@Station", Station, False)
            Query = ReplaceLine(Query, "@ARCode", Trim(ARCode), False)
            Query = ReplaceLine(Query, "@TotalSale", TotalSale, False)
            Query = ReplaceLine(Query, "@Discount", Discount, False)
            Query = ReplaceLine(Query, "@Poll", Poll, False)
            Query = ReplaceLine(Query, "@Status", Status, False)
            Query = ReplaceLine(Query, "@SubTotal", SubTotal, False)

            ' Counts are worked out from amounts, not stored. For tax amounts of 5.00, 0, 1.20, 0
            ' and 0, TaxCount is 2 and @Taxes receives 2.
            Dim TaxCount As Integer = 0
            Dim TenderCount As Integer = 0

            'So we do tax and tenders here.
            For i = 0 To 4
                Dim icount As Integer = i + 1
                ' A slot counts only when its amount is strictly positive, so a zero or negative
                ' amount is not counted.
                If Tax(i).Amount > 0 Then TaxCount += 1
                If Tenders(i).Amount > 0 Then TenderCount += 1
                Query = ReplaceLine(Query, "@TAXRATE" & icount, Tax(i).Rate, False)
                Query = ReplaceLine(Query, "@TAXAMOUNT" & icount, Tax(i).Amount, False)
                Query = ReplaceLine(Query, "@TAXTAX" & icount, Tax(i).Tax, False)
                If icount = 5 Then
                    Query = ReplaceLine(Query, "@TaxCode" & icount, Tax(i).Code, True)
                Else
                    Query = ReplaceLine(Query, "@TaxCode" & icount, Tax(i).Code, False)
                End If
                Query = ReplaceLine(Query, "@TENDTYPE" & icount, Tenders(i).Type, False)
                Query = ReplaceLine(Query, "@TENDAMOUNT" & icount, Tenders(i).Amount, False)
                Query = ReplaceLine(Query, "@TENDREF" & icount, Tenders(i).Ref, False)
                Query = ReplaceLine(Query, "@TENDAUTH" & icount, Tenders(i).Auth, False)
            Next

            Query = ReplaceLine(Query, "@Taxes", TaxCount, False)

            Query = ReplaceLine(Query, "@Tenders", TenderCount, False)
            ' Taxed is decided by the first tax slot alone. A sale taxed only in slots 2 to 5 is
            ' written as "N".
            If Tax(0).Amount > 0 Then
                Query = ReplaceLine(Query, "@Taxed", "Y", False)
            Else
                Query = ReplaceLine(Query, "@Taxed", "N", False)
            End If
            'For compatibility with database fields.

            Query = Replace(Query, "@Spare", Spare, 1, 1)

            ' The Replace above changes only the first "@Spare". Because "@Spare" is also a prefix
            ' of "@Spare2", this relies on @Spare appearing before @Spare2 in the query text.
            Query = ReplaceLine(Query, "@Reference", Reference, False)
            Query = ReplaceLine(Query, "@Description", Description, False)
            Query = ReplaceLine(Query, "@Spare2", Spare2, False)
            Query = ReplaceLine(Query, "@HubUID", HubDummy, False)
            ' The fully substituted text is executed as a plain command, without parameters.
            Dim oCmd As New OleDbCommand(Query, oCon)
            oCmd.CommandType = CommandType.Text
            oCmd.ExecuteNonQuery()

        End If

    End Sub

    ''' <summary>
    ''' Returns the current highest SaleID without adding one. The result is 0 when the table is
    ''' empty (NULL) or when no row is read, because the function then ends with its default value.
    ''' </summary>
    Shared Function LastSaleID() As Integer
        Dim oCon As OleDbConnection = DBMgr.getDBConnection.DBConnection

        Dim sQuery = "SELECT MAX(SALEID)  AS SaleID, MAX(Invoice) + 1 AS Invoice From SALESHEAD" & Configuration.Common.Instance.StoreNumber & " WITH (nolock)"
        Dim oCmd = New OleDbCommand(sQuery, oCon)
        Dim oRs = oCmd.ExecuteReader
        If oRs.Read Then
            Return If(IsDBNull(oRs("SaleID")), 0, oRs("SaleID"))
        End If
    End Function

    ''' <summary>
    ''' Looks up a sale by invoice, skipping rows whose Status is "P" or "L". The first condition
    ''' carries "Where" and the rest carry "And".
    ''' </summary>
    Shared Function LoadByInvoice(ByRef Invoice As String) As DBSale
        Dim lstConditions As New List(Of DBCondition)
        Dim Condition As DBCondition
        Condition = New DBCondition("Status", "<>", "P", "Where")

        lstConditions.Add(Condition)
        Condition = New DBCondition("Status", "<>", "L", "And")

        lstConditions.Add(Condition)
        Condition = New DBCondition("Invoice", "=", Invoice, "And")
        lstConditions.Add(Condition)

        Return DBSale.Load(lstConditions)
    End Function

    ''' <summary>
    ''' Same status filter as LoadByInvoice, matching on ARCode instead.
    ''' </summary>
    Shared Function LoadByARCode(ByRef ARCode As String) As DBSale
        Dim lstConditions As New List(Of DBCondition)
        Dim Condition As DBCondition
        Condition = New DBCondition("Status", "<>", "P", "Where")

        lstConditions.Add(Condition)
        Condition = New DBCondition("Status", "<>", "L", "And")

        lstConditions.Add(Condition)
        Condition = New DBCondition("ARCode", "=", ARCode, "And")
        lstConditions.Add(Condition)

        Return DBSale.Load(lstConditions)
    End Function

    ''' <summary>
    ''' Same status filter, matching on SaleID. A sale with Status "P" or "L" is not found by id.
    ''' </summary>
    Shared Function LoadByID(ByRef SaleID As Integer) As DBSale
        Dim lstConditions As New List(Of DBCondition)
        Dim Condition As DBCondition
        Condition = New DBCondition("Status", "<>", "P", "Where")

        lstConditions.Add(Condition)
        Condition = New DBCondition("Status", "<>", "L", "And")

        lstConditions.Add(Condition)
        Condition = New DBCondition("SaleID", "=", SaleID, "And")
        lstConditions.Add(Condition)

        Return DBSale.Load(lstConditions)
    End Function
    ''' <summary>
    ''' Lists every sale for the trimmed account code, with no status filter.
    ''' </summary>
    Shared Function LoadList(ByRef ARCode As String) As List(Of DBSale)
        Dim lstConditions As New List(Of DBCondition)
        Dim Condition As DBCondition
        Condition = New DBCondition("ARCode", "=", Trim(ARCode), "Where")
        lstConditions.Add(Condition)
        Return DBSale.LoadList(lstConditions)
    End Function
    Shared Function LoadList(ByRef ARCode As String, oDate As DateTime) As List(Of DBSale)
        Dim lstConditions As New List(Of DBCondition)
        Dim Condition As DBCondition
        Condition = New DBCondition("ARCode", "=", Trim(ARCode), "Where")
        lstConditions.Add(Condition)
        ' The date is sent as text formatted year, month, day with no separators. The comparison
        ' is strictly greater, so sales on that day itself are excluded.
        Condition = New DBCondition("SaleDate", ">", oDate.ToString("yyyyMMdd"), "And")
        lstConditions.Add(Condition)
        Return DBSale.LoadList(lstConditions)
    End Function

    ''' <summary>
    ''' A date left at Nothing equals the default DateTime, which selects the overload without a
    ''' date.
    ''' </summary>
    Shared Function LoadList(ByRef ARCode As String, TenderType As Integer, Optional oDate As DateTime = Nothing) As List(Of DBSale)
        Dim lstSale As New List(Of DBSale)
        Dim lstToClean As New List(Of DBSale)
        If oDate = Nothing Then
            lstSale = LoadList(ARCode)
        Else
            lstSale = LoadList(ARCode, oDate)
        End If
        For Each oSale As DBSale In lstSale
            For Each oTender As DBTender In oSale.Tenders
                ' A sale is added once for each tender that matches the type and has a positive
                ' amount, so a sale paid twice with that type appears twice in the result.
                If oTender.Type = TenderType And oTender.Amount > 0 Then
                    lstToClean.Add(oSale)
                End If
            Next

        Next
        Return lstToClean

    End Function

    ''' <summary>
    ''' A blank DBSale is passed as the template record that DBTable.Load fills under this table's
    ''' name.
    ''' </summary>
    Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBSale
        'Call the shared sub to create the record.
        Dim oRecord As New DBSale
        Load = DBTable.Load(lstDBCondition, oRecord, DBName)
    End Function
    Public Function GetNewDBClass() As DBSale
        Return New DBSale
    End Function
    Public Function GetNewLstDBClass() As List(Of DBSale)
        Return New List(Of DBSale)
    End Function

    ''' <summary>
    ''' Uses the same blank-template approach as Load, but returns every matching row.
    ''' </summary>
    Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBSale)
        'Call the shared sub to create the record.
        Dim oRecord As New DBSale
        LoadList = DBTable.LoadList(lstDBCondition, oRecord, DBName)
    End Function


End Class
