Imports System.Data.OleDb
Imports CAP.Data

''' <summary>
''' Maps rows of the QPrice table, each holding a quantity, a price and a type code for an SL and
''' InvUID, and writes them back. The shared Load and LoadList methods pass condition lists and a
''' fresh instance to DBTable and cast the result. Save requests an insert query with no conditions,
''' while Update requests an update using the caller's conditions. Both then replace the @
''' placeholders with this object's values and execute the query on the connection from DBMgr.
''' </summary>
Public Class DBQtyPrice
    Inherits DBTable
    Const DBName As String = "QPrice"
    Public Property SL() As String
    Public Property Qty() As Decimal
    Public Property Price() As Decimal
    Public Property Type() As Char
    Public Property InvUID() As Integer

    ''' <summary>
    ''' SL defaults to "Empty" until Initalize or the caller sets it.
    ''' </summary>
    Public Sub New()
        Me.SL = "Empty"
    End Sub

    ''' <summary>
    ''' Fills each property through the base Read helper by column name; note that Type comes from
    ''' the QPType column.
    ''' </summary>
    Public Sub Initalize(ByVal pReader As OleDbDataReader)
        Read(Me.SL, pReader, "SL")
        Read(Me.Qty, pReader, "Qty")
        Read(Me.Price, pReader, "Price")
        Read(Me.Type, pReader, "QPType")
        Read(Me.InvUID, pReader, "InvUID")
        Exit Sub
    End Sub


    ''' <summary>
    ''' Looks up by SL, but clears the condition list before building the query, so the query is
    ''' always requested as an Insert whatever the lookup found.
    ''' </summary>
    Public Sub Save()
        Dim DBconditionList As New List(Of DBCondition)
        Dim dbcondition As New DBCondition("SL", "=", Me.SL, "Where")
        DBconditionList.Add(dbcondition)
        Dim DBLoad As DBQtyPrice = Load(DBconditionList)
        Dim bQueried As Boolean = False
        Dim sQuery As String = ""
        Dim DBMainConnector As OleDbConnection = DBMgr.getDBConnection.DBConnection
        DBconditionList.Clear()
        bQueried = DBLoad.bGetQuery(DBName, DBconditionList, sQuery, "Insert")

        If bQueried Then
            sQuery = DBTable.ReplaceLine(sQuery, "@SL", Me.SL)
            sQuery = DBTable.ReplaceLine(sQuery, "@Qty", Me.Qty)
            sQuery = DBTable.ReplaceLine(sQuery, "@Price", Me.Price)
            sQuery = DBTable.ReplaceLine(sQuery, "@QPType", Me.Type)
            sQuery = DBTable.ReplaceLine(sQuery, "@InvUID", Me.InvUID, True)
            Dim DBComm As New OleDbCommand(sQuery, DBMainConnector)
            DBComm.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' The same conditions are used to load the existing row and as the filter for the update, so
    ''' they must select exactly the rows meant to change; the new values all come from this object.
    ''' </summary>
    Public Sub Update(ByVal lstDBCondition As List(Of DBCondition))
        Dim DBLoad As DBQtyPrice = Load(lstDBCondition)
        Dim bQueried As Boolean = False
        Dim sQuery As String = ""
        Dim DBMainConnector As OleDbConnection = DBMgr.getDBConnection.DBConnection
        bQueried = DBLoad.bGetQuery(DBName, lstDBCondition, sQuery, "Update")

        If bQueried Then
            sQuery = DBTable.ReplaceLine(sQuery, "@SL", Me.SL)
            sQuery = DBTable.ReplaceLine(sQuery, "@Qty", Me.Qty)
            sQuery = DBTable.ReplaceLine(sQuery, "@Price", Me.Price)
            sQuery = DBTable.ReplaceLine(sQuery, "@QPType", Me.Type)
            sQuery = DBTable.ReplaceLine(sQuery, "@InvUID", Me.InvUID, True)

            Dim DBComm As New OleDbCommand(sQuery, DBMainConnector)
            DBComm.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Passes a fresh instance and the table name to DBTable.Load and casts the single result back.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBQtyPrice
        Dim dbClass As New DBQtyPrice
        Return CType(DBTable.Load(lstDBCondition, dbClass, DBName), DBQtyPrice)
    End Function
    Public Function GetNewDBClass() As DBQtyPrice
        Return New DBQtyPrice
    End Function
    Public Function GetNewLstDBClass() As List(Of DBQtyPrice)
        Return New List(Of DBQtyPrice)
    End Function
    ''' <summary>
    ''' Casts the base result to a typed list of QPrice rows.
    ''' </summary>
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBQtyPrice)
        Dim dbClass As New DBQtyPrice
        Return CType(DBTable.LoadList(lstDBCondition, dbClass, DBQtyPrice.DBName), List(Of DBQtyPrice))
    End Function
    ''' <summary>
    ''' Selects every QPrice row for one InvUID by passing a one-condition list to the list
    ''' overload.
    ''' </summary>
    Public Shared Function LoadList(ByVal InvUID As String) As List(Of DBQtyPrice)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim dbConditionx As New DBCondition("InvUID", "=", InvUID, "Where")
        lstDBCondition.Add(dbConditionx)
        LoadList = DBQtyPrice.LoadList(lstDBCondition)
    End Function
End Class
