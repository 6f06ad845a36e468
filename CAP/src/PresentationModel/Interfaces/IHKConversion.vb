' Hotkey setup view that takes six button definitions for import, paging, modify, save and reset,
' a title, and an HK set from configuration.
Imports CAP.Model.Domain
Imports CAP.Configuration
Namespace PresentationModel.Interfaces
Public Interface IHKConversion


    WriteOnly Property Import() As ButtonFactory
    WriteOnly Property Prev() As ButtonFactory
    WriteOnly Property sNext() As ButtonFactory
    WriteOnly Property ModifyB() As ButtonFactory
    WriteOnly Property SaveB() As ButtonFactory
    WriteOnly Property ResetDefault() As ButtonFactory

    WriteOnly Property Title() As String
    WriteOnly Property HotKeySet() As HK

End Interface
End Namespace
