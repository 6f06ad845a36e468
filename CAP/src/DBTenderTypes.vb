''' <summary>
''' Maps rows of the TenderTypes table to objects. Initalize copies the current reader row's columns
''' through the inherited Read helper; note that the TenderID column goes into ID. The shared Load
''' and LoadList pass a caller-built DBCondition list, a fresh instance and the table name to the
''' DBTable overloads, and return one object or a list. GetNewDBClass and GetNewLstDBClass supply an
''' empty instance and an empty list of this type.
''' </summary>
Public Class DBTenderTypes
    Inherits DBTable

    Private Const DBName As String = "TenderTypes"

    Public Property ID As Integer
    Public Property Description As String
    Public Property TenderType As Integer
    Public Property EDC As Char
    Public Property Drawer As Char
    Public Property PrintReceipt As Char
    Public Property ExchangeRate As Double

    Public Sub Initalize(ByRef pReader As System.Data.OleDb.OleDbDataReader)
        Read(ID, pReader, "TenderID")
        Read(Description, pReader, "Description")
        Read(TenderType, pReader, "TenderType")
        Read(EDC, pReader, "EDC")
        Read(Drawer, pReader, "Drawer")
        Read(PrintReceipt, pReader, "PrintReceipt")
        Read(ExchangeRate, pReader, "ExchangeRate")
    End Sub
    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBTenderTypes
        Dim ret_Val As New DBTenderTypes


        Return Load(lstDBCondition, ret_Val, DBName)

    End Function
    Public Function GetNewDBClass() As DBTenderTypes
        Return New DBTenderTypes
    End Function
    Public Function GetNewLstDBClass() As List(Of DBTenderTypes)
        Return New List(Of DBTenderTypes)
    End Function
    Public Overloads Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBTenderTypes)
        Dim TenderTypes As New DBTenderTypes

        Return LoadList(lstDBCondition, TenderTypes, DBName)


    End Function
End Class
