' Gift card view. The presenter reads the amount and card data and writes back a response text.
Namespace PresentationModel.Interfaces
Public Interface IGiftCard
    ReadOnly Property Amount As Decimal

    ReadOnly Property Track2 As String
    ReadOnly Property Number As String
    ReadOnly Property ExpDate As String

    WriteOnly Property Response As String
End Interface
End Namespace
