' Holds one sales-history line as plain data; only Total is numeric, while date, quantity and
' price are kept as strings.
Namespace PresentationModel
Public Class SalesHistory

  Public Property sDate As String

  Public Property Description As String

  Public Property Qty As String

  Public Property Price As String

  Public Property Total As Decimal

  Public Property Invoice As String

  Public Property SL As String

  Public Property ItemID As String

  Public Property SubDescription As String

End Class
End Namespace
