' Work order form setters: a title; captions for description, work request, pickup and completion
' states, and estimated completion; and lists of hour and minute strings.
Namespace PresentationModel.Interfaces
Public Interface IWorkOrder

    WriteOnly Property Title() As String

    WriteOnly Property Desc() As String

    WriteOnly Property WorkReq() As String

    WriteOnly Property PickedUpDesc() As String

    WriteOnly Property HasBeenPickedUp() As String


    WriteOnly Property HasBeenCompl() As String

    WriteOnly Property EstComp() As String

    WriteOnly Property lstHours() As List(Of String)


    WriteOnly Property lstMin() As List(Of String)

End Interface
End Namespace
