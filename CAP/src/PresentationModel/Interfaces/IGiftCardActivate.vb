' Gift card activation view. Show takes the calling tender view by reference, Amount is
' read-write, and the card data and Operation are read-only.
Namespace PresentationModel.Interfaces
Public Interface IGiftCardActivate
    Property Amount As Decimal
    ReadOnly Property Operation As String

    ReadOnly Property Track2 As String
    ReadOnly Property Number As String
    ReadOnly Property ExpDate As String

    WriteOnly Property Response As String

    Sub Show(ByRef piTender As ITender)
End Interface
End Namespace
