' Layaway manager view. It takes three button definitions for payment, cancel and change, a title
' and caption texts. DGVHeader1 and DGVHeader2 are separate header lists, one for each grid; the
' labels name these payments and line items.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface ILoadLayawayManager


    WriteOnly Property Title() As String

    WriteOnly Property Payment() As ButtonFactory
    WriteOnly Property CancelLayaway() As ButtonFactory

    WriteOnly Property Change() As ButtonFactory


    WriteOnly Property labelCustomer() As String
    WriteOnly Property labelReference() As String
    WriteOnly Property labelTotal() As String
    WriteOnly Property labelAmountDue() As String

    WriteOnly Property labelLayawayPayments() As String
    WriteOnly Property labelLineItems() As String

    Property DGVHeader1() As List(Of String)
    Property DGVHeader2() As List(Of String)


End Interface
End Namespace
