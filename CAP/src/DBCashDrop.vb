Imports System.Data.Oledb
Public Class DBCashDrop
    Inherits DBTable

#Region "Members"
    'DatabaseTable
    Const DBName As String = "CashDrop"
#End Region

#Region "Primary Key"

#End Region

#Region "Field Members"
    Public Property DateTrans() As String
    Public Property SaleID() As Integer
    Public Property SCode() As String
    Public Property Station() As Integer
    Public Property Amount() As Decimal
    Public Property TransType() As Char
    Public Property Spare1() As Integer
    Public Property Spare2() As String
#End Region

#Region "Constructor"

    Public Sub New()
        ' Every new object starts as not stored. Initalize flips this flag, and Save reads it on
        ' the object that Load returns.
        InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase
    End Sub

#End Region

#Region "File Access"

    ''' <summary>
    ''' Column names must match the table exactly. The transaction type column is spelled TransTYPE
    ''' both here and in the placeholder Save fills.
    ''' </summary>
    Public Sub Initalize(ByRef pReader As OleDbDataReader)
        Read(DateTrans, pReader, "DateTrans")
        Read(SaleID, pReader, "SaleID")
        Read(SCode, pReader, "SCode")
        Read(Station, pReader, "Station")
        Read(Amount, pReader, "Amount")
        Read(TransType, pReader, "TransTYPE")
        Read(Spare1, pReader, "Spare1")
        Read(Spare2, pReader, "Spare2")

        ' Set only after every field has been read, marking the object as backed by a stored row.
        InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase

    End Sub

    ''' <summary>
    ''' Saves by SaleID, inserting or updating as needed. It looks up the current row, builds an
    ''' insert or update query and fills that query's placeholders with this object's values.
    ''' Example: saving SaleID 42 when no row exists inserts one; saving it again updates the row
    ''' where SaleID = 42.
    ''' </summary>
    Public Sub Save() 'Save now auto updates records
        Dim oLstDBc As New List(Of DBCondition)
        Dim oDBC As DBCondition
        oDBC = New DBCondition("SaleID", "=", SaleID, "Where")
        oLstDBc.Add(oDBC)

        Dim DBChk As DBCashDrop
        DBChk = DBCashDrop.Load(oLstDBc)

        Dim bSuccess As Boolean = False
        Dim sCommand As String = ""

        Dim ocmdRequest As OleDbCommand
        Dim oconPOS As OleDbConnection = Data.DBMgr.getDBConnection().DBConnection

        If DBChk.InDatabaseStatus = DBCashDrop.RecordInDatabaseStatus.RecordNotInDatabase Then
            ' An insert needs no Where clause, so the SaleID condition is dropped here. The update
            ' branch keeps it so that only the existing row is targeted.
            oLstDBc.Clear()
            bSuccess = DBChk.bGetQuery(DBName, oLstDBc, sCommand, "Insert")
        Else
            bSuccess = DBChk.bGetQuery(DBName, oLstDBc, sCommand, "Update")
        End If

        ' If no query could be built, the method returns without writing or reporting anything.
        If bSuccess Then
            sCommand = ReplaceLine(sCommand, "@DateTrans", DateTrans, False)
            sCommand = ReplaceLine(sCommand, "@SaleID", SaleID, False)
            sCommand = ReplaceLine(sCommand, "@SCode", SCode, False)
            sCommand = ReplaceLine(sCommand, "@Station", Station, False)
            sCommand = ReplaceLine(sCommand, "@Amount", Amount, False)
            sCommand = ReplaceLine(sCommand, "@TransTYPE", TransType, False)
            sCommand = ReplaceLine(sCommand, "@Spare1", Spare1, False)
            ' The last placeholder is the only one passed True as ReplaceLine's final argument.
            sCommand = ReplaceLine(sCommand, "@Spare2", Spare2, True)


            ocmdRequest = New OleDbCommand(sCommand, oconPOS)
            ocmdRequest.CommandType = CommandType.Text
            ' Runs on the shared connection from DBMgr with no handler here, so database errors
            ' reach the caller.
            ocmdRequest.ExecuteNonQuery()
        End If
    End Sub

    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBCashDrop
        Dim oFB As New DBCashDrop
        Return DBTable.Load(lstDBCondition, oFB, DBName)
    End Function
#End Region
#Region "New"
    Public Function GetNewDBClass() As DBCashDrop
        Return New DBCashDrop
    End Function
    Public Function GetNewLstDBClass() As List(Of DBCashDrop)
        Return New List(Of DBCashDrop)
    End Function
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBCashDrop)
        Dim oDB As New DBCashDrop
        Return DBTable.LoadList(lstDBCondition, oDB, DBName)
    End Function
#End Region

End Class
