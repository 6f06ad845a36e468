' Quote action view that takes suspend, print and email button definitions and a title named
' Titel.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IQuoteChoice

    WriteOnly Property Suspend() As ButtonFactory

    WriteOnly Property Print() As ButtonFactory

    WriteOnly Property Email() As ButtonFactory

    WriteOnly Property Titel() As String

End Interface
End Namespace
