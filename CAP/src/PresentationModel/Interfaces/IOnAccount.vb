' On-account charge view. Balances are written in, the charge and reference are read-write,
' Message returns a Boolean, and CloseForm closes the form.
Namespace PresentationModel.Interfaces
Public Interface IOnAccount
    WriteOnly Property BalanceDue As Decimal
    WriteOnly Property AccountBalance As Decimal
    Property ChargeAccount As Decimal
    WriteOnly Property NewAccountBalance As Decimal
    Property Reference As String

    Function Message(ByVal value As String) As Boolean
    Sub CloseForm()
End Interface
End Namespace
