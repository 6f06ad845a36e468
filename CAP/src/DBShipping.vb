''' <summary>
''' Maps rows of the Shipping table onto properties keyed by a numeric UID. The shared Load and
''' LoadList overloads build lists of Where/And conditions and hand them to the base class, which
''' fills a fresh instance or a typed list. Save looks the record up by UID to choose between insert
''' and update, assigns the next UID itself on insert, and binds every field value as a positional
''' OleDb parameter. CheckIfExists runs the same kind of lookup on every field except the UID.
''' </summary>
Public Class DBShipping
	Inherits DBTable

#Region "Variables"

	Private Const DBName As String = "Shipping"

	Public Property ID As Integer
	Public Property ARCode As String
	Public Property NameShipTo As String
	Public Property line1 As String
	Public Property line2 As String
	Public Property Line3 As String
	Public Property line4 As String
	Public Property Flag As Char
#End Region

#Region "Procedures"

	Public Sub New()
		' A new instance carries the literal text "Empty" as its AR code, not an empty string, and
		' an ID of -1 until Initalize or Save assigns a real UID.
		ARCode = "Empty"
		ID = -1
		Flag = " "c
	End Sub

	Public Sub Initalize(ByRef pReader As OleDb.OleDbDataReader)
		Read(ID, pReader, "UID")
		Read(ARCode, pReader, "ARCode")
		Read(NameShipTo, pReader, "NameShipTo")
		Read(line1, pReader, "line1")
		Read(line2, pReader, "line2")
		Read(Line3, pReader, "Line3")
		Read(line4, pReader, "line4")
		Read(Flag, pReader, "Flag")
	End Sub

	''' <summary>
	''' Returns True only when one row matches all seven non-UID fields at once; a difference in any
	''' single address line or the flag yields False.
	''' </summary>
	Public Function CheckIfExists() As Boolean
		Dim lstDBCondition As New List(Of DBCondition)
		Dim DBCon As New DBCondition("ARCode", "=", ARCode, "Where")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("NameShipTo", "=", NameShipTo, "And")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("line1", "=", line1, "And")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("line2", "=", line2, "And")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("Line3", "=", Line3, "And")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("line4", "=", line4, "And")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("Flag", "=", Flag, "And")
		lstDBCondition.Add(DBCon)
		Dim DBShp As DBShipping = Load(lstDBCondition)
		If (DBShp.InDatabaseStatus = RecordInDatabaseStatus.RecordInDatabase) Then
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Looks the record up by its current ID; if no row is found, an insert is built and a new UID
	''' is assigned, otherwise an update keyed by UID is built.
	''' </summary>
	Public Sub Save()
		Dim lstDBCondition As New List(Of DBCondition)
		Dim dbCon As New DBCondition("UID", "=", ID, "Where")
		lstDBCondition.Add(dbCon)
		Dim DBShipping As DBShipping = Load(lstDBCondition)
		Dim bQuery As Boolean = False
		Dim sQuery As String = ""
		Dim dbConnection As OleDb.OleDbConnection = CAP.Data.DBMgr.getDBConnection.DBConnection
		Dim dbComm As OleDb.OleDbCommand
		If (DBShipping.InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase) Then
			lstDBCondition.Clear()
			bQuery = DBShipping.bGetQuery(DBName, lstDBCondition, sQuery, "Insert")
			' The new UID is the highest existing UID plus one (highest 41 gives 42), or 1 when
			' the table is empty, and it is set before the @UID replacement below.
			Dim sSQL As String = "SELECT UID FROM Shipping order by UID desc"
			Dim getuid As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSQL, dbConnection)
			Dim ReadQuery As OleDb.OleDbDataReader = getuid.ExecuteReader
			If ReadQuery.Read Then
				ID = ReadQuery.Item("UID") + 1
			Else
				ID = 1
			End If
			' The reader is closed before the insert command runs on the same connection.
			ReadQuery.Close()
		Else
			bQuery = DBShipping.bGetQuery(DBName, lstDBCondition, sQuery, "Update")
		End If
		If (bQuery = True) Then
			Dim sValues As New List(Of Object)
			' ReplaceParameter collects each value into sValues while rewriting the query; OleDb
			' binds the unnamed "?" parameters by position, so the list order must match the
			' placeholder order in the query text.
			sQuery = ReplaceParameter(sQuery, "@UID", ID, sValues)
			sQuery = ReplaceParameter(sQuery, "@ARCode", ARCode, sValues)
			sQuery = ReplaceParameter(sQuery, "@NameShipTo", NameShipTo, sValues)
			sQuery = ReplaceParameter(sQuery, "@line1", line1, sValues)
			sQuery = ReplaceParameter(sQuery, "@line2", line2, sValues)
			sQuery = ReplaceParameter(sQuery, "@Line3", Line3, sValues)
			sQuery = ReplaceParameter(sQuery, "@line4", line4, sValues)
			sQuery = ReplaceParameter(sQuery, "@Flag", Flag, sValues, True)
			dbComm = New OleDb.OleDbCommand(sQuery, dbConnection)
			dbComm.CommandType = CommandType.Text
			For Each sValue In sValues
				dbComm.Parameters.AddWithValue("?", sValue)
			Next
			dbComm.ExecuteNonQuery()
		End If
	End Sub

	''' <summary>
	''' Loads a single record by AR code; the ByRef argument is not changed here.
	''' </summary>
	Public Overloads Shared Function Load(ByRef ARCode As String) As DBShipping
		Dim lstDBCondition As New List(Of DBCondition)
		Dim DBCon As New DBCondition("ARCode", "=", ARCode, "Where")
		lstDBCondition.Add(DBCon)
		Return Load(lstDBCondition)
	End Function

	Public Overloads Shared Function Load(ByRef ID As Integer) As DBShipping
		Dim lstDBCondition As New List(Of DBCondition)
		Dim DBCon As New DBCondition("UID", "=", ID, "Where")
		lstDBCondition.Add(DBCon)
		Return Load(lstDBCondition)
	End Function

	''' <summary>
	''' Loads one record matching both AR code and flag; LoadList below returns every such record.
	''' </summary>
	Public Overloads Shared Function Load(ByRef ARCode As String, ByRef Flag As String) As DBShipping
		Dim lstDBCondition As New List(Of DBCondition)
		Dim DBCon As New DBCondition("ARCode", "=", ARCode, "Where")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("Flag", "=", Flag, "And")
		lstDBCondition.Add(DBCon)
		Return Load(lstDBCondition)
	End Function

	Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBShipping
		Dim dbShipping As New DBShipping()
		' The base Load fills the blank instance from the conditions, and the result is cast back
		' to DBShipping.
		Return CType(Load(lstDBCondition, dbShipping, DBName), DBShipping)
	End Function

	''' <summary>
	''' Returns a blank instance carrying the constructor defaults, ID -1 and AR code "Empty".
	''' </summary>
	Public Function GetNewDBClass() As DBShipping
		Return New DBShipping()
	End Function

	Public Function GetNewLstDBClass() As List(Of DBShipping)
		Return New List(Of DBShipping)
	End Function

	Public Overloads Shared Function LoadList(ByRef ARCode As String, ByRef Flag As String) As List(Of DBShipping)
		Dim lstDBCondition As New List(Of DBCondition)
		Dim DBCon As New DBCondition("ARCode", "=", ARCode, "Where")
		lstDBCondition.Add(DBCon)
		DBCon = New DBCondition("Flag", "=", Flag, "And")
		lstDBCondition.Add(DBCon)
		Return LoadList(lstDBCondition)
	End Function

	Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBShipping)
		Dim dbShipping As New DBShipping()
		' A blank instance is passed to the base LoadList, and its result is cast to a typed list.
		Return CType(LoadList(lstDBCondition, dbShipping, DBName), List(Of DBShipping))
	End Function

#End Region

End Class
