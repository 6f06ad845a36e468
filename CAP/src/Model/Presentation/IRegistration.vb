Namespace Model.Presentation
''' <summary>
''' The registration screen's entries; IRegistrationLoad writes them to the screen.
''' </summary>
Public Interface IRegistration
    Property UserName As String
    Property Password As String
    Property Key As String
    Property Station As Short
End Interface
End Namespace
