Namespace Model.Domain
    Public Class QtyPriceDetails
#Region "Properties"
        ''' <summary>
        ''' Kept as a raw Decimal, unlike PromoPriceDetail's formatted Discount text, so it can be
        ''' compared or summed.
        ''' </summary>
        Public Property Price As Decimal
        Public Property Quantity As Decimal
        Public Property Type As Char
#End Region

        ''' <summary>
        ''' One detail per DBQtyPrice row, with Qty copied into Quantity and Type kept as a single
        ''' character.
        ''' </summary>
        Public Sub New(ByVal promo As DBQtyPrice)
            Me.Type = promo.Type
            Me.Price = promo.Price
            Me.Quantity = promo.Qty
        End Sub

        ''' <summary>
        ''' Looks up DBQtyPrice rows using the UID's text form and wraps each row in a detail.
        ''' </summary>
        Public Shared Function LoadList(ByVal InvUID As Integer) As List(Of QtyPriceDetails)
            Dim promo As List(Of DBQtyPrice) = DBQtyPrice.LoadList(CStr(InvUID))
            Dim details As New List(Of QtyPriceDetails)
            For Each item As DBQtyPrice In promo
                details.Add(New QtyPriceDetails(item))
            Next
            ' An empty result comes back as Nothing rather than an empty list, so callers must
            ' check for Nothing before iterating.
            If details.Count > 0 Then
                Return details
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
