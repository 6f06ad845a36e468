Imports System.Data.OleDb
Public Class DBSerialReturn
    Inherits DBTable

#Region "Members"
    'DatabaseTable
    Const DBName As String = "SerialReturn"
#End Region
#Region "Primary Key"

#End Region
#Region "Field Members"
    Public Property SerialNumber As String
    Public Property InvUID As Int32
    Public Property SoldInvoice As String
    Public Property SoldLineNum As Int32
    Public Property RetInvoice As String
    Public Property RetLineNum As Int32
    Public Property Counter As Int32
#End Region
#Region "Constructor"
    Public Sub New()
        ' Defaults mirror the other tables. "Empty" marks a serial number that was never set or
        ' read.
        SerialNumber = "Empty"
        InvUID = 0
        SoldInvoice = ""
        SoldLineNum = 0
        RetInvoice = ""
        RetLineNum = 0
        Counter = 0
    End Sub
#End Region
#Region "File Access"
    ''' <summary>
    ''' Reads every column through the inherited Read helper, in the same order as the placeholders
    ''' in Save.
    ''' </summary>
    Public Sub Initalize(ByVal pReader As OleDbDataReader)
        Read(SerialNumber, pReader, "SerialNumber")
        Read(InvUID, pReader, "InvUID")
        Read(SoldInvoice, pReader, "SoldInvoice")
        Read(SoldLineNum, pReader, "SoldLineNum")
        Read(RetInvoice, pReader, "RetInvoice")
        Read(RetLineNum, pReader, "RetLineNum")
        Read(Counter, pReader, "Counter")
    End Sub

#End Region
   
#Region "File Access"
    ''' <summary>
    ''' Always inserts a new row. Nothing is looked up first, so each call adds another record, even
    ''' for a serial number saved before.
    ''' </summary>
    Public Function Save() As SaveResult
        Try
            Dim lstDBCondition As New List(Of DBCondition)
            ' A fresh instance is used only to call bGetQuery. Its own field values are never
            ' written.
            Dim dbCheckDBInit As New DBSerialReturn
            Dim bSuccess As Boolean = False
            Dim sCommand As String = ""

            Dim ocmdRequest As OleDbCommand
            Dim oconPOS As OleDbConnection = Data.DBMgr.getDBConnection().DBConnection
            ' The condition list stays empty because an insert has no Where clause.
            bSuccess = dbCheckDBInit.bGetQuery(DBName, lstDBCondition, sCommand, "Insert")

            If bSuccess Then
                sCommand = ReplaceLine(sCommand, "@SerialNumber", SerialNumber, False)
                sCommand = ReplaceLine(sCommand, "@InvUID", InvUID, False)
                sCommand = ReplaceLine(sCommand, "@SoldInvoice", SoldInvoice, False)
                sCommand = ReplaceLine(sCommand, "@SoldLineNum", SoldLineNum, False)
                sCommand = ReplaceLine(sCommand, "@RetInvoice", RetInvoice, False)
                sCommand = ReplaceLine(sCommand, "@RetLineNum", RetLineNum, False)
                sCommand = ReplaceLine(sCommand, "@SoldInvoice", SoldInvoice, False)
                sCommand = ReplaceLine(sCommand, "@Counter", Counter, False)
                ocmdRequest = New OleDbCommand(sCommand, oconPOS)
                ' This inner handler catches any failure of the write itself and reports a generic
                ' database error. The outer handler catches only OleDb errors from earlier steps,
                ' such as getting the connection or building the query.
                Try
                    ocmdRequest.ExecuteNonQuery()
                    Return SaveResult.Success
                Catch ex As Exception
                    ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Database", "", PresentationModel.ErrorType.Critical)
                    Return SaveResult.Failed
                End Try
            Else
                ' A false result from bGetQuery is treated as a problem with the query
                ' definitions, so nothing is written and Failed is returned.
                ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Queries.xml", "Get Latest Update", PresentationModel.ErrorType.Critical)
                Return SaveResult.Failed
            End If
        Catch ex As OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "Check that your database is running", PresentationModel.ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function

#End Region

End Class
