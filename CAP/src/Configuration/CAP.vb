Namespace Configuration
''' <summary>
''' How the cash in a drawer is totalled: one drawer per salesperson, or one per station.
''' </summary>
Public Enum CashTotalCalculationMethod
    ByStation
    BySalesCode
End Enum

''' <summary>
''' Cash drawer and gift card settings, read once from CAP.INI: [CASH DRAWER] "Cash Total By"
''' ("Sales Code" totals by salesperson, anything else by station), "Cash Drop Minimum" and
''' "Cash Drop Maximum"; [CREDITCARD] "Gift Card SL".
''' </summary>
Public Class CAP
    Private Shared mCAP As CAP
    Public Property CalculationMethod As CashTotalCalculationMethod
    Public Property CashDropMinimum As Decimal
    Public Property CashDropMaximum As Decimal
    Public Property GiftCardSL As String

    Private Sub New()
        With INI.getInstance()
            If .getvalue("CASH DRAWER", "Cash Total By") = "Sales Code" Then
                CalculationMethod = CashTotalCalculationMethod.BySalesCode
            Else
                CalculationMethod = CashTotalCalculationMethod.ByStation
            End If
            CashDropMinimum = Val(.getvalue("CASH DRAWER", "Cash Drop Minimum", "0"))
            CashDropMaximum = Val(.getvalue("CASH DRAWER", "Cash Drop Maximum", "0"))
            GiftCardSL = .getvalue("CREDITCARD", "Gift Card SL")
        End With
    End Sub

    Public Shared Function Instance() As CAP
        If mCAP Is Nothing Then mCAP = New CAP
        Return mCAP
    End Function
End Class
End Namespace
