' Main sale screen contract. The presenter pushes a bound line-item list, totals, messages, a
' customer summary, hotkeys and image data. It reads the typed item identifier and the current
' line number. It also calls into the view for prompts: serial entry, break-pack links, return
' questions, age checks and adding a customer.
Imports CAP.Model.Presentation
Imports CAP.Configuration
Namespace PresentationModel.Interfaces
Public Interface IMainPOS

    WriteOnly Property LineItemList() As System.ComponentModel.BindingList(Of LineItem)

    Property ItemIdentifier() As String

    WriteOnly Property Message() As String
    WriteOnly Property Warning() As String
    WriteOnly Property SubTotal() As Decimal
    WriteOnly Property Tax() As Decimal
    WriteOnly Property Total() As Decimal
    ReadOnly Property LineNum() As Integer

    WriteOnly Property Customer() As String
    WriteOnly Property Balance() As String
    WriteOnly Property LastSaleDate() As String

    ''' <summary>
    ''' NumberPad is read-write, which lets the presenter reach the view's INumberPad for decimal
    ''' entry.
    ''' </summary>
    Property NumberPad() As INumberPad
    WriteOnly Property HotKeySet() As HK
    WriteOnly Property LoadImageLocation() As String
    WriteOnly Property LoadImageSubTitle() As String
    WriteOnly Property SaleRemarks() As String

    Sub callSerial(ByVal psID As Integer, ByVal SavedState As Integer)

    Function BreakPackLink(ByVal product As String) As String
    Function ItemReturn1(ByVal Message As String) As Boolean
    Function ItemReturn2(ByVal a As List(Of String), ByVal b As String) As Integer

    Function AgeVerify(ByVal AgeNeeded As Date) As Integer
    Function AddCustomerToSale() As Boolean


End Interface
End Namespace
