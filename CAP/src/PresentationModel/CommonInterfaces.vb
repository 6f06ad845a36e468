' Holds one shared instance, created on the first call to Instance, whose NumberPad, EDC and
' Keyboard properties give callers one common place to store and reach these interface
' implementations.
Imports CAP.Model.Interfaces
Imports CAP.PresentationModel.Interfaces

Namespace PresentationModel
Public Class CommonInterfaces
  Private Shared mCommonInterfaces As CommonInterfaces

  Private Sub New()

  End Sub

  Public Shared Function Instance() As CommonInterfaces

    If mCommonInterfaces Is Nothing Then
      mCommonInterfaces = New CommonInterfaces()
    End If

    Return mCommonInterfaces

  End Function

  Property NumberPad As INumberPad
  Property EDC As IEDC
  Property Keyboard As IKeyboard

End Class
End Namespace
