' Holds one shared CashDrawer reference that any caller can set or read.
Namespace Model.Domain
Public Class CashDrawerContainer
    Public Shared Property CurrentCashDrawer As CashDrawer

End Class
End Namespace
