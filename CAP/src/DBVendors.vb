''' <summary>
''' Maps rows of the Vendors table to vendor objects that hold contact details, balances, payment
''' terms and flags. Initalize copies each column of the reader's current row straight into its
''' property by implicit conversion. Two column names differ from their properties: Date fills sDate
''' and Addresss2 fills Address2, so a rename on either side must keep these pairs matched. No null
''' check is made, so every listed column must be present and hold a non-null value that converts to
''' its property's type. A string column assigned to the Char fields Notes, CodeFlag or Poll keeps
''' only its first character. Business reads Empty until a row is read. The shared Load and LoadList
''' pass the caller's DBCondition list, a fresh instance and the table name to the DBTable
''' overloads. GetNewDBClass and GetNewLstDBClass return an empty instance and an empty list.
''' </summary>
Public Class DBVendors
    Inherits DBTable

    Private Const DBName As String = "Vendors"

    Public Property VendCode As String
    Public Property Business As String = "Empty"
    Public Property LastName As String
    Public Property Zip As String
    Public Property MailCode As String
    Public Property FirstName As String
    Public Property Address As String
    Public Property City As String
    Public Property State As String
    Public Property Phone As String
    Public Property Fax As String
    Public Property sDate As String
    Public Property Balance As Decimal
    Public Property Notes As Char
    Public Property ExpenseCD As String
    Public Property LastPaidAmt As Decimal
    Public Property Reference As String
    Public Property PaymentTerm As Integer
    Public Property CodeFlag As Char
    Public Property SplitBalanc As Decimal
    Public Property RecurAmt As Decimal
    Public Property Poll As Char
    Public Property PhoneExtn As String
    Public Property DiscountTerm As String
    Public Property Address2 As String
    Public Property Email As String
    Public Property CellPhone As String

    
    Public Sub Initalize(ByRef pReader As System.Data.OleDb.OleDbDataReader)
        VendCode = pReader.Item("VendCode")
        Business = pReader.Item("Business")
        LastName = pReader.Item("LastName")
        Zip = pReader.Item("Zip")
        MailCode = pReader.Item("MailCode")
        FirstName = pReader.Item("FirstName")
        Address = pReader.Item("Address")
        City = pReader.Item("City")
        State = pReader.Item("State")
        Phone = pReader.Item("Phone")
        Fax = pReader.Item("Fax")
        sDate = pReader.Item("Date")
        Balance = pReader.Item("Balance")
        Notes = pReader.Item("Notes")
        ExpenseCD = pReader.Item("ExpenseCD")
        LastPaidAmt = pReader.Item("LastPaidAmt")
        Reference = pReader.Item("Reference")
        PaymentTerm = pReader.Item("PaymentTerm")
        CodeFlag = pReader.Item("CodeFlag")
        SplitBalanc = pReader.Item("SplitBalanc")
        RecurAmt = pReader.Item("RecurAmt")
        Poll = pReader.Item("Poll")
        PhoneExtn = pReader.Item("PhoneExtn")
        DiscountTerm = pReader.Item("DiscountTerm")
        Address2 = pReader.Item("Addresss2")
        Email = pReader.Item("Email")
        CellPhone = pReader.Item("CellPhone")
    End Sub

    Public Overloads Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBVendors

        Dim ret_Val As New DBVendors

        Return Load(lstDBCondition, ret_Val, DBName)

    End Function
    Public Function GetNewDBClass() As DBVendors
        Return New DBVendors
    End Function
    Public Function GetNewLstDBClass() As List(Of DBVendors)
        Return New List(Of DBVendors)
    End Function
    Public Overloads Shared Function LoadList(lstDBCondition As List(Of DBCondition)) As List(Of DBVendors)

        Dim Vendors As New DBVendors

        Return LoadList(lstDBCondition, Vendors, DBName)


    End Function
End Class
