' Transaction display view. The presenter writes a bound line-item list, sale header fields, money
' totals as decimals and the tender list. ByARCode is the only value it can also read.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IFindTransaction

    ''' <summary>
    ''' BindingList raises list-change notifications, so a bound grid follows later additions and
    ''' removals.
    ''' </summary>
    WriteOnly Property LineItemList() As System.ComponentModel.BindingList(Of LineItem)


    WriteOnly Property Customer() As String
    WriteOnly Property SaleDate() As Date
    WriteOnly Property InvoiceNumber() As String
    WriteOnly Property SaleTime() As String
    WriteOnly Property SaleCode() As String
    WriteOnly Property Remarks() As String
    WriteOnly Property Station() As String

    WriteOnly Property SubTotal() As Decimal
    WriteOnly Property Tax() As Decimal
    WriteOnly Property Total() As Decimal
    WriteOnly Property lstTender() As List(Of Tender)
    WriteOnly Property AmountDue() As Decimal
    WriteOnly Property ChangeDue() As Decimal

    Property ByARCode() As Boolean

End Interface

End Namespace
