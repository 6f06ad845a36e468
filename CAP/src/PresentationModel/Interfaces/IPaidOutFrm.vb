' Setters for the paid-out form's reference and amount captions and its title.
Namespace PresentationModel.Interfaces
Public Interface IPaidOutFrm
    WriteOnly Property lableReference() As String
    WriteOnly Property lableAmount() As String
    WriteOnly Property title() As String
End Interface
End Namespace
