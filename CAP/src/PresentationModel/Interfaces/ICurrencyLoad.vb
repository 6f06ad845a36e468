' Write-only setters that fill the currency form: Balanace and Reference values, a title and three
' caption texts.
Namespace PresentationModel.Interfaces
Public Interface ICurrencyLoad
    WriteOnly Property Balanace As Decimal
    WriteOnly Property Reference As String

    WriteOnly Property Title As String

    WriteOnly Property lbBalanace As String
    WriteOnly Property lbCurrency As String
    WriteOnly Property lbReference As String

End Interface
End Namespace
