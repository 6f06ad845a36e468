' Ship-to view. It has next and previous button definitions, a name and four address lines, and an
' integer currentAddress with show flags for next and previous. SaveSale takes a request string
' and returns a Boolean.
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces
Public Interface IShipTo
    WriteOnly Property Title As String

    WriteOnly Property Nex() As ButtonFactory
    WriteOnly Property Prev() As ButtonFactory

    Property Name() As String
    Property Address1() As String
    Property Address2() As String
    Property Address3() As String
    Property Address4() As String
    Property currentAddress() As Integer
    Property ShowNext As Boolean
    Property ShowPrev As Boolean

    Function SaveSale(ByVal request As String) As Boolean

End Interface
End Namespace
