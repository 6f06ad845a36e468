' Pull-up list view with a write-only title and a read-write grid column list.
Namespace PresentationModel.Interfaces
Public Interface IPullUpListLoad
    WriteOnly Property Title As String
    Property lstDGV As List(Of String)
End Interface
End Namespace
