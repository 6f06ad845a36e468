' Setters for the ROA form: a title, captions for payment, reference, balance, ARCode and name,
' and an invoice button definition.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IROALoad
    WriteOnly Property title() As String

    WriteOnly Property lablePay() As String

    WriteOnly Property lableRef() As String
    WriteOnly Property lableBal() As String
    WriteOnly Property lableARCode() As String
    WriteOnly Property lableName() As String

    WriteOnly Property Invoice() As ButtonFactory


End Interface
End Namespace
