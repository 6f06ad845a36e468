' Internal-use view holding a reference text and a list of rows, displayed by Show.
Imports CAP.Model.Presentation
Namespace PresentationModel.Interfaces
Public Interface IInternalUse
    Property Reference() As String

    Property lstInternalUses() As List(Of InternalUseRow)

    Sub Show()

End Interface

End Namespace
