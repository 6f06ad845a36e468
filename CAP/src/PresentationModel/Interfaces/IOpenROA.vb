' ROA list view with a read-write grid header list and title.
Namespace PresentationModel.Interfaces
Public Interface IOpenROA

    Property DGVHeader() As List(Of String)

    Property Title() As String
End Interface
End Namespace
