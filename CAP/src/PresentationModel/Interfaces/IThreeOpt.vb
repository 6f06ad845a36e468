' Three-option dialog that takes three button definitions and a title, with no result returned
' through this contract.
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces
Public Interface IThreeOpt

    WriteOnly Property Choice1() As ButtonFactory
    WriteOnly Property Choice2() As ButtonFactory
    WriteOnly Property Choice3() As ButtonFactory

    WriteOnly Property Title() As String

End Interface
End Namespace
