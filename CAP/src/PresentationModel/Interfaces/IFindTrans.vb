' Find-transaction screen contract. It takes write-only button definitions for actions on a found
' sale, write-only label texts for the sale header and totals, a title and read-write grid
' headers.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface IFindTrans

    'Buttons
    WriteOnly Property Void() As ButtonFactory
    WriteOnly Property cReturn() As ButtonFactory
    WriteOnly Property Search() As ButtonFactory
    WriteOnly Property Up() As ButtonFactory
    WriteOnly Property Down() As ButtonFactory
    WriteOnly Property Print() As ButtonFactory
    WriteOnly Property Email() As ButtonFactory
    WriteOnly Property Gift() As ButtonFactory
    WriteOnly Property Pack() As ButtonFactory
    WriteOnly Property Ship() As ButtonFactory
    WriteOnly Property Remark() As ButtonFactory

    'Label
    WriteOnly Property Invoice() As String
    WriteOnly Property SalesCode() As String
    WriteOnly Property SoldTo() As String
    WriteOnly Property Remarks() As String
    WriteOnly Property lDate() As String
    WriteOnly Property Time() As String
    WriteOnly Property Station() As String
    WriteOnly Property SubTotal() As String
    WriteOnly Property TotalTax() As String
    WriteOnly Property TotalSale() As String
    WriteOnly Property ChangeDue() As String


    'DataGridView Content
    WriteOnly Property Title() As String
    ''' <summary>
    ''' DGVHeader is read-write, so the presenter can read back the header list it set.
    ''' </summary>
    Property DGVHeader() As List(Of String)


End Interface
End Namespace
