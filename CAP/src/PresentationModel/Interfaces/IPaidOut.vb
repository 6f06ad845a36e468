' Paid-out view with read-write amount, reference, sales code and customer fields, plus Show.
Namespace PresentationModel.Interfaces
Public Interface IPaidOut
    Property Amount As Decimal
    Property Reference As String
    Property SalesCode As String
    Property ARCode As String
    Property Name As String
    Property Business As String


    Sub Show()
End Interface
End Namespace
