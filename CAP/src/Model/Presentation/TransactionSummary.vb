' Holds one transaction summary row for DataContract serialization, with members written in their
' numbered Order from SaleDate to Status under their own XML namespace.
Imports System.Runtime.Serialization


Namespace Model.Presentation
<DataContract([Namespace]:="http://sales-data.example/transactionsummary")>
Public Class TransactionSummary
    <DataMember(Order:=1)> Public Property SaleDate As String
    <DataMember(Order:=2)> Public Property SaleTime As String
    ''' <summary>
    ''' SaleAmount, Cost, Tax, Total and Profit are stored as given; nothing here derives Total or
    ''' Profit from the others.
    ''' </summary>
    <DataMember(Order:=3)> Public Property SaleAmount As Decimal
    <DataMember(Order:=4)> Public Property Cost As Decimal
    <DataMember(Order:=5)> Public Property Tax As Decimal
    <DataMember(Order:=6)> Public Property Total As Decimal
    <DataMember(Order:=7)> Public Property Profit As Decimal
    <DataMember(Order:=8)> Public Property Invoice As String
    <DataMember(Order:=9)> Public Property Description As String
    <DataMember(Order:=10)> Public Property Status As String


End Class
End Namespace
