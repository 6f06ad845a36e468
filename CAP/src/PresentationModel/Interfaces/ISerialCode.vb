' Serial code view. It holds item counts, active and inactive serial lists and the item name, plus
' a read-only new serial code entry.
Namespace PresentationModel.Interfaces
Public Interface ISerialCode
    Property ItemsInSale As Integer
    Property ItemsSelected As Integer
    Property lstSerialCodes As List(Of DBSerial)
    Property lstInactiveSerialCodes As List(Of SerialCode)
    Property ItemName As String
    ReadOnly Property NewSerialCode As String
End Interface
End Namespace
