' Presents a domain hold as a pick-list row whose display values are computed from the hold on
' each read. Pullup moves the hold into the current sale: it clears the sale, adds each hold line
' as a new domain line item, carries over the hold's UID, discount percent and customer, and then
' calls FinalizeHold with the hold's reference.
Imports CAP.DomainModel
Namespace PresentationModel.Hold
  Public Class PickListRow
    Private Hold As Model.Domain.Hold

    Public Sub New(pHold As Model.Domain.Hold)
      Me.Hold = pHold
    End Sub

    Public ReadOnly Property Reference As String
      Get
        Return Hold.Reference
      End Get
    End Property

    Public ReadOnly Property Name As String
      Get
        ' The business goes on its own line, followed by first and last name; a hold without a
        ' customer shows an empty name.
        If Hold.HoldCustomer IsNot Nothing Then
          Return Hold.HoldCustomer.Business _
             & ControlChars.NewLine _
             & Hold.HoldCustomer.FirstName _
             & " " _
             & Hold.HoldCustomer.LastName
        Else
          Return ""
        End If
      End Get
    End Property

    Public ReadOnly Property SalesCode As String
      Get
        ' A hold without a sales code shows an empty string.
        If Hold.SalesCode IsNot Nothing Then
          Return Hold.SalesCode.bs
        Else
          Return ""
        End If
      End Get
    End Property

    Public ReadOnly Property TimeStamp As Date
      Get
        Return Hold.HoldDateTime
      End Get
    End Property

    Public ReadOnly Property Total As Decimal
      Get
        ' Math.Round on a Decimal defaults to rounding half to even, so 12.345 gives 12.34 and
        ' 12.355 gives 12.36.
        Return Math.Round(Hold.Total, 2)
      End Get
    End Property

    Public Sub Pullup()
      Dim mSale As Model.Domain.Sale
      mSale = Model.Domain.Sale.CurrentSale
      ' Because the sale is cleared first, the hold's lines replace any lines already in the sale.
      mSale.Clear()
      For Each loLine In Hold.lstLines
        Dim oLineItem As New Model.Domain.LineItem(loLine)
        mSale.AddLineItemToSale(oLineItem)
      Next
      mSale.HoldUID = Hold.HoldUID
      mSale.DiscountPercent = Hold.POSDiscountPercent
      mSale.Customer = Hold.HoldCustomer
      ' FinalizeHold is called only after every line and field has been copied into the sale.
      Hold.FinalizeHold(Hold.Reference)
    End Sub
  End Class
End Namespace
