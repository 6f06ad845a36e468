' Write-only caption setters for a registration form: title, user name, password, key and station.
Namespace PresentationModel.Interfaces
Public Interface IRegistrationLoad
    WriteOnly Property Title() As String

    WriteOnly Property UserName() As String

    WriteOnly Property Password() As String

    WriteOnly Property Key() As String

    WriteOnly Property Station() As String

End Interface
End Namespace
