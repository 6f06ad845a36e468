' On-screen keyboard view. setDefault takes the starting text by reference, Show displays the
' keyboard, and ReturnValue holds the text.
Namespace PresentationModel.Interfaces
Public Interface IKeyboard

    Property ReturnValue() As String
    Sub Show()
    Sub setDefault(ByRef value As String)

End Interface
End Namespace
