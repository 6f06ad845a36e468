Imports System.IO.Path
Imports System.Xml
Imports Ionic.Zip
Imports System.Security.Cryptography
Imports SaveResult = CAP.DBTable.SaveResult
Imports System.Data.OleDb
Imports CAP.Data
Imports CAP.PresentationModel

''' <summary>
''' Maps one row of the TrackInv table; rows are read through the shared DBTable load helpers and
''' written by filling the placeholders of an insert template that bGetQuery supplies.
''' </summary>
Public Class DBTrackInv
    Inherits DBTable

    ''' <summary>
    ''' Passed both to bGetQuery and to the DBTable load helpers, so it chooses the query template
    ''' and the table that is read.
    ''' </summary>
    Private Const DBName As String = "TrackInv"

    Public Property Store As Integer
    Public Property Invoice As String
    Public Property ApplyTo As String
    Public Property TransDate As String
    Public Property Amount As Decimal
    Public Property ARCode As String
    Public Property PaidInFull As Char
    Public Property Poll As Char
    Public Property StoreApply2 As String
    Public Property Spare As String

    ''' <summary>
    ''' A record saved without assigning anything still carries Invoice "Empty" and Poll "Y", not
    ''' blanks.
    ''' </summary>
    Public Sub New()
        Store = 0
        Invoice = "Empty"
        ApplyTo = ""
        TransDate = ""
        Amount = 0D
        ARCode = ""
        PaidInFull = ""
        Poll = "Y"
        StoreApply2 = ""
        Spare = ""
    End Sub

    ''' <summary>
    ''' Fills every property from the reader's current row by column name through the inherited Read
    ''' overloads, so the reader must already be positioned on a row and these names must match the
    ''' table's columns.
    ''' </summary>
    Public Sub Initalize(pReader As OleDbDataReader)
        Read(Store, pReader, "STORE")
        Read(Invoice, pReader, "Invoice")
        Read(ApplyTo, pReader, "ApplyTo")
        Read(TransDate, pReader, "TransDate")
        Read(Amount, pReader, "AMOUNT")
        Read(ARCode, pReader, "ARCode")
        Read(PaidInFull, pReader, "PaidInFull")
        Read(Poll, pReader, "Poll")
        Read(StoreApply2, pReader, "StoreApply2")
        Read(Spare, pReader, "Spare")
    End Sub
    ''' <summary>
    ''' Saves in list order; the SaveResult of each Save is not checked, so later rows are still
    ''' attempted after one fails.
    ''' </summary>
    Public Shared Sub SaveList(ByRef lstTrackInv As List(Of DBTrackInv))
        For Each oTrackInv As DBTrackInv In lstTrackInv
            oTrackInv.Save()
        Next
    End Sub

    ''' <summary>
    ''' Only ever builds an "Insert" query, so no existing-row check is made here, unlike
    ''' DBWorkOrder.Save.
    ''' </summary>
    Public Function Save() As SaveResult
        Try
            Dim lstDBCondition As New List(Of DBCondition)
            ' The fresh instance only fetches the query template, and the condition list stays
            ' empty because an insert takes no Where clause.
            Dim oDBTrackInv As New DBTrackInv
            Dim bCanCreateQuery As Boolean = False
            Dim sQuery As String = ""

            Dim oCommand As OleDbCommand
            Dim odb As OleDbConnection = DBMgr.getDBConnection.DBConnection()

            ' When bGetQuery returns False, the Else branch reports a Queries.xml problem and
            ' returns Failed without touching the database.
            bCanCreateQuery = oDBTrackInv.bGetQuery(DBName, lstDBCondition, sQuery, "Insert")
            If bCanCreateQuery Then
                sQuery = ReplaceLine(sQuery, "@STORE", Store) 'db? dont trim
                sQuery = ReplaceLine(sQuery, "@Invoice", Invoice)
                sQuery = ReplaceLine(sQuery, "@ApplyTo", ApplyTo)
                sQuery = ReplaceLine(sQuery, "@TransDate", TransDate)
                sQuery = ReplaceLine(sQuery, "@AMOUNT", Amount)
                sQuery = ReplaceLine(sQuery, "@ARCode", ARCode) 'db? dont trim
                sQuery = ReplaceLine(sQuery, "@PaidInFull", PaidInFull)
                sQuery = ReplaceLine(sQuery, "@Poll", Poll)
                sQuery = ReplaceLine(sQuery, "@StoreApply2", StoreApply2)
                sQuery = ReplaceLine(sQuery, "@Spare", Spare, True)
                ' Using disposes only the command; the connection obtained from DBMgr is left as
                ' it is.
                oCommand = New OleDbCommand(sQuery, odb)
                Using oCommand
                    oCommand.ExecuteNonQuery()
                End Using
                Return SaveResult.Success
            Else
                ErrorHandlerContainer.ErrorHandler.ShowError("There was a problem with the Queries.xml", "Get Latest Update", ErrorType.Critical)
                Return SaveResult.Failed
            End If
        Catch ex As OleDbException
            ErrorHandlerContainer.ErrorHandler.ShowError(ex.ToString, "Check that your database is running", ErrorType.Critical)
            Return SaveResult.Failed
        End Try
    End Function
    ''' <summary>
    ''' Trims the code before matching, so " A100 " finds rows stored as "A100".
    ''' </summary>
    Public Shared Shadows Function LoadList(ByRef ARCode As String) As List(Of DBTrackInv)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim oDBCondition As DBCondition
        oDBCondition = New DBCondition("ARCode", "=", Trim(ARCode), "Where")
        lstDBCondition.Add(oDBCondition)

        Return LoadList(lstDBCondition)
    End Function

    ''' <summary>
    ''' The date becomes eight-digit text, e.g. month 3 day 5 ends in "0305"; the strict "&gt;"
    ''' leaves out rows on that day itself, and text ordering follows date ordering only while
    ''' TransDate holds this same form.
    ''' </summary>
    Public Shared Shadows Function LoadList(ByRef ARCode As String, ByVal oDate As Date) As List(Of DBTrackInv)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim oDBCondition As DBCondition
        oDBCondition = New DBCondition("ARCode", "=", Trim(ARCode), "Where")
        lstDBCondition.Add(oDBCondition)

        oDBCondition = New DBCondition("TransDate", ">", oDate.ToString("yyyyMMdd"), "And")
        lstDBCondition.Add(oDBCondition)
        Return LoadList(lstDBCondition)
    End Function


    ''' <summary>
    ''' Matches on the trimmed invoice and returns DBTable.Load's result without the CType used in
    ''' the list-based overload.
    ''' </summary>
    Public Shared Shadows Function Load(ByRef Invoice As String) As DBTrackInv
        Dim oDBTrackInv As New DBTrackInv
        Dim lstDBCondition As New List(Of DBCondition)
        Dim oDBCondition As DBCondition

        oDBCondition = New DBCondition("Invoice", "=", Trim(Invoice), "Where")
        lstDBCondition.Add(oDBCondition)

        Return DBTable.Load(lstDBCondition, oDBTrackInv, DBName)
    End Function

    ''' <summary>
    ''' Passes a fresh instance together with DBName to DBTable.Load, then casts the result to
    ''' DBTrackInv.
    ''' </summary>
    Public Shared Shadows Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBTrackInv
        Dim oDBTrackInv As New DBTrackInv
        Return CType(DBTable.Load(lstDBCondition, oDBTrackInv, DBName), DBTrackInv)
    End Function

    Public Function GetNewDBClass() As DBTrackInv
        Return New DBTrackInv
    End Function

    Public Function GetNewLstDBClass() As List(Of DBTrackInv)
        Return New List(Of DBTrackInv)
    End Function

    ''' <summary>
    ''' Takes the list ByVal, unlike the ByRef overloads that delegate to it, and assumes
    ''' DBTable.LoadList returns a List(Of DBTrackInv).
    ''' </summary>
    Public Shared Shadows Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBTrackInv)
        Dim oDBTrackInv As New DBTrackInv
        Return CType(DBTable.LoadList(lstDBCondition, oDBTrackInv, DBName), List(Of DBTrackInv))
    End Function

End Class
