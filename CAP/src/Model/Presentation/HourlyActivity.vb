Imports CAP.Model.DAO

Namespace Model.Presentation
''' <summary>
''' SaleAmount (Order 4) is serialized first. SaleTime and NumberSales share Order 5, so they follow
''' by name: NumberSales, then SaleTime.
''' </summary>
<Runtime.Serialization.DataContractAttribute([Namespace]:="http://datacontracts.example/HourlyActivity")> _
Public Class HourlyActivity

    ''' <summary>
    ''' SaleTime is a plain Integer with no range check, so any value a caller sets, including a
    ''' negative one, is passed on unchanged.
    ''' </summary>
    Private _SaleTime As Integer
    <Runtime.Serialization.DataMemberAttribute(Order:=5)> _
    Public Property SaleTime() As Integer
        Get
            Return Me._SaleTime
        End Get
        Set(ByVal value As Integer)
            Me._SaleTime = value
        End Set
    End Property

    ''' <summary>
    ''' The field is named _amount, but it is exposed and serialized as SaleAmount because the
    ''' DataMember attribute is on the property.
    ''' </summary>
    Private _amount As Decimal
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property SaleAmount() As Decimal
        Get
            Return Me._amount
        End Get
        Set(ByVal value As Decimal)
            Me._amount = value
        End Set
    End Property

    ''' <summary>
    ''' No member is marked IsRequired, so this stays 0 on a new or deserialized instance when it is
    ''' never set.
    ''' </summary>
    Private _NumberSales As Integer

    <Runtime.Serialization.DataMemberAttribute(Order:=5)> _
    Public Property NumberSales() As Integer
        Get
            Return Me._NumberSales
        End Get
        Set(ByVal value As Integer)
            Me._NumberSales = value
        End Set
    End Property

End Class
End Namespace
