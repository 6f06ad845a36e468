' Work order action view that takes save and print button definitions and a title.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IWorkOrderChoice

    WriteOnly Property Save() As ButtonFactory

    WriteOnly Property Print() As ButtonFactory

    WriteOnly Property Title() As String

End Interface
End Namespace
