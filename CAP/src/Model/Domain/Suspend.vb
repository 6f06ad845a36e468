' Presents a held sale for display and lets it be resumed. Each property reads from the wrapped
' Hold, and Pullup loads that hold as a Sale and makes it the current sale.
Namespace Model.Domain
Public Class Suspend
    Private Hold As Hold
    Sub New(ByVal pHold As Hold)
        Me.Hold = pHold
    End Sub

    Public ReadOnly Property Reference() As String
        Get
            Return Hold.Reference
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            ' Without a customer the name is empty. Otherwise the business name and the person's
            ' name go on two lines.
            If Not Hold.HoldCustomer Is Nothing Then
                Return Hold.HoldCustomer.Business & vbCrLf & Hold.HoldCustomer.FirstName & " " & Hold.HoldCustomer.LastName
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property SalesCode() As String
        Get
            If Not Hold.SalesCode Is Nothing Then
                Return Hold.SalesCode.bs
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property TimeStamp() As Date
        Get
            Return Hold.HoldDateTime
        End Get
    End Property

    Public ReadOnly Property Total() As Decimal
        Get
            ' Rounds to two places using Math.Round's default rule, which sends midpoints to the
            ' even digit.
            Return Math.Round(Hold.Total, 2)
        End Get
    End Property

    Public Sub Pullup()
        Dim foreground As Sale = Sale.CurrentSale()
        foreground = Sale.LoadSale(Hold)
        Sale.MakeCurrent(foreground)
    End Sub
End Class
End Namespace
