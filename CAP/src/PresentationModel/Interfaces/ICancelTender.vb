' Contracts for cancelling tenders: a grid header list and title for styling, and a call that
' takes a tender list by reference.
Namespace PresentationModel.Interfaces
Public Interface ICancelTenderStyle

    Property DGVHeader As List(Of String)
    WriteOnly Property Title As String

End Interface

Public Interface ICancelTenders
    Function CancelTenders(ByRef value As List(Of Model.Presentation.Tender)) As Object
End Interface
End Namespace
