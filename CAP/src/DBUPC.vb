''' <summary>
''' Maps rows of the UPCStoreNumber table, each pairing an SL value and a UPC code with a label, a
''' poll value and an InvUID. LoadByUPC and the string Load overload each build one equality
''' condition, tagged Where, on the UPC or the SL column. They pass it to the list-based Load, which
''' hands a fresh instance and the table name to the DBTable overload. Initalize assigns reader
''' columns directly with no null check, so every column must exist and hold a non-null value that
''' converts to its property type. Label reads Empty until a row is read.
''' </summary>
Public Class DBUPC
    Inherits DBTable

    Private Const DBName As String = "UPCStoreNumber"

    Public Property SL As String
    Public Property UPC As String
    Public Property Label As String = "Empty"
    Public Property Poll As String
    Public Property InvUID As Integer

    Public Shared Function LoadByUPC(psUPC As String) As DBUPC
        Dim lstDBCondition As New List(Of DBCondition)
        Dim DBCondition As New DBCondition("UPC", "=", psUPC, "Where")
        lstDBCondition.Add(DBCondition)

        Return Load(lstDBCondition)
    End Function
    Public Sub Initalize(reader As OleDb.OleDbDataReader)

        SL = reader.Item("SL")
        UPC = reader.Item("UPC")
        Label = reader.Item("LABEL")
        Poll = reader.Item("POLL")
        InvUID = reader.Item("InvUID")
    End Sub
    Public Overloads Shared Function Load(ByRef SL As String) As DBUPC
        Dim lstDBCondition As New List(Of DBCondition)
        Dim DBCondition As New DBCondition("SL", "=", SL, "Where")

        lstDBCondition.Add(DBCondition)

        Return Load(lstDBCondition)
    End Function

    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBUPC
        Dim ret_Val As New DBUPC


        Return Load(lstDBCondition, ret_Val, DBName)
    End Function
    Public Function GetNewDBClass() As DBUPC
        Return New DBUPC
    End Function
    Public Function GetNewLstDBClass() As List(Of DBUPC)
        Return New List(Of DBUPC)
    End Function
    Public Overloads Shared Function LoadList(lstDBCondition As List(Of DBCondition)) As List(Of DBUPC)
        Dim UPC As New DBUPC

        Return LoadList(lstDBCondition, UPC, DBName)
    End Function
End Class
