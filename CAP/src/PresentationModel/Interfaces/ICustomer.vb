' Customer edit view with read-write contact, address and account fields and a list of additional
' info entries. Show returns whether the customer was saved, canceled or deleted.
Imports CAP.Model.Domain

Namespace PresentationModel.Interfaces
Public Interface ICustomer

    Property ARCode As String
    Property Business As String
    Property FirstName As String
    Property LastName As String
    Property Phone As String
    Property PhoneExtn As String
    Property Fax As String
    Property Email As String
    Property CellPhone As String
    Property Zip As String
    Property Street As String
    Property Street2 As String
    Property City As String
    Property State As String

    Property Balance As Decimal
    Property TotalSales As Decimal
    Property LastSaleDate As Date
    Property Limit As Decimal
    ''' <summary>
    ''' PriceLevel is a single Char, not a string.
    ''' </summary>
    Property PriceLevel As Char

    Function Show() As ICustomerResult

    Property AdditionalInformation As List(Of CustomerAdditionalInfo)

End Interface

End Namespace
