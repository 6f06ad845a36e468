' Maps a frequent-buyer record between DBFrequentBuyer and typed properties. Loading by code turns
' the stored start-date text into a Date. Save builds a fresh DBFrequentBuyer and writes the date
' back in the same text layout.
Namespace Model.Domain
    Public Class FrequentBuyer

#Region "Properties"
        Public Property Arcode As String
        Public Property AwardTotAmt As Decimal
        Public Property StartDate As Date
        Public Property CurBalance As Decimal
        Public Property Goal As Decimal
        Public Property AwardAmount As Decimal
#End Region

        Public Sub New()
            Me.Arcode = "Empty"
        End Sub

        Public Sub New(ByVal pARCode As String)
            Dim fb As DBFrequentBuyer = DBFrequentBuyer.Load(pARCode)
            With fb
                Me.Arcode = pARCode
                Me.AwardTotAmt = .AwardTotAmt
                ' Text of five characters or fewer leaves StartDate at its default. Otherwise the
                ' first four characters become the year, characters five and six the month, and
                ' the last two the day.
                If Trim(.StartDate).Length > 5 Then
                    Dim year As Integer = CInt(Left(.StartDate, 4))
                    Dim month As Integer = CInt(Mid(.StartDate, 5, 2))
                    Dim day As Integer = CInt(Right(.StartDate, 2))
                    Me.StartDate = New Date(year, month, day)
                End If
                Me.CurBalance = .CurBalance
                Me.Goal = .Goal
                Me.AwardAmount = .AwardAmount
            End With
        End Sub

        Public Sub Save()
            Dim buyer As New DBFrequentBuyer
            With buyer
                .Arcode = Me.Arcode
                .AwardTotAmt = Me.AwardTotAmt
                ' Written as yyyyMMdd, the layout the constructor parses. An unset StartDate is
                ' saved as "00010101".
                .StartDate = Me.StartDate.ToString("yyyyMMdd")
                .CurBalance = Me.CurBalance
                .Goal = Me.Goal
                .AwardAmount = Me.AwardAmount
                .Save()
            End With
        End Sub

    End Class
End Namespace
