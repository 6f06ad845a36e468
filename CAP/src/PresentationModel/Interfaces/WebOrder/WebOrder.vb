' Web order view contracts: IWebLogin holds a key, an ID and a password, IWebProcess receives line
' items and exposes a read-only sID, and IWebOrderOverview receives the order list.
Option Explicit On
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces.WebOrder
    Public Interface IWebLogin
        Property WebKey() As String
        Property WebID() As String
        Property WebPassword() As String
        WriteOnly Property Message() As String
    End Interface

    Public Interface IWebProcess
        WriteOnly Property lLineItem() As List(Of LineItem)
        ReadOnly Property sID() As String
        WriteOnly Property Message() As String
    End Interface

    Public Interface IWebOrderOverview
        WriteOnly Property lstWebOrder() As List(Of Model.Domain.WebOrder)
    End Interface
End Namespace
