' Read-only views over holds used as recurring invoices, plus finders that load hold lists by
' type. RecurringInvoice exposes reference, customer name, sales code, timestamp and rounded
' total, and Pullup copies the hold into a sale. RecurringInvoiceFinder and SuspendFinder wrap
' each hold HoldFinder returns for their type, with no status filtering.
Imports CAP.PresentationModel
Imports CAP.Configuration

Namespace Model.Domain
Public Class RecurringInvoice

    Private Hold As Hold

    Public ReadOnly Property Reference As String
        Get
            Return Hold.Reference
        End Get
    End Property
    ''' <summary>
    ''' Business name and full name are separated by a CRLF; with no customer the result is empty.
    ''' </summary>
    Public ReadOnly Property Name As String
        Get
            If Hold.HoldCustomer IsNot Nothing Then
                Return Hold.HoldCustomer.Business & vbCrLf & Hold.HoldCustomer.FirstName & " " & Hold.HoldCustomer.LastName

            Else
                Return ""
            End If

        End Get
    End Property
    Public ReadOnly Property SalesCode As String
        Get
            If Hold.SalesCode IsNot Nothing Then
                Return Hold.SalesCode.bs
            Else
                Return ""
            End If
        End Get
    End Property
    Public ReadOnly Property TimeStamp As DateTime
        Get
            Return Hold.HoldDateTime
        End Get
    End Property
    Public ReadOnly Property Total As Decimal
        Get
            ' Math.Round on a Decimal rounds midpoints to even, so 10.125 shows as 10.12.
            Return Math.Round(Hold.Total, 2)
        End Get
    End Property

    Public Sub New(ByVal pHold As Hold)
        Hold = pHold
    End Sub

    ''' <summary>
    ''' Unlike Layaway.Pullup this leaves the hold unfinalized and sets HoldReference, keeping the
    ''' sale linked to the recurring hold.
    ''' </summary>
    Public Sub Pullup(ByRef Sale As Sale)
        Dim pLineItem As LineItem
        Sale.Clear()
        For Each pHoldLine As DomainModel.Hold.HoldLine In Hold.lstLines
            pLineItem = New LineItem(pHoldLine)
            Sale.AddLineItemToSale(pLineItem)
        Next
        Sale.DiscountPercent = CDec(Hold.POSDiscountPercent)
        Sale.Customer = Hold.HoldCustomer
        Sale.HoldReference = Hold.Reference
    End Sub

End Class

Public Class RecurringInvoiceFinder

    Public Shared Function Load() As List(Of RecurringInvoice)
        Dim ActiveList = New List(Of RecurringInvoice)()
        For Each oHold In HoldFinder.Load("Recurring Invoice")
            Dim RecurringInvoice = New RecurringInvoice(oHold)
            ActiveList.Add(RecurringInvoice)
        Next
        Return ActiveList
    End Function

End Class


Public Class SuspendFinder

    ''' <summary>
    ''' Each hold of type "Suspend" is wrapped in a Suspend.
    ''' </summary>
    Public Shared Function Load() As List(Of Suspend)
        Dim SuspendList = New List(Of Suspend)()
        For Each oHold In HoldFinder.Load("Suspend")
            Dim Suspend = New Suspend(oHold)
            SuspendList.Add(Suspend)
        Next
        Return SuspendList
    End Function

End Class
End Namespace
