' Wraps DBPromoPrices rows for display, formatting each price change as currency in the culture
' named by the style sheet's currency code. Both LoadList overloads run the same string-keyed
' lookup and build one detail per row.
Imports System.Globalization

Namespace Model.Domain
    Public Class PromoPriceDetail
#Region "Properties"
        Public Property Discount As String
        Public Property StartDate As Date
        Public Property EndDate As Date
#End Region

        Public Sub New(ByVal promo As DBPromoPrices)
            ' The "C" format applies that culture's currency symbol and decimal places.
            ' CreateSpecificCulture throws if the name isn't a known culture.
            Me.Discount = promo.PriceChange.ToString("C", CultureInfo.CreateSpecificCulture(StyleSheet.getInstance.Main.currencyCode))
            Me.StartDate = promo.StartDate
            Me.EndDate = promo.EndDate
        End Sub

        Public Shared Function LoadList(ByVal SL As String) As List(Of PromoPriceDetail)
            Dim promo As List(Of DBPromoPrices) = DBPromoPrices.LoadList(SL)
            Dim details As New List(Of PromoPriceDetail)
            For Each item As DBPromoPrices In promo
                details.Add(New PromoPriceDetail(item))
            Next
            ' An empty result comes back as Nothing, not an empty list, so callers must test for
            ' Nothing.
            If details.Count > 0 Then
                Return details
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function LoadList(ByVal InvUID As Integer) As List(Of PromoPriceDetail)
            ' The ID is converted to text and goes through the same lookup as the string overload.
            Dim promo As List(Of DBPromoPrices) = DBPromoPrices.LoadList(CStr(InvUID))
            Dim details As New List(Of PromoPriceDetail)
            For Each item As DBPromoPrices In promo
                details.Add(New PromoPriceDetail(item))
            Next
            If details.Count > 0 Then
                Return details
            Else
                Return Nothing
            End If
        End Function

    End Class
End Namespace
