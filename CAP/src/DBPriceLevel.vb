''' <summary>
''' Maps rows of the PriceLevel table onto objects, using the DBTable base to build and run Select
''' queries from a list of conditions. Load returns one object and LoadList a list. Initalize copies
''' one reader row into the properties, and a new object starts with SL set to "Empty".
''' </summary>
Public Class DBPriceLevel
    Inherits DBTable 'Inheriting everything from DBTable

    Const DBName As String = "PriceLevel"

    Public Property SL() As String
    Public Property Level() As Char
    Public Property Amount() As Double
    Public Property Method() As Integer
    Public Property DeptCode() As String
    Public Property Vencode() As String
    Public Property AllItems() As Char

    Public Sub New()
        MyBase.New()
        ' SL "Empty" is the value a new object carries before any row is read into it.
        Me.SL = "Empty"
    End Sub

    Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
        Me.read(Me.SL, pReader, "SL")
        Me.read(Me.Level, pReader, "Level")
        Me.read(Me.Amount, pReader, "Amount")
        Me.read(Me.Method, pReader, "Method")
        Me.read(Me.DeptCode, pReader, "DeptCode")
        ' Vencode is filled from the Vendor column, whose name differs from the property.
        Me.read(Me.Vencode, pReader, "Vendor")
        Me.read(Me.AllItems, pReader, "AllItems")
    End Sub

    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBPriceLevel
        Dim DBRetClass As DBPriceLevel = New DBPriceLevel
        Return DirectCast(DBTable.Load(lstDBCondition, DBRetClass, DBName), DBPriceLevel)
    End Function

    Public Function GetNewDBClass() As DBPriceLevel
        Return New DBPriceLevel
    End Function

    Public Function GetNewLstDBClass() As List(Of DBPriceLevel)
        Return New List(Of DBPriceLevel)
    End Function

    ''' <summary>
    ''' A fresh instance and the table name go to DBTable.LoadList, and the result is cast to a
    ''' typed list.
    ''' </summary>
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBPriceLevel)
        Dim DBRetClass As DBPriceLevel = New DBPriceLevel
        Return DirectCast(DBTable.LoadList(lstDBCondition, DBRetClass, DBName), List(Of DBPriceLevel))
    End Function

End Class
