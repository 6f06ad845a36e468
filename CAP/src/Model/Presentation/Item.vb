' Flattens either a DBInventory row or a Domain.Item into display fields, trimming text and
' rounding cost and quantity to two places. Both constructors also load the department row for
' DeptCode to fill DeptDescription, one lookup per item.
Imports CAP.Model.DAO

Namespace Model.Presentation
Public Class Item
    Public Property Description As String
    Public Property SubDesc As String
    Public Property SL As String
    Public Property ItemID As String
    Public Property UPC As String
    Public Property VendorCode As String
    Public Property DeptCode As String
    Public Property Price As String
    Public Property QOH As Decimal
    Public Property ItemCost As Decimal
    Public Property DeptDescription As String

    Public Sub New(ByVal pDBInventory As DBInventory)
        With pDBInventory
            Me.SL = Trim(.SL)
            Me.ItemID = Trim(.ItemID)
            Me.Description = Trim(.Description)
            Me.SubDesc = Trim(.SubDescription)
            Me.VendorCode = Trim(.VendorCode)
            ' When the store's country includes tax in prices, the tax-inclusive price is used.
            ' Either way, Price becomes currency text formatted for the culture named by the style
            ' sheet's currencyCode.
            If CAP.Configuration.StoreSettings.getInstance.Country.TaxInPrice Then
                Me.Price = .PriceIncTax.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(Domain.StyleSheet.getInstance().Main.currencyCode))
            Else
                Me.Price = .Price.ToString("C", System.Globalization.CultureInfo.CreateSpecificCulture(Domain.StyleSheet.getInstance().Main.currencyCode))
            End If

            ' Math.Round defaults to banker's rounding, so 2.345 becomes 2.34 and 2.355 becomes
            ' 2.36.
            Me.ItemCost = Math.Round(.Cost, 2)
            Me.DeptCode = Trim(.DeptCode)
            Me.QOH = Math.Round(CDec(.QuantityOnHand), 2)
            Me.DeptDescription = CAP.DBDepartment.Load(Me.DeptCode).Department

        End With
    End Sub

    Sub New(ByVal pItem As Domain.Item)
        With pItem
            Me.SL = Trim(.SL)
            Me.ItemID = Trim(.ItemID)
            Me.Description = Trim(.Description)
            Me.SubDesc = Trim(.SubDescription)
            Me.VendorCode = Trim(.VenCode)
            ' Here Price receives the rounded number converted to text, without the currency
            ' formatting the inventory constructor applies.
            Me.Price = Math.Round(.ListPrice, 2)
            Me.ItemCost = Math.Round(.Cost, 2)
            Me.DeptCode = Trim(.DeptCode)
            Me.QOH = Math.Round(CDec(.QuanOH), 2)
            Me.DeptDescription = CAP.DBDepartment.Load(Me.DeptCode).Department
        End With
    End Sub

End Class

End Namespace
