''' <summary>
''' Shared ErrorHandler used by TenderType; it is Nothing until assigned.
''' </summary>
Public Class ErrorHandlerContainer
    Public Shared Property ErrorHandler() As ErrorHandler
End Class
