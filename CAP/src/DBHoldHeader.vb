''' <summary>
''' Maps one row of the HoldHeader table onto a plain object and writes it back. Values come in from
''' an OLE DB reader through Initalize, and the shared Load overloads build a single Where condition
''' before handing off to the DBTable base. Save looks up the row by HoldUID to choose between
''' insert and update. It then fills placeholders in the SQL text returned by bGetQuery. Delete
''' removes the header and its HoldLine rows that share the same Reference. A HoldUID of -1 marks a
''' header that has not yet been numbered.
''' </summary>
Public Class DBHoldHeader
    Inherits DBTable

    Private Const DBName As String = "HoldHeader"

    Public Property Reference As String
    Public Property ARCode As String
    Public Property HoldDate As String
    Public Property Time As Integer
    Public Property TransType As Char
    Public Property spare As String
    Public Property POSDiscount As Double
    Public Property POSTaxCode As String
    Public Property Pulled As Char

    Public Property SCode As String

    Public Property SubTotal As Decimal
    Public Property Total As Decimal
    Public Property TaxCount As Integer
    ''' <summary>
    ''' Holds exactly three tax slots, created by the constructor, because Initalize and Save index
    ''' slots 0 to 2 without adding any.
    ''' </summary>
    Public Property Tax As New List(Of DBTax)

    Public Property Remarks As Char
    Public Property ItemCount As Integer
    Public Property TaxCode1 As Char
    Public Property TaxCode2 As Char
    Public Property TaxCode3 As Char
    Public Property Status As Char
    Public Property HoldUID As Integer


    ''' <summary>
    ''' Fills every field with a blank or zero so that a header that was never loaded can still be
    ''' saved. HoldUID is set to -1 so that Save assigns a new number.
    ''' </summary>
    Sub New()
        Reference = ""
        ARCode = ""
        HoldDate = ""
        Time = 0
        TransType = " "c
        spare = ""
        POSDiscount = 0
        POSTaxCode = ""
        Pulled = " "c
        SCode = ""
        SubTotal = 0
        Total = 0
        TaxCount = 0
        For nIndex = 1 To 3
            Dim pTax As New DBTax
            pTax.Rate = 0
            pTax.Amount = 0
            pTax.Tax = 0
            Tax.Add(pTax)
        Next
        Remarks = " "c
        ItemCount = 0
        Status = Chr(0)
        HoldUID = -1
        TaxCode1 = " "c
        TaxCode2 = " "c
        TaxCode3 = " "c
    End Sub

    ''' <summary>
    ''' Column names differ from property names in places, for example DateH becomes HoldDate and
    ''' TranType becomes TransType. The Tax list must already hold three entries: tax columns 1 to 3
    ''' go into slots 0 to 2.
    ''' </summary>
    Public Sub Initalize(ByRef pReader As System.Data.OleDb.OleDbDataReader)
        Reference = pReader.Item("Reference")
        ARCode = pReader.Item("ARCode")
        HoldDate = pReader.Item("DateH")
        Time = pReader.Item("TimeH")
        TransType = pReader.Item("TranType")
        spare = pReader.Item("spare")
        POSDiscount = pReader.Item("POSEditDiscount")
        POSTaxCode = pReader.Item("POSEditTaxCode")
        Pulled = pReader.Item("Pulled")
        SCode = pReader.Item("SCode")
        SubTotal = pReader.Item("SubTotal")
        Total = pReader.Item("Total")
        TaxCount = pReader.Item("TaxCount")
        For nIndex = 1 To 3
            Tax.Item(nIndex - 1).Rate = pReader.Item("TaxRate" & nIndex)
            Tax.Item(nIndex - 1).Amount = pReader.Item("TaxAmount" & nIndex)
            Tax.Item(nIndex - 1).Tax = pReader.Item("TaxTax" & nIndex)
            Tax.Item(nIndex - 1).Code = pReader.Item("TaxCode" & nIndex)
        Next
        Remarks = pReader.Item("Remarks")
        ItemCount = pReader.Item("ItemCount")
        Status = pReader.Item("Status")
        HoldUID = pReader.Item("HoldUID")
    End Sub

    Public Shared Function Load(pReference As String) As DBHoldHeader
        Dim lstDBCondition As New List(Of DBCondition)
        Dim pDBCondition As New DBCondition("Reference", "=", pReference, "Where")
        lstDBCondition.Add(pDBCondition)
        Return Load(lstDBCondition)
    End Function

    Public Shared Function Load(HoldUID As Integer) As DBHoldHeader
        Dim lstDBCondition As New List(Of DBCondition)
        Dim pDBCondition As New DBCondition("HoldUID", "=", HoldUID, "Where")
        lstDBCondition.Add(pDBCondition)
        Return Load(lstDBCondition)
    End Function


    ''' <summary>
    ''' Deletes the header before its HoldLine rows, using two separate commands. If the second
    ''' command fails, the lines stay behind without their header.
    ''' </summary>
    Public Sub Delete()
        Dim SQL As String = ""
        SQL = "Delete From HoldHeader Where Reference = ?"
        Dim cmd As New System.Data.OleDb.OleDbCommand(SQL, Data.DBMgr.getDBConnection.DBConnection)
        cmd.Parameters.AddWithValue("@Reference", Reference)
        cmd.ExecuteNonQuery()
        SQL = "Delete From HoldLine Where Reference = ?"
        cmd = New System.Data.OleDb.OleDbCommand(SQL, Data.DBMgr.getDBConnection.DBConnection)
        cmd.Parameters.AddWithValue("@Reference", Reference)
        cmd.ExecuteNonQuery()

    End Sub


    Public Sub Save()
        Dim lstDBCondition As New List(Of DBCondition)
        Dim pDBCondition As New DBCondition("HoldUID", "=", HoldUID, "Where")
        lstDBCondition.Add(pDBCondition)
        ' The existing row is found by HoldUID, not by Reference. An empty Reference on the loaded
        ' instance is taken to mean that no row matched.
        Dim pDBTable As DBHoldHeader = Load(lstDBCondition)
        Dim pDBConnection As System.Data.OleDb.OleDbConnection = Data.DBMgr.getDBConnection.DBConnection
        Dim pAdapter As System.Data.OleDb.OleDbCommand
        Dim pResult As Boolean = False
        Dim SQL As String = ""
        If pDBTable.Reference = "" Then
            ' Only headers that were never numbered get a new HoldUID. A header that keeps a
            ' caller-set HoldUID is inserted under that value.
            If HoldUID = -1 Then
                'Need to Get Auto Number
                Dim SQL2 As String = "SELECT Max(HoldUID) as LastHoldUID FROM HoldHeader"
                Dim cmd As System.Data.OleDb.OleDbCommand = New System.Data.OleDb.OleDbCommand(SQL2, pDBConnection)
                Dim reader As System.Data.OleDb.OleDbDataReader
                reader = cmd.ExecuteReader
                If reader.Read Then
                    Try
                        ' On an empty table Max returns a null, the cast to Integer throws, and
                        ' HoldUID falls back to -1, so the first header gets 0. If the largest
                        ' value is 41, the new HoldUID is 42.
                        HoldUID = reader.Item("LastHoldUID")
                    Catch ex As Exception
                        HoldUID = -1
                    End Try
                    HoldUID = HoldUID + 1
                    ' Appends the new number to the trimmed Reference, so "H " with HoldUID 42
                    ' becomes "H42".
                    Reference = Trim(Reference) & HoldUID
                End If
                reader.Close()
            End If
            ' An insert needs no Where condition, so the list used for the lookup is emptied
            ' first.
            lstDBCondition.Clear()
            pResult = pDBTable.bGetQuery(DBName, lstDBCondition, SQL, "Insert")
        Else
            ' Keeps the stored HoldUID so the @HoldUID placeholder targets the existing row.
            HoldUID = pDBTable.HoldUID
            pResult = pDBTable.bGetQuery(DBName, lstDBCondition, SQL, "Update")
        End If
        ' Placeholders are replaced by text substitution in SQL built by bGetQuery, and no command
        ' parameters are used. Each placeholder name must match the template exactly.
        If pResult Then
            SQL = ReplaceLine(SQL, "@Reference", Reference, False)
            SQL = ReplaceLine(SQL, "@ARCode", ARCode, False)
            SQL = ReplaceLine(SQL, "@DateH", HoldDate, False)
            SQL = ReplaceLine(SQL, "@TimeH", Time, False)
            SQL = ReplaceLine(SQL, "@TranType", TransType, False)
            SQL = ReplaceLine(SQL, "@spare", spare, False)
            SQL = ReplaceLine(SQL, "@POSEditDiscount", POSDiscount, False)
            SQL = ReplaceLine(SQL, "@POSEditTaxCode", POSTaxCode, False)

            SQL = ReplaceLine(SQL, "@Pulled", Pulled, False)
            SQL = ReplaceLine(SQL, "@SCode", SCode, False)
            SQL = ReplaceLine(SQL, "@SubTotal", SubTotal, False)
            SQL = ReplaceLine(SQL, "@Total", Total, True)
            ' This local shadows the TaxCount property and counts only slots whose Amount is above
            ' zero. For example, amounts of 5, 0 and 2 store 2.
            Dim TaxCount As Integer = 0
            For nIndex = 0 To 2
                Dim nCounter As Integer = nIndex + 1
                If Tax(nIndex).Amount > 0 Then
                    TaxCount = TaxCount + 1
                End If
                SQL = ReplaceLine(SQL, "@TaxRate" & nCounter, Tax(nIndex).Rate, False)
                SQL = ReplaceLine(SQL, "@TaxAmount" & nCounter, Tax(nIndex).Amount, False)
                SQL = ReplaceLine(SQL, "@TaxTax" & nCounter, Tax(nIndex).Tax, False)
                SQL = ReplaceLine(SQL, "@TaxCode" & nCounter, Tax(nIndex).Code, False)
            Next
            SQL = ReplaceLine(SQL, "@TaxCount", TaxCount, False)
            ' Taxed depends only on the first slot, so a header taxed only in slot 2 or 3 is
            ' stored as "N".
            If Tax(0).Amount > 0 Then
                SQL = ReplaceLine(SQL, "@Taxed", "Y", False)
            Else
                SQL = ReplaceLine(SQL, "@Taxed", "N", False)
            End If
            SQL = ReplaceLine(SQL, "@Remarks", Remarks, False)
            SQL = ReplaceLine(SQL, "@ItemCount", ItemCount, False)
            SQL = ReplaceLine(SQL, "@Status", Status, False)
            SQL = ReplaceLine(SQL, "@TaxCode1", TaxCode1, False)
            SQL = ReplaceLine(SQL, "@TaxCode2", TaxCode2, False)
            SQL = ReplaceLine(SQL, "@TaxCode3", TaxCode3, False)

            SQL = ReplaceLine(SQL, "@HoldUID", HoldUID, True)
            pAdapter = New System.Data.OleDb.OleDbCommand(SQL, pDBConnection)
            pAdapter.CommandType = System.Data.CommandType.Text
            pAdapter.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' The ByRef list is passed straight through to DBTable.Load together with a fresh instance and
    ''' the table name.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBHoldHeader
        Return DBTable.Load(lstDBCondition, New DBHoldHeader, DBName)
    End Function

    Public Function GetNewDBClass() As DBHoldHeader
        Return New DBHoldHeader
    End Function

    Public Function GetNewLstDBClass() As List(Of DBHoldHeader)
        Return New List(Of DBHoldHeader)
    End Function

    ''' <summary>
    ''' Returns every row that matches the conditions, using the same base mechanism as Load.
    ''' </summary>
    Public Shared Function LoadList(lstDBCondition As List(Of DBCondition)) As List(Of DBHoldHeader)
        Return DBTable.LoadList(lstDBCondition, New DBHoldHeader, DBName)
    End Function

End Class
