' Layaway pull-up list view with a write-only title and read-write grid headers.
Namespace PresentationModel.Interfaces
Public Interface ILayawayPullup

    WriteOnly Property Title() As String
    Property DGVHeader() As List(Of String)


End Interface
End Namespace
