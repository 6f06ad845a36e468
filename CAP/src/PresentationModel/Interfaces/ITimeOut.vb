' Timeout contract with a single LogIn call that takes no parameters.
Namespace PresentationModel.Interfaces
Public Interface ITimeOut
    Sub LogIn()
End Interface
End Namespace
