' Turns a domain line item into display values. Quantity and SL are copied as they are, the
' description may be extended with the sub-description, and the price and line total become
' currency strings in the culture named by the style sheet's currency code.
Imports System.Globalization
Imports CAP.Configuration

Namespace PresentationModel
  Public Class LineItem

    Public Property Qty As Decimal
    Public Property SL As String
    Public Property Description As String
    Public Property Price As String
    Public Property Total As String

    Public Sub New(pLineItem As Model.Domain.LineItem)
      With pLineItem
        Qty = .Qty
        SL = .SL
        Description = .Description
        ' The sub-description is added only when the store setting is on and the sub-description
        ' is neither null nor blank; for example, "Shirt" with "Large" becomes "Shirt", a line
        ' break, and "- Large".
        If (StoreSettings.getInstance.ShowSubDescOnMain = True) Then
          If (.SubDescription IsNot Nothing) Then
            If (Not Trim(.SubDescription) = "") Then
              Description += vbCrLf + "- " + .SubDescription
            End If
          End If
        End If
        ' CreateSpecificCulture treats currencyCode as a culture name and throws if it is not one;
        ' "C" then applies that culture's currency symbol and number of decimals.
        Price = .SalePrice.ToString("C", CultureInfo.CreateSpecificCulture(Model.Domain.StyleSheet.getInstance().Main.currencyCode))
        Total = .LineTotal.ToString("C", CultureInfo.CreateSpecificCulture(Model.Domain.StyleSheet.getInstance().Main.currencyCode))
      End With
    End Sub
  End Class
End Namespace
