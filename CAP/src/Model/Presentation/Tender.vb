' Builds presentation tenders by copying Amount and PaymentType from domain tenders, either one at
' a time or for a whole list, keeping the input order.
Namespace Model.Presentation
Public Class Tender
    Public Property Amount As Decimal
    Public Property PaymentType As String

    Public Sub New(ByRef DomainTender As CAP.Model.Domain.Tender)
        Me.Amount = DomainTender.Amount
        Me.PaymentType = DomainTender.PaymentType
    End Sub
    ''' <summary>
    ''' An empty input list yields an empty result list.
    ''' </summary>
    Public Shared Function List(ByRef lstTenders As List(Of CAP.Model.Domain.Tender)) As List(Of Tender)
        Dim lstTender As New List(Of Tender)

        For Each t As CAP.Model.Domain.Tender In lstTenders
            lstTender.Add(New Tender(t))
        Next

        Return lstTender
    End Function
End Class
End Namespace
