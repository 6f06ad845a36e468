' Base styling: a background as an integer list, a font, and a read-write currency setting text.
Imports CAP.Configuration

Namespace PresentationModel.Interfaces
Public Interface IStyle
    WriteOnly Property Background As List(Of Integer)
    WriteOnly Property Font As DomainModel.Font

    Property CurrencySetting As String

End Interface
End Namespace
