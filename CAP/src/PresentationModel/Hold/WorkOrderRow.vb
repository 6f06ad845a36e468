' Presents a domain hold as a work-order row whose display values are computed from the hold on
' each read. Pullup clears the current sale, adds each hold line as a new domain line item, sets
' the sale's hold reference and UID, discount percent and customer, and then finalizes the hold by
' its reference.
Imports CAP.DomainModel
Imports CAP.PresentationModel

Namespace PresentationModel.Hold
  Public Class WorkOrderRow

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
        ' Rounds half to even, so 7.125 gives 7.12.
        Return Math.Round(Hold.Total, 2)
      End Get
    End Property

    Public Sub Pullup()
      Dim mSale As Model.Domain.Sale
      mSale = Model.Domain.Sale.CurrentSale
      ' Clearing first means the hold's lines replace, rather than add to, the sale in progress.
      mSale.Clear()
      For Each loLine In Hold.lstLines
        Dim oLineItem As New Model.Domain.LineItem(loLine)
        mSale.AddLineItemToSale(oLineItem)
      Next

      ' The sale gets the hold's reference as well as its UID before the hold is finalized.
      mSale.HoldReference = Reference
      mSale.HoldUID = Hold.HoldUID

      mSale.DiscountPercent = Hold.POSDiscountPercent
      mSale.Customer = Hold.HoldCustomer

      Hold.FinalizeHold(Hold.Reference)
    End Sub
  End Class
End Namespace
