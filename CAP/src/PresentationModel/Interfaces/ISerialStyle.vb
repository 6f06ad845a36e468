' Serial entry styling: caption texts for need, have and serial code, a help site string, and
' button definitions for return, help and auto-select.
Namespace PresentationModel.Interfaces
Public Interface ISerialStyle

    WriteOnly Property LabelNeed As String
    WriteOnly Property LabelHave As String
    WriteOnly Property LabelSerialCode As String
    WriteOnly Property HelpSite As String


    WriteOnly Property bReturn() As Model.Domain.ButtonFactory
    WriteOnly Property Help() As Model.Domain.ButtonFactory
    WriteOnly Property AutoSel() As Model.Domain.ButtonFactory

End Interface
End Namespace
