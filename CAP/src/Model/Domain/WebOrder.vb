' Lists sales waiting as web orders and marks them done. GetWOrder loads every sale with Status
' "W" and pairs each one with the name row found by its ARCode. WebOrderProcessed sets a sale's
' Status to a blank, so later GetWOrder calls no longer return it.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports CAP.Model.DAO

Namespace Model.Domain
Public Class WebOrder

    Public Property Invoice() As String
    Public Property SaleDate() As String
    Public Property TotalSale() As Decimal
    Public Property FirstName() As String
    Public Property LastName() As String

    Public Sub New(ByVal Sale As DBSale, ByVal Name As DBNames)
        Me.Invoice = Sale.Invoice
        SaleDate = correctDate(Sale.sDate)
        Me.TotalSale = Sale.TotalSale
        Me.FirstName = Name.FirstName
        Me.LastName = Name.LastName

    End Sub

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Expects at least eight characters laid out as year, month, day, so "YYYYMMDD" becomes
    ''' "MM/DD/YYYY". A shorter string throws IndexOutOfRangeException.
    ''' </summary>
    Private Function correctDate(ByVal sdate As String) As String
        Return sdate(4) & sdate(5) & "/" & sdate(6) & sdate(7) & "/" & sdate(0) & sdate(1) & sdate(2) & sdate(3)
    End Function

    Public Shared Function GetWOrder() As List(Of WebOrder)
        Dim mCondition As List(Of DBCondition) = New List(Of DBCondition)
        Dim SaleList As List(Of DBSale) = New List(Of DBSale)
        Dim Orderlist As List(Of WebOrder) = New List(Of WebOrder)
        Dim i As Integer
        Dim Temp As DBCondition
        Dim lName As DBNames = New DBNames()

        Temp = New DBCondition("Status", "=", "W", "Where")
        mCondition.Add(Temp)
        SaleList = DBSale.LoadList(mCondition)

        ' Runs one name query per sale. The condition list is cleared and reused, so only the
        ' ARCode condition applies to each lookup.
        For i = 0 To SaleList.Count - 1
            Temp = New DBCondition("ARCode", "=", SaleList(i).ARCode, "Where")
            mCondition.Clear()
            mCondition.Add(Temp)
            lName = DBNames.Load(mCondition)

            Dim Order As WebOrder = New WebOrder(SaleList(i), lName)

            Orderlist.Add(Order)
        Next
        Return Orderlist
    End Function

    Public Sub WebOrderProcessed(ByVal psInvoice As String)
        Dim lSale As Domain.Sale
        lSale = CAP.Model.Domain.Sale.Load(psInvoice)
        lSale.Status = " "c
        lSale.Save(True)
    End Sub
End Class
End Namespace
