' Tender screen contract. The presenter writes the subtotal, tax, total and amount due, and shares
' the tender list. It uses the view's change-due and gift card activation views, its result, and
' prompt functions for yes/no answers, strings, offline EDC numbers and serial entry.
Imports CAP.Model.Presentation
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
''' <summary>
''' The four outcomes that ITender.result can hold.
''' </summary>
Public Enum ITenderResult
    Payment_Success
    Payment_Declined
    Payment_Error
    Payment_Canceled
End Enum

Public Interface ITender


    WriteOnly Property SubTotal As Decimal
    WriteOnly Property Tax As Decimal
    WriteOnly Property Total As Decimal
    Property lstTender() As List(Of Model.Domain.Tender)
    WriteOnly Property AmountDue As Decimal

    Property ChangeDue As IChangeDue
    Property GiftCardActivate As IGiftCardActivate
    Property result() As ITenderResult
    Function callSerial(ByVal psID As Integer, ByVal SavedState As Integer) As Boolean
    Function askYN(ByVal line As String) As Boolean
    Function getOfflineEDCNumber(ByVal DisplayMessage As String, ByVal Title As String) As String
    Function askString(ByVal DisplayMessage As String, ByVal line As String) As String
    Sub callLoadTender()
    Sub DefaultPanelView()
    Sub Show()

End Interface
End Namespace
