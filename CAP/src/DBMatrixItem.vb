''' <summary>
''' Represents one row of the "MtxItem" table: an inventory UID, a matrix group UID, three axis
''' value strings and three integer positions. The shared Load and LoadList methods pass a fresh
''' instance and the table name to DBTable's loaders, and Initalize fills the fields from an open
''' OleDbDataReader. New instances start flagged as not in the database.
''' </summary>
Public Class DBMatrixItem
    Inherits DBTable

    Private Const DBName As String = "MtxItem"
    Public Property InvUID As Integer
    Public Property MatrixGroupUID As Integer
    Public Property xAxisValuse As String
    Public Property yAxisValuse As String
    Public Property zAxisValuse As String
    Public Property xPos As Integer
    Public Property yPos As Integer
    Public Property zPos As Integer

    Public Sub New()
        MyBase.New()
        InDatabaseStatus = RecordInDatabaseStatus.RecordNotInDatabase
    End Sub
    Public Sub Initalize(ByVal reader As OleDb.OleDbDataReader)

        ' Numeric values are converted implicitly from Object, so a DBNull numeric column throws
        ' InvalidCastException; a DBNull axis value loads as an empty string.
        InvUID = reader.Item("InvUID")
        MatrixGroupUID = reader.Item("MatrixGroupUID")
        xAxisValuse = Convert.ToString(reader.Item("xAxisValuse"))
        yAxisValuse = Convert.ToString(reader.Item("yAxisValuse"))
        zAxisValuse = Convert.ToString(reader.Item("zAxisValuse"))
        ' OleDbDataReader.Item retries a name case-insensitively, so "xpos", "Ypos" and "Zpos"
        ' still find their columns.
        xPos = reader.Item("xpos")
        yPos = reader.Item("Ypos")
        zPos = reader.Item("Zpos")
    End Sub

    Public Shared Shadows Function Load(ByRef SL As String) As DBMatrixItem
        Dim LstDBCond As New List(Of DBCondition)
        ' Builds a single Where condition, SL = value, and delegates to the list overload.
        Dim DBCond As New DBCondition("SL", "=", SL, "Where")
        LstDBCond.Add(DBCond)
        Return Load(LstDBCond)
    End Function
    Public Shared Shadows Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBMatrixItem
        Dim DB As New DBMatrixItem
        Return DBTable.Load(lstDBCondition, DB, DBName)
    End Function
    Public Function GetNewDBClass() As DBMatrixItem
        Return New DBMatrixItem
    End Function
    Public Function GetNewLstDBClass() As List(Of DBMatrixItem)
        Return New List(Of DBMatrixItem)
    End Function
    ''' <summary>
    ''' Same pattern as Load, but returns every matching row rather than one item.
    ''' </summary>
    Public Shared Shadows Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBMatrixItem)
        Dim DB As New DBMatrixItem
        Return DBTable.LoadList(lstDBCondition, DB, DBName)
    End Function

End Class
