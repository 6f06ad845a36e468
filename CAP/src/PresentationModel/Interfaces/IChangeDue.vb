' Change-due view taking a write-only decimal amount and title, plus Show.
Namespace PresentationModel.Interfaces
Public Interface IChangeDue
    WriteOnly Property ChangeDue() As Decimal

    WriteOnly Property Title As String

    Sub Show()
End Interface
End Namespace
