' Remarks view with ten read-write remark strings, numbered 1 to 9 and then 0, and no list or
' count exposed.
Namespace PresentationModel.Interfaces
Public Interface IRemarks
    Property Remark1() As String
    Property Remark2() As String
    Property Remark3() As String
    Property Remark4() As String
    Property Remark5() As String
    Property Remark6() As String
    Property Remark7() As String
    Property Remark8() As String
    Property Remark9() As String
    Property Remark0() As String

End Interface
End Namespace
