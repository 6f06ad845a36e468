' Suspended sales view: a title, read-write grid headers, and PickList, PrintGrid and Dele button
' definitions.
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces
Public Interface ISuspend

    'Buttons
    WriteOnly Property Title() As String
    Property DGVHeader() As List(Of String)
    WriteOnly Property PickList() As ButtonFactory

    WriteOnly Property PrintGrid() As ButtonFactory

    WriteOnly Property Dele() As ButtonFactory

End Interface
End Namespace
