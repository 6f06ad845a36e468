' Represents a layaway payment, either newly created for a hold reference and amount or rebuilt
' from a stored DBSale whose Reference matches. A new payment gets fixed "ROAL" line data and a
' quantity of 1. A loaded one gets the sale header, tenders and customer from the record.
' SaleAssign resets the shared current sale and fills it with this payment's header plus one line
' item, so it replaces whatever sale was in progress.
Imports CAP.Model.Domain
Imports CAP.Configuration
Namespace DomainModel.Hold
Public Class LayawayPayment
    Private Property SalesID() As String
    Public Property Invoice() As String
    Private Property SellingSalesCode() As SalesCode
    Public Property SaleDate() As DateTime
    Public Property Station() As Integer
    Public Property Store() As Integer
    Private Property Status() As String
    Public Property Subtotal() As Decimal
    Private Property lstTender() As List(Of Tender)
    Private Property LayawayCustomer() As Customer
    Private Property Reference() As String
    Private Property Description() As String
    Private Property LineDescription() As String
    Public Property Amount() As Decimal
    Private Property InvUID() As Integer
    Private Property Ordererd() As Decimal
    Private Property Shipped() As Decimal
    Private Property SL() As String

    ''' <summary>
    ''' Throws if SellingSalesCode is unset, which is the case for objects made by the first
    ''' constructor.
    ''' </summary>
    Public ReadOnly Property SalesCode As String
        Get
            Return SellingSalesCode.bs
        End Get
    End Property

    Public Sub New(ByVal pReference As String, ByVal pAmount As Decimal, ByVal pCustomer As Model.Domain.Customer)
        Me.Reference = pReference
        ' SalesID is a String, so this stores the text "-1".
        Me.SalesID = -1
        Me.Invoice = ""
        Me.SaleDate = Now
        Me.Station = DatabaseSettings.GetDatabaseSetting.Station
        Me.Store = Common.Instance.StoreNumber
        Me.Status = " "
        Me.Subtotal = pAmount
        Me.LayawayCustomer = pCustomer
        Me.Description = "ROAL"
        Me.LineDescription = "Layaway Payment"
        Me.SL = "~ROAL"
        ' SaleAssign uses Shipped as the line quantity, so a new payment produces one unit priced
        ' at Amount.
        Me.Ordererd = 1
        Me.Shipped = 1
        ' The item type value from LineItem.ITMtype.RoAL is used as the inventory UID of the
        ' payment line.
        Me.InvUID = LineItem.ITMtype.RoAL
        Me.Amount = pAmount
    End Sub

    Public Sub New(ByVal pDBSale As DBSale)
        'Header
        Dim stime As String = pDBSale.Time.ToString("0000")
        With pDBSale
            Me.SalesID = .SalesID
            Me.Invoice = .Invoice
            Me.SellingSalesCode = Model.Domain.SalesCode.Load(.SCode)
            'Sale date is stored as yyyymmdd
            Me.SaleDate = New DateTime(.sDate.Substring(0, 4), .sDate.Substring(4, 2), .sDate.Substring(6, 2), stime.Substring(0, 2), stime.Substring(2, 2), 0)
            Me.Station = .Station
            Me.Store = .Store
            Me.Status = .Status
            Me.Subtotal = .SubTotal
            Me.lstTender = New List(Of Tender)

            'Add tenders
            For Each pTender As DBTender In .Tenders
                Me.lstTender.Add(New Tender(pTender))
            Next

            'Customer
            Me.LayawayCustomer = Customer.Load(.ARCode)
            Me.Description = .Description
            ' Amount comes from the record's TotalSale, while Subtotal came from SubTotal, so the
            ' two can differ.
            Me.Amount = .TotalSale
        End With


    End Sub

    Public Sub SaleAssign()
        Dim oSale As Model.Domain.Sale = Model.Domain.Sale.CurrentSale
        ' Initializing clears the shared current sale before it is filled, discarding any sale in
        ' progress.
        oSale.Intialize()
        oSale.Customer = Me.LayawayCustomer
        oSale.Description = Me.Description
        oSale.HoldReference = Reference
        oSale.SalesID = Me.SalesID
        oSale.Invoice = Me.Invoice
        oSale.SellingSalesCode = Me.SellingSalesCode
        ' Uses the current time, not the loaded SaleDate.
        oSale.SaleDate = Now
        oSale.Station = Me.Station
        oSale.Status = Me.Status
        oSale.SubTotal = Me.Subtotal
        Dim oLi As New LineItem
        oLi.SellingSalesCode = Me.SellingSalesCode
        oLi.Qty = Shipped
        oLi.SalePrice = Me.Amount
        oLi.Description = Me.LineDescription
        oLi.Reference = Me.Reference
        oLi.SL = SL
        oLi.InventoryUID = Me.InvUID
        ' The payment is always the only line, numbered 1, with tax code "0".
        oLi.LineNum = 1
        oLi.TaxCode = "0"
        oSale.AddLineItemToSale(oLi)
    End Sub

    ''' <summary>
    ''' Selects every stored sale whose Reference equals the argument and wraps each one; the
    ''' argument is passed ByRef but never changed, and no match gives an empty list.
    ''' </summary>
    Public Shared Function GetLayawayPayments(ByRef pReference As String) As List(Of LayawayPayment)
        Dim lstLayawayPayments As New List(Of LayawayPayment)
        Dim lstCondtions As New List(Of DBCondition)
        lstCondtions.Add(New DBCondition("Reference", "=", pReference, "Where"))
        Dim lstSales As List(Of DBSale) = DBSale.LoadList(lstCondtions)
        For Each pSale As DBSale In lstSales
            lstLayawayPayments.Add(New LayawayPayment(pSale))
        Next
        Return lstLayawayPayments
    End Function


End Class
End Namespace
