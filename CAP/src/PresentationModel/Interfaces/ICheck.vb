' Check tender view. Show returns Accept or Cancel, and the amount and check number can be read.
Namespace PresentationModel.Interfaces
Public Enum CheckResult As Integer
    Accept
    Cancel
End Enum

Public Interface ICheck
    Property Amount As Decimal
    ReadOnly Property CheckNo As String

    Function Show() As CheckResult
End Interface
End Namespace
