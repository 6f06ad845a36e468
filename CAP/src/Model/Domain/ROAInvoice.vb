' Pairs an invoice with the amount applied to it and a paid-in-full flag; Copy is a shallow
' memberwise clone, so copies share the same Invoice.
Imports CAP.PresentationModel
Namespace Model.Domain
Public Class ROAInvoice
    Public Property Invoice As InvoiceForROA
    Public Property AmountApplied As Decimal
    Public Property PaidInFull As Boolean = False
    Public Sub New(ByRef sInoivce As InvoiceForROA)
        Invoice = sInoivce
        AmountApplied = 0
    End Sub
    Public Shared Function Copy(value As ROAInvoice) As ROAInvoice
        Return CType(value.MemberwiseClone, ROAInvoice)
    End Function
End Class
End Namespace
