' Sales history view with rows held as untyped objects, plus headers, title, description and a
' print flag.
Namespace PresentationModel.Interfaces
Public Interface ICustomerSalesHistory
    Property PrintStatement As Boolean
    Property lstSalesHistory As List(Of Object)
    Property Title As String
    Property Description As String
    Property lstHeaders As List(Of String)
End Interface
End Namespace
