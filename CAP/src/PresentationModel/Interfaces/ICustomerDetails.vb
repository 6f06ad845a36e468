' Customer details view in three groups: write-only button definitions, write-only caption texts
' and read-write entry values. Nearly every entry is a string, even the money and date fields; the
' exceptions are AdditionalDetails, num and lstCustomer. The buttons and captions are write-only,
' so a presenter can set them but never read them back through this interface. Any state it needs
' later must be kept on its own side or in the entry properties.
Imports CAP.Model.Domain
Namespace PresentationModel.Interfaces
Public Interface ICustomerDetails
    'Buttons
    WriteOnly Property PrevName() As ButtonFactory
    WriteOnly Property NextName() As ButtonFactory
    WriteOnly Property EditName() As ButtonFactory
    WriteOnly Property Find() As ButtonFactory
    WriteOnly Property Add() As ButtonFactory
    WriteOnly Property SalesHistory() As ButtonFactory
    WriteOnly Property AccountHistory() As ButtonFactory
    WriteOnly Property viewList() As ButtonFactory
    'Labels
    WriteOnly Property LabelFirstName() As String
    WriteOnly Property LabelLastName() As String
    WriteOnly Property LabelCompany() As String
    WriteOnly Property LabelARCode() As String

    WriteOnly Property LabelEmail() As String
    WriteOnly Property LabelPhone() As String
    WriteOnly Property LabelCell() As String
    WriteOnly Property LabelFax() As String

    WriteOnly Property LabelAddress1() As String
    WriteOnly Property LabelAddress2() As String

    WriteOnly Property LabelCity() As String
    WriteOnly Property LabelState() As String
    WriteOnly Property LabelZip() As String
    WriteOnly Property LabelCountry() As String
    WriteOnly Property LabelTotal() As String

    WriteOnly Property LabelBalance() As String
    WriteOnly Property LabelCredit() As String
    WriteOnly Property LabelDiscount() As String

    WriteOnly Property LabelMailCode() As String
    WriteOnly Property LabelTaxCode() As String
    WriteOnly Property LabelPriceLevel() As String
    WriteOnly Property LabelFreqBuyer() As String
    WriteOnly Property LabelExt() As String

    WriteOnly Property LabelAdditional() As String
    WriteOnly Property LabelNotes() As String
    WriteOnly Property LabelStartDate() As String
    WriteOnly Property LabelGoal() As String
    WriteOnly Property LabelReward() As String
    WriteOnly Property LabelCurrBalance() As String
    WriteOnly Property LabelTotalAward() As String
    WriteOnly Property LabelRewards() As String
    'Entries

    Property FirstName() As String
    Property LastName() As String
    Property Company() As String
    Property ARCode() As String

    Property Email() As String
    Property Phone() As String
    Property Cell() As String
    Property Fax() As String

    Property Address1() As String
    Property Address2() As String

    Property City() As String
    Property State() As String
    Property Zip() As String
    Property Country() As String
    Property Total() As String

    Property Balance() As String
    Property Credit() As String
    Property Discount() As String

    Property MailCode() As String
    Property TaxCode() As String
    Property PriceLevel() As String
    Property FreqBuyer() As String
    Property Ext() As String

    ''' <summary>
    ''' AdditionalDetails uses the same CustomerAdditionalInfo list type as
    ''' ICustomer.AdditionalInformation.
    ''' </summary>
    Property AdditionalDetails() As List(Of CustomerAdditionalInfo)
    Property Notes() As String
    Property StartDate() As String
    Property Goal() As String
    Property Reward() As String
    Property CurrBalance() As String
    Property TotalAward() As String
    ''' <summary>
    ''' num is an integer kept beside lstCustomer. Both are read-write, so a presenter can put a
    ''' customer list and an integer on the view and read them back.
    ''' </summary>
    Property num() As Integer
    Property lstCustomer() As List(Of Model.Domain.Customer)


End Interface

End Namespace
