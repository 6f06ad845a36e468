''' <summary>
''' Holds a tax rate, amount, tax and code, adding no loading or saving to DBTable.
''' </summary>
Public Class DBTax
	Inherits DBTable

	Public Property Rate As Double
	Public Property Amount As Decimal
	Public Property Tax As Decimal
	Public Property Code As Char

End Class
