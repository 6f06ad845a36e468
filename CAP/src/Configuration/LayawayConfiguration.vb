' Holds the layaway fee and minimum-payment settings as one shared object that is created on first
' use. Instance builds it, and the private constructor copies the five values from Common.Instance
' at that moment.
Namespace Configuration
Public Class LayawayConfiguration

#Region "Properties"
    Public Property StartupFee() As Decimal
    Public Property CancelFee() As Decimal
    Public Property MinPercent() As Decimal
    Public Property MinDollar() As Decimal
    Public Property PullLayaway As Boolean
#End Region

    Private Sub New()
        With Common.Instance
            StartupFee = .StartupFee
            CancelFee = .CancelFee
            MinPercent = .MinPercent
            MinDollar = .MinDollar
            PullLayaway = .PullLayaway
        End With
    End Sub

#Region "Singleton"
    Private Shared mLayawayConfiguration As LayawayConfiguration
    Public Shared Function Instance() As LayawayConfiguration
        ' The object is created on the first call only, and the values copied then are never
        ' refreshed from Common afterwards.
        If mLayawayConfiguration Is Nothing Then mLayawayConfiguration = New LayawayConfiguration
        Return mLayawayConfiguration
    End Function
#End Region

End Class
End Namespace
