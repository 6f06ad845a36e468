' Holds one tender summary row for DataContract serialization, written as Description, Qty, then
' Amount under its own XML namespace.
Imports System.Runtime.Serialization


Namespace Model.Presentation
<DataContract([Namespace]:="http://sales-data.example/tendersummary")>
Public Class TenderSummary
    <DataMember(Order:=1)> Public Property Description As String
    <DataMember(Order:=2)> Public Property Qty As Integer
    <DataMember(Order:=3)> Public Property Amount As Decimal

End Class
End Namespace
