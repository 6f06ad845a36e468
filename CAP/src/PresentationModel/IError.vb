Namespace PresentationModel
''' <summary>
''' Critical: the program cannot go on with the job; User: the user can put it right.
''' </summary>
Public Enum ErrorType
    Critical
    User
End Enum

''' <summary>
''' Shows an error and how to resolve it; handed in by the program that uses this library.
''' </summary>
Public Interface IError
    Sub Show(ByVal psErrorText As String, ByVal psResolutionText As String, ByVal psErrorLevel As ErrorType)
End Interface
End Namespace
