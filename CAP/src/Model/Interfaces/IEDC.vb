Namespace Model.Interfaces
''' <summary>
''' The card terminal (electronic data capture) the program hands in through CommonInterfaces.
''' </summary>
Public Interface IEDC
End Interface
End Namespace
