Imports System.Data.OleDb

''' <summary>
''' One CardRef row, identified by its Invoice and TenderID pair. Initalize fills it from a reader,
''' and Save inserts it or updates it depending on whether that pair already exists.
''' </summary>
Public Class DBCardRef
       Inherits DBTable

       ''' <summary>
       ''' The table name given to bGetQuery and to the base Load and LoadList.
       ''' </summary>
       Private Const DBName As String = "CardRef"

       Public Property Invoice As String
       Public Property TenderID As String
       Public Property RefNo As String
       Public Property AuthCode As String
       Public Property AcqRefData As String
       Public Property ProcessData As String
       Public Property Balance As Decimal
       Public Property TenderIndex As Integer
       Public Property Spare As Decimal
       Public Property Spare1 As String
       Public Property Spare2 As String
       Public Property Spare3 As String
       Public Property Spare4 As String
       Public Property Method As String
       Public Property Label As String
       Public Property AID As String
       Public Property IAD As String
       Public Property TSI As String
       Public Property ARC As String
       Public Property CVM As String

       ''' <summary>
       ''' A new instance counts as not stored. Save uses this status on the object Load returns to
       ''' choose between Insert and Update.
       ''' </summary>
       Public Sub New()
           Me.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase
       End Sub

       ''' <summary>
       ''' Copies each column into the property of the same name, then marks the record as stored.
       ''' </summary>
       Public Sub Initalize(ByRef pReader As OleDb.OleDbDataReader)
           Read(Invoice, pReader, "Invoice")
           Read(TenderID, pReader, "TenderID")
           Read(RefNo, pReader, "RefNo")
           Read(AuthCode, pReader, "AuthCode")
           Read(AcqRefData, pReader, "AcqRefData")
           Read(ProcessData, pReader, "ProcessData")
           Read(Balance, pReader, "Balance")
           Read(TenderIndex, pReader, "TenderIndex")
           Read(Spare, pReader, "Spare")
           Read(Spare1, pReader, "Spare1")
           Read(Spare2, pReader, "Spare2")
           Read(Spare3, pReader, "Spare3")
           Read(Spare4, pReader, "Spare4")
           Read(Method, pReader, "Method")
           Read(Label, pReader, "Label")
           Read(AID, pReader, "AID")
           Read(IAD, pReader, "IAD")
           Read(TSI, pReader, "TSI")
           Read(ARC, pReader, "ARC")
           Read(CVM, pReader, "CVM")
           Me.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase

       End Sub

       Public Sub Save()
           Dim lstDBCondition As New List(Of DBCondition)
           Dim dBCondition As New DBCondition("Invoice", "=", Invoice, "Where")
           lstDBCondition.Add(dBCondition)
           dBCondition = New DBCondition("TenderID", "=", TenderID, "And")
           lstDBCondition.Add(dBCondition)
           ' Looks up an existing row for the same Invoice and TenderID.
           Dim cnt As DBCardRef = Load(lstDBCondition)
           Dim bQueryGenerated As Boolean = False
           Dim sqlText As String = ""
           Dim sqlCmd As System.Data.OleDb.OleDbCommand
           Dim sqlConn As System.Data.OleDb.OleDbConnection = Data.DBMgr.getDBConnection.DBConnection

           If cnt.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordNotInDatabase Then
               lstDBCondition.Clear()
               ' An Insert takes no Where clause, so the conditions are cleared. An Update keeps
               ' the Invoice and TenderID conditions so it targets only that row.
               bQueryGenerated = cnt.bGetQuery(DBName, lstDBCondition, sqlText, "Insert")
           Else
               bQueryGenerated = cnt.bGetQuery(DBName, lstDBCondition, sqlText, "Update")
           End If
           ' If no query text was generated, nothing is written and no error is raised.
           If bQueryGenerated Then
               ' Each @ placeholder in the generated text is replaced by the matching property
               ' value. Only the last call, for CVM, passes True.
               sqlText = ReplaceLine(sqlText, "@Invoice", Invoice, False)
               sqlText = ReplaceLine(sqlText, "@TenderID", TenderID, False)
               sqlText = ReplaceLine(sqlText, "@RefNo", RefNo, False)
               sqlText = ReplaceLine(sqlText, "@AuthCode", AuthCode, False)
               sqlText = ReplaceLine(sqlText, "@AcqRefData", AcqRefData, False)
               sqlText = ReplaceLine(sqlText, "@ProcessData", ProcessData, False)
               sqlText = ReplaceLine(sqlText, "@Balance", Balance, False)
               sqlText = ReplaceLine(sqlText, "@TenderIndex", TenderIndex, False)
               sqlText = ReplaceLine(sqlText, "@Spare", Spare, False)
               sqlText = ReplaceLine(sqlText, "@Spare1", Spare1, False)
               sqlText = ReplaceLine(sqlText, "@Spare2", Spare2, False)
               sqlText = ReplaceLine(sqlText, "@Spare3", Spare3, False)
               sqlText = ReplaceLine(sqlText, "@Spare4", Spare4, False)
               sqlText = ReplaceLine(sqlText, "@Method", Method, False)
               sqlText = ReplaceLine(sqlText, "@Label", Label, False)
               sqlText = ReplaceLine(sqlText, "@AID", AID, False)
               sqlText = ReplaceLine(sqlText, "@IAD", IAD, False)
               sqlText = ReplaceLine(sqlText, "@TSI", TSI, False)
               sqlText = ReplaceLine(sqlText, "@ARC", ARC, False)
               sqlText = ReplaceLine(sqlText, "@CVM", CVM, True)

               ' Runs on the shared connection from DBMgr as plain text.
               sqlCmd = New System.Data.OleDb.OleDbCommand(sqlText, sqlConn)
               sqlCmd.CommandType = CommandType.Text
               sqlCmd.ExecuteNonQuery()
           End If
       End Sub

       ''' <summary>
       ''' Passes a blank instance and the table name to the base Load.
       ''' </summary>
       Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBCardRef
           Dim dtmDBTable As New DBCardRef
           Return Load(lstDBCondition, dtmDBTable, DBName)
       End Function

       ''' <summary>
       ''' Returns a blank instance, not yet in the database.
       ''' </summary>
       Public Function GetNewDBClass() As DBCardRef
           Return New DBCardRef
       End Function

       ''' <summary>
       ''' Returns a new empty list of this type.
       ''' </summary>
       Public Function GetNewLstDBClass() As List(Of DBCardRef)
           Return New List(Of DBCardRef)
       End Function

       ''' <summary>
       ''' Same as Load, but returns every matching row as a list.
       ''' </summary>
       Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBCardRef)
           Dim dtmDBTable As New DBCardRef
           Return LoadList(lstDBCondition, dtmDBTable, DBName)
       End Function
   End Class
