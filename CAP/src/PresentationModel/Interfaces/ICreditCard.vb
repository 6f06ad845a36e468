' Credit card view. The presenter reads the amount, Track2 and the keyed card fields, and writes
' back a response text.
Namespace PresentationModel.Interfaces
Public Interface ICreditCard
    ReadOnly Property Amount As Decimal

    ReadOnly Property Track2 As String
    ReadOnly Property Number As String
    ReadOnly Property ExpDate As String
    ReadOnly Property CVV As String
    ReadOnly Property Zip As String

    WriteOnly Property Response As String
End Interface
End Namespace
