' Holds one transaction detail row, flattened for DataContract serialization: sale, cost and
' profit figures, customer and station codes, five fixed tender slots and five tax and tax-rate
' pairs. The Order values set element order, but the serializer uses only their relative rank, so
' gaps such as 10 and 19 change nothing, and members sharing a rank are written alphabetically
' within it.
Imports System.Runtime.Serialization


Namespace Model.Presentation
''' <summary>
''' The namespace is part of each serialized element's qualified name, so readers must use the same
''' string.
''' </summary>
<DataContract([Namespace]:="http://sales-data.example/transactiondetail")>
Public Class TransactionDetail
    <DataMember(Order:=1)> Public Property Invoice As String
    <DataMember(Order:=2)> Public Property Qty As Integer
    <DataMember(Order:=3)> Public Property Description As String
    <DataMember(Order:=4)> Public Property SaleDate As String
    <DataMember(Order:=5)> Public Property SaleTime As String
    <DataMember(Order:=6)> Public Property Price As Decimal
    <DataMember(Order:=7)> Public Property TotalSaleAmount As Decimal
    <DataMember(Order:=8)> Public Property Cost As Decimal
    <DataMember(Order:=9)> Public Property TotalCost As Decimal
    <DataMember(Order:=11)> Public Property Profit As Decimal
    <DataMember(Order:=12)> Public Property ProfitRate As Decimal
    <DataMember(Order:=13)> Public Property ARCode As String
    <DataMember(Order:=14)> Public Property Business As String
    <DataMember(Order:=15)> Public Property FullName As String
    <DataMember(Order:=16)> Public Property SL As String
    <DataMember(Order:=17)> Public Property Station As String
    <DataMember(Order:=18)> Public Property SCode As String
    ''' <summary>
    ''' Each tender slot n is a TendTypen, TendAmountn, TendRefn triple; slots never set keep their
    ''' defaults, Nothing for strings and zero for Decimal.
    ''' </summary>
    <DataMember(Order:=20)> Public Property TendType1 As String
    <DataMember(Order:=21)> Public Property TendAmount1 As Decimal
    <DataMember(Order:=22)> Public Property TendRef1 As String
    <DataMember(Order:=23)> Public Property TendType2 As String
    <DataMember(Order:=24)> Public Property TendAmount2 As Decimal
    <DataMember(Order:=25)> Public Property TendRef2 As String
    <DataMember(Order:=26)> Public Property TendType3 As String
    <DataMember(Order:=27)> Public Property TendAmount3 As Decimal
    <DataMember(Order:=28)> Public Property TendRef3 As String
    <DataMember(Order:=29)> Public Property TendType4 As String
    <DataMember(Order:=30)> Public Property TendAmount4 As Decimal
    <DataMember(Order:=31)> Public Property TendRef4 As String
    <DataMember(Order:=32)> Public Property TendType5 As String
    <DataMember(Order:=33)> Public Property TendAmount5 As Decimal
    <DataMember(Order:=34)> Public Property TendRef5 As String
    ''' <summary>
    ''' Taxed shares Order 34 with TendRef5, so by the alphabetical tie-break it is written before
    ''' TendRef5.
    ''' </summary>
    <DataMember(Order:=34)> Public Property Taxed As String
    <DataMember(Order:=35)> Public Property Tax1 As Decimal
    <DataMember(Order:=36)> Public Property Tax2 As Decimal
    <DataMember(Order:=37)> Public Property Tax3 As Decimal
    <DataMember(Order:=38)> Public Property Tax4 As Decimal
    <DataMember(Order:=39)> Public Property Tax5 As Decimal
    <DataMember(Order:=40)> Public Property TaxRate1 As Decimal
    <DataMember(Order:=41)> Public Property TaxRate2 As Decimal
    <DataMember(Order:=42)> Public Property TaxRate3 As Decimal
    <DataMember(Order:=43)> Public Property TaxRate4 As Decimal
    <DataMember(Order:=44)> Public Property TaxRate5 As Decimal

    ''' <summary>
    ''' Product shares Order 3 with Description, so it is written right after Description and before
    ''' SaleDate.
    ''' </summary>
    <DataMember(Order:=3)> Public Property Product As String

End Class
End Namespace
