Imports System.Data.OleDb
Imports CAP.Data

''' <summary>
''' Maps rows of the PromoPrices table to promotion records, writes them back, and computes a
''' promoted price from a record's change type. The shared Load and LoadList methods build
''' DBCondition lists and pass them to DBTable with a fresh instance and the table name, then cast
''' the result back. Every Save overload ends in Save(list). Save(list) first loads a matching row.
''' It chooses an insert when the loaded object's Dept is still the constructor's "Empty" marker and
''' an update otherwise, then replaces the query's placeholders with this object's fields and runs
''' it. finalSalesPrice applies the ChangeType that Initalize reads through evaluateCheckType to a
''' price the caller supplies.
''' </summary>
Public Class DBPromoPrices
    Inherits DBTable
    Const DBName As String = "PromoPrices"
    Public Property StoreNumber() As Integer
    Public Property SL() As String
    Public Property Dept() As String
    Public Property StartDate() As Date
    Public Property EndDate() As Date
    Public Property ChangeDate() As Date
    Public Property PriceChange() As Decimal
    Public Property ChangeType() As eChangeType
    Public Property Poll() As String

    Public Property group As Integer
    Public Property InvUID As Integer
    ''' <summary>
    ''' Dept starts as "Empty" so that Save(list) can tell a lookup that filled nothing from a real
    ''' record; a stored Dept whose value is literally "Empty" is also treated as missing.
    ''' </summary>
    Public Sub New()
        Me.Dept = "Empty"
    End Sub

    ''' <summary>
    ''' Copies the reader's current row into the properties by column name, so the reader must
    ''' already be on a row that has every listed column, including GroupID and InvUID; ChangeType
    ''' passes through evaluateCheckType so unknown codes become dbError.
    ''' </summary>
    Public Sub Initalize(ByVal poddrReader As OleDbDataReader)
        Me.StoreNumber = poddrReader("Store")
        Me.SL = poddrReader("SL")
        Me.Dept = poddrReader("Dept")
        Me.StartDate = poddrReader("StartDate")
        Me.EndDate = poddrReader("EndDate")
        Me.ChangeDate = poddrReader("ChangeDate")
        Me.PriceChange = poddrReader("PriceChange")
        Me.ChangeType = Me.evaluateCheckType(poddrReader("ChangeType"))
        Me.Poll = poddrReader("Poll")
        Me.group = poddrReader("GroupID")
        Me.InvUID = poddrReader("InvUID")
        Exit Sub
    End Sub

    ''' <summary>
    ''' Selects every promo row whose Invuid equals the given text by passing a one-condition list
    ''' to the list overload.
    ''' </summary>
    Public Shared Function LoadList(ByVal InvUID As String) As List(Of DBPromoPrices)
        Dim lstDBCondition As New List(Of DBCondition)
        Dim dbConditionx As New DBCondition("Invuid", "=", InvUID, "Where")
        lstDBCondition.Add(dbConditionx)
        LoadList = DBPromoPrices.LoadList(lstDBCondition)
    End Function
    ''' <summary>
    ''' Passes a fresh instance and the table name to DBTable.Load and casts the single result back
    ''' to this type.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBPromoPrices
        Dim dbClass As New DBPromoPrices
        Return CType(DBTable.Load(lstDBCondition, dbClass, DBName), DBPromoPrices)
    End Function
    Public Function GetNewDBClass() As DBPromoPrices
        Return New DBPromoPrices
    End Function
    Public Function GetNewLstDBClass() As List(Of DBPromoPrices)
        Return New List(Of DBPromoPrices)
    End Function
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBPromoPrices)
        Dim dbClass As New DBPromoPrices
        Return CType(DBTable.LoadList(lstDBCondition, dbClass, DBName), List(Of DBPromoPrices))
    End Function
    ''' <summary>
    ''' Keys the insert-or-update decision on Dept plus group.
    ''' </summary>
    Public Sub SaveByDept()
        Dim dbConditionx As New DBCondition("Dept", "=", Me.Dept, "Where")
        Dim lstDBCondition As New List(Of DBCondition)
        lstDBCondition.Add(dbConditionx)
        dbConditionx = New DBCondition("groupID", "=", CStr(Me.group), "And")
        lstDBCondition.Add(dbConditionx)
        Me.Save(lstDBCondition)
    End Sub
    ''' <summary>
    ''' Narrows the group match by InvUID when Dept is empty text and by Dept otherwise; the test is
    ''' against "", not against the "Empty" default set in New.
    ''' </summary>
    Public Sub SaveByGroupID()
        Dim dbConditionx As New DBCondition("groupID", "=", CStr(Me.group), "Where")
        Dim lstDBCondition As New List(Of DBCondition)
        lstDBCondition.Add(dbConditionx)
        If Me.Dept = "" Then
            dbConditionx = New DBCondition("Invuid", "=", CStr(Me.InvUID), "And")
        Else
            dbConditionx = New DBCondition("Dept", "=", Me.Dept, "And")
        End If

        lstDBCondition.Add(dbConditionx)
        Me.Save(lstDBCondition)
    End Sub

    ''' <summary>
    ''' Default key is InvUID plus group.
    ''' </summary>
    Public Sub Save()
        Dim dbConditionx As New DBCondition("Invuid", "=", CStr(Me.InvUID), "Where")
        Dim lstDBCondition As New List(Of DBCondition)
        lstDBCondition.Add(dbConditionx)
        dbConditionx = New DBCondition("groupID", "=", CStr(Me.group), "And")
        lstDBCondition.Add(dbConditionx)
        Me.Save(lstDBCondition)
    End Sub
    ''' <summary>
    ''' The incoming conditions only decide between insert and update. The list is then cleared, and
    ''' for an update it is refilled with Dept, SL and group, adding Invuid when Dept is empty text.
    ''' Because the list object is shared, the caller sees it changed afterwards.
    ''' </summary>
    Public Sub Save(ByRef lDBConditionList As List(Of DBCondition))


        Dim DBLoad As DBPromoPrices = Load(lDBConditionList)

        Dim bQueried As Boolean = False
        Dim sQuery As String = ""
        Dim DBMainConnector As OleDbConnection = DBMgr.getDBConnection.DBConnection
        If DBLoad.Dept = "Empty" Then  'Record dosn't exists
            lDBConditionList.Clear()
            bQueried = DBLoad.bGetQuery(DBName, lDBConditionList, sQuery, "Insert")
        Else
            lDBConditionList.Clear()
            Dim dbcondition As New DBCondition("Dept", "=", Me.Dept, "Where")
            lDBConditionList.Add(dbcondition)
            dbcondition = New DBCondition("SL", "=", Me.SL, "and")
            lDBConditionList.Add(dbcondition)
            dbcondition = New DBCondition("groupID", "=", CStr(Me.group), "and")
            lDBConditionList.Add(dbcondition)
            If Me.Dept = "" Then
                dbcondition = New DBCondition("Invuid", "=", CStr(Me.InvUID), "and")
                lDBConditionList.Add(dbcondition)
            End If
            bQueried = DBLoad.bGetQuery(DBName, lDBConditionList, sQuery, "Update")
        End If

        ' Placeholders are filled from this object, not from DBLoad. Dates are written as
        ' yyyy-MM-dd and ChangeType as its integer code, so percentageOff is written as 2.
        If bQueried Then
            sQuery = DBTable.ReplaceLine(sQuery, "@Dept", Me.Dept)
            sQuery = DBTable.ReplaceLine(sQuery, "@Store", Me.StoreNumber)
            sQuery = DBTable.ReplaceLine(sQuery, "@SL", Me.SL)
            sQuery = DBTable.ReplaceLine(sQuery, "@StartDate", Me.StartDate.ToString("yyyy-MM-dd"))
            sQuery = DBTable.ReplaceLine(sQuery, "@EndDate", Me.EndDate.ToString("yyyy-MM-dd"))
            sQuery = DBTable.ReplaceLine(sQuery, "@ChangeDate", Me.ChangeDate.ToString("yyyy-MM-dd"))
            sQuery = DBTable.ReplaceLine(sQuery, "@PriceChange", Me.PriceChange)
            sQuery = DBTable.ReplaceLine(sQuery, "@ChangeType", CInt(Me.ChangeType))
            sQuery = DBTable.ReplaceLine(sQuery, "@Poll", Me.Poll)
            sQuery = DBTable.ReplaceLine(sQuery, "@GroupID", Me.group)
            sQuery = DBTable.ReplaceLine(sQuery, "@InvUID", Me.InvUID, True)
            ' Runs on the connection taken from DBMgr; this method neither opens nor closes it.
            Dim DBComm As New OleDbCommand(sQuery, DBMainConnector)
            DBComm.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Maps a stored integer to a known change type: 2 gives percentageOff, while 5 or any other
    ''' unlisted code gives dbError.
    ''' </summary>
    Private Function evaluateCheckType(ByVal changeType As Integer) As eChangeType
        Select Case changeType
            Case eChangeType.newPrice
                Return eChangeType.newPrice
            Case eChangeType.dollarOff
                Return eChangeType.dollarOff
            Case eChangeType.percentageOff
                Return eChangeType.percentageOff
            Case eChangeType.discountinued
                Return eChangeType.discountinued
            Case Else
                Return eChangeType.dbError
        End Select
    End Function

    ''' <summary>
    ''' Adjusts dPrice in place and returns True when a price applies. With dPrice at 20.00,
    ''' newPrice with PriceChange 9.99 gives 9.99, dollarOff 2.50 gives 17.50, and percentageOff 15
    ''' gives 20 - (15*20/100) = 17.00. Discontinued, dbError and any other value return False and
    ''' leave dPrice unchanged.
    ''' </summary>
    Public Function finalSalesPrice(ByRef dPrice As Decimal) As Boolean
        Select Case Me.ChangeType
            Case eChangeType.newPrice
                dPrice = Me.PriceChange
                Return True
            Case eChangeType.dollarOff
                dPrice = dPrice - Me.PriceChange
                Return True
            Case eChangeType.percentageOff
                dPrice = dPrice - ((Me.PriceChange * dPrice) / 100)
                Return True
            Case eChangeType.discountinued
                Return False
            Case eChangeType.dbError
                Return False
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' These numbers are the codes read from the ChangeType column and written back by Save through
    ''' CInt.
    ''' </summary>
    Public Enum eChangeType
        newPrice = 0
        dollarOff = 1
        percentageOff = 2
        discountinued = 99
        dbError = -1
    End Enum

End Class
