Imports System.IO.Path
Imports Ionic.Zip
Imports System.Security.Cryptography
Imports SaveResult = CAP.DBTable.SaveResult
Imports System.Data.OleDb
Imports CAP.Data

''' <summary>
''' Maps one WorkOrder row keyed by holdUID; Save picks insert or update by first loading any
''' existing row with the same key.
''' </summary>
Public Class DBWorkOrder
    Inherits DBTable

    ''' <summary>
    ''' Passed to bGetQuery and to the DBTable load helpers.
    ''' </summary>
    Private Const DBName As String = "WorkOrder"

    Public Property holdUID As Integer
    Public Property ARCode As String
    Public Property Reference As String
    Public Property Ship As Integer
    Public Property TaskInfo As String
    Public Property DateStart As String
    Public Property DatePromised As String
    Public Property TimePromised As Integer
    Public Property DateCompleted As String
    Public Property TimeCompleted As Integer
    Public Property Comments As String
    Public Property DatePickup As String
    Public Property SaleID As Integer
    Public Property Description As String
    Public Property Status As Char

    ''' <summary>
    ''' A new object starts as not in the database, which is what makes Save choose Insert when no
    ''' stored row is found.
    ''' </summary>
    Public Sub New()
        InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase
    End Sub

    ''' <summary>
    ''' Assigns raw reader values with implicit conversion, so the reader must be on a row and each
    ''' column must hold a value convertible to its property's type; DBNull makes the assignment
    ''' throw.
    ''' </summary>
    Public Sub Initalize(reader As OleDbDataReader)
        holdUID = reader.Item("holdUID")
        ARCode = reader.Item("ARCode")
        Reference = reader.Item("Reference")
        Ship = reader.Item("Ship")
        TaskInfo = reader.Item("TaskInfo")
        DateStart = reader.Item("DateStart")
        DatePromised = reader.Item("DatePromised")
        TimePromised = reader.Item("TimePromised")
        DateCompleted = reader.Item("DateCompleted")
        TimeCompleted = reader.Item("TimeCompleted")
        Comments = reader.Item("Comments")
        DatePickup = reader.Item("DatePickup")
        SaleID = reader.Item("SaleID")
        Description = reader.Item("Description")
        Status = reader.Item("Status")
    End Sub

    ''' <summary>
    ''' Upsert by holdUID: e.g. with holdUID 42 and a stored row found, an Update is built with the
    ''' condition holdUID = "42"; with no row found, an Insert is built.
    ''' </summary>
    Public Sub Save()
        Dim oCriteriaList As New List(Of DBCondition)
        Dim oDBWorkOrder As DBWorkOrder = Load(holdUID)
        Dim bCanCreateQuery As Boolean = False
        Dim sQuery As String = ""
        Dim oDBCondition As DBCondition
        If oDBWorkOrder Is Nothing Then
            oDBWorkOrder = New DBWorkOrder
        End If

        Dim oCommand As OleDbCommand
        Dim odb As OleDbConnection = DBMgr.getDBConnection.DBConnection()

        ' The status of the loaded copy decides the query, not Me's own InDatabaseStatus.
        If oDBWorkOrder.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase Then
            oCriteriaList.Clear()
            bCanCreateQuery = oDBWorkOrder.bGetQuery(DBName, oCriteriaList, sQuery, "Insert")
        Else
            oCriteriaList.Clear()
            oDBCondition = New DBCondition("holdUID", "=", CStr(holdUID), "Where")
            oCriteriaList.Add(oDBCondition)
            bCanCreateQuery = oDBWorkOrder.bGetQuery(DBName, oCriteriaList, sQuery, "Update")
        End If

        ' When no template can be built nothing is written and nothing is reported; with no Try
        ' here, an OleDbException from ExecuteNonQuery reaches the caller.
        If bCanCreateQuery Then
            sQuery = ReplaceLine(sQuery, "@holdUID", holdUID)
            ' Only ARCode and Description are trimmed before substitution; the other strings go in
            ' as stored.
            sQuery = ReplaceLine(sQuery, "@ARCode", Trim(ARCode))
            sQuery = ReplaceLine(sQuery, "@Reference", Reference)
            sQuery = ReplaceLine(sQuery, "@Ship", Ship)
            sQuery = ReplaceLine(sQuery, "@TaskInfo", TaskInfo)
            sQuery = ReplaceLine(sQuery, "@DateStart", DateStart)
            sQuery = ReplaceLine(sQuery, "@DatePromised", DatePromised)
            sQuery = ReplaceLine(sQuery, "@TimePromised", TimePromised)
            sQuery = ReplaceLine(sQuery, "@DateCompleted", DateCompleted)
            sQuery = ReplaceLine(sQuery, "@TimeCompleted", TimeCompleted)
            sQuery = ReplaceLine(sQuery, "@Comments", Comments)
            sQuery = ReplaceLine(sQuery, "@DatePickup", DatePickup)
            sQuery = ReplaceLine(sQuery, "@SaleID", SaleID)
            sQuery = ReplaceLine(sQuery, "@Description", Trim(Description))
            ' Like @Spare in DBTrackInv, the last placeholder is filled with the extra True
            ' argument.
            sQuery = ReplaceLine(sQuery, "@Status", Status, True)
            oCommand = New OleDbCommand(sQuery, odb)
            Using oCommand
                oCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The key is compared as text, e.g. 42 becomes "42".
    ''' </summary>
    Public Shared Shadows Function Load(ByRef HoldUID As Integer) As DBWorkOrder
        Dim lstDBCondition As New List(Of DBCondition)
        Dim oDBCondition As DBCondition

        oDBCondition = New DBCondition("holdUID", "=", CStr(HoldUID), "Where")
        lstDBCondition.Add(oDBCondition)

        Return Load(lstDBCondition)
    End Function

    Public Function GetNewDBClass() As DBWorkOrder
        Return New DBWorkOrder
    End Function

    Public Function GetNewLstDBClass() As List(Of DBWorkOrder)
        Return New List(Of DBWorkOrder)
    End Function

    ''' <summary>
    ''' Casts the base result, which is Nothing when Save's lookup finds no row.
    ''' </summary>
    Public Shared Shadows Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBWorkOrder
        Dim oDBWorkOrder As New DBWorkOrder
        Return CType(DBTable.Load(lstDBCondition, oDBWorkOrder, DBName), DBWorkOrder)
    End Function

    ''' <summary>
    ''' Casts the base list result to List(Of DBWorkOrder).
    ''' </summary>
    Public Shared Shadows Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBWorkOrder)
        Dim oDBWorkOrder As New DBWorkOrder
        Return CType(DBTable.LoadList(lstDBCondition, oDBWorkOrder, DBName), List(Of DBWorkOrder))
    End Function
End Class
