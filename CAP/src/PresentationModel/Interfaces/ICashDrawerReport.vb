' Cash drawer report view. The presenter reads boolean choices and a start and end time, sets
' label texts, and calls Show.
Namespace PresentationModel.Interfaces
Public Interface ICashDrawerReport
    Property ChooseTimeOrAllDay() As Boolean
    Property ChooseSalesCodeOrStation() As Boolean
    Property PrintSaleSummary() As Boolean
    Property StartTime() As DateTime
    Property EndTime() As DateTime
    Property lableTop() As String
    Property lableSubTotal() As String
    Property lableTotal() As String


    Sub Show()
End Interface
End Namespace
