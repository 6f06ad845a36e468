Imports CAP.Model.Domain

Namespace Model.Domain
''' <summary>
''' Works out discounts from the DBPriceLevel rows that belong to one price level code.
''' </summary>
Public Class PriceLevel

    Private Property LineItems As List(Of LineItem)
    Private Property PriceLevel As Char

#Region "Entities"
    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     An object to handle the pricing for tickets. </summary>
    ''' -------------------------------------------------------------------
#End Region

#Region "Constructors"
    ''' -------------------------------------------------------------------
    ''' <summary>
    ''' Constructor to process line items based on price levels . </summary>
    ''' -------------------------------------------------------------------

    Public Sub New(ByVal value As Char)
        PriceLevel = value
    End Sub


#End Region

#Region "Functions"
    ''' -------------------------------------------------------------------
    ''' <summary>
    '''     Calculates Discount Amount for this item of default price level.
    ''' </summary>
    ''' <returns>decimal - Discount for item if pricelevel is active.</returns>
    ''' -------------------------------------------------------------------
    Public Function PriceLevelDiscount(ByRef pItem As Item) As Decimal
        ' A row whose unpacked SL equals the item's SL is checked before its department. Across
        ' all matching rows the largest discount is kept. Because the discount starts at 0, the
        ' result is 0 when nothing matches and a negative result never replaces it.
        Dim lllist As List(Of DBPriceLevel)
        Dim lDiscount As Decimal
        Dim c As New List(Of DBCondition)
        Dim cond As New DBCondition("Level", "=", PriceLevel, "Where")
        c.Add(cond)
        lllist = DBPriceLevel.LoadList(c)
        For Each p As DBPriceLevel In lllist
            If DBInventory.sSLUnpack(p.SL) = pItem.SL Then
                If p.Method = 1 Then
                    'Percent Below Cost
                    If lDiscount < pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100) Then
                        'Less amount if not going to exceed list price.
                        'Or set to exactly list price if it wouldn't exceed list price
                        If CAP.Configuration.StoreSettings.getInstance.AllowPLToExceedRetailPrice Then
                            If Sale.CurrentSale.Customer IsNot Nothing Then
                                If pItem.ListPrice > pItem.Cost + pItem.Cost * p.Amount / 100 Then
                                    lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                                End If
                            Else
                                lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                            End If
                        Else
                            ' Method 1 prices the item at cost plus Amount percent. List 20, cost
                            ' 10, Amount 30 gives a price of 13 and a discount of 7.
                            lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                        End If
                    End If
                ElseIf p.Method = 2 Then
                    'Dollar Amount Off
                    If lDiscount < pItem.ListPrice - p.Amount Then
                        ' Method 2 treats Amount as the selling price. List 20, Amount 15 gives a
                        ' discount of 5. Department rows using method 2 give no discount.
                        lDiscount = pItem.ListPrice - p.Amount
                    End If
                ElseIf p.Method = 3 Then
                    'Percent Off
                    If lDiscount < pItem.ListPrice * p.Amount / 100 Then
                        ' Method 3 takes Amount percent off list. List 20, Amount 25 gives a
                        ' discount of 5.
                        lDiscount = pItem.ListPrice * p.Amount / 100
                    End If
                End If
                Continue For
            ElseIf p.DeptCode = pItem.DeptCode Then
                If p.Method = 1 Then
                    'Percent Below Cost
                    If lDiscount < pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100) Then
                        'Less amount if not going to exceed list price.
                        'Or set to exactly list price if it wouldn't exceed list price
                        If CAP.Configuration.StoreSettings.getInstance.AllowPLToExceedRetailPrice Then
                            If Sale.CurrentSale.Customer IsNot Nothing Then
                                If pItem.ListPrice > pItem.Cost + pItem.Cost * p.Amount / 100 Then
                                    lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                                End If
                            Else
                                lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                            End If
                        Else
                            lDiscount = pItem.ListPrice - (pItem.Cost + pItem.Cost * p.Amount / 100)
                        End If
                    End If
                ElseIf p.Method = 2 Then
                    'Dollar Amount Off
                ElseIf p.Method = 3 Then
                    'Percent Off
                    If lDiscount < pItem.ListPrice * p.Amount / 100 Then
                        lDiscount = pItem.ListPrice * p.Amount / 100
                    End If
                End If
            End If
        Next
        Return lDiscount
    End Function
#End Region

End Class
End Namespace
