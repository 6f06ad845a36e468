' Serializable row for one item's discount promotion: identifiers and descriptions, list and promo
' prices, quantity sold and totals. Each value is a plain backing field with no validation or
' calculation. The DataContractSerializer writes lower Order values first and sorts members of the
' same Order by name. That gives ListPrice, PromoPrice, PromoPriceTotal and TotalDiscount first,
' then QtySold, then Description, ItemID, PromoDate, SL and SubDescription.
Namespace Model.Presentation
<Runtime.Serialization.DataContractAttribute([Namespace]:="http://datacontracts.example/DiscountPromo")> _
Public Class DiscountPromo


    Private _itemID As String
    ''' <summary>
    ''' Shares Order 6 with the other text members, so its position on the wire comes from name
    ''' order, not declaration order.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property ItemID() As String
        Get
            Return Me._itemID
        End Get
        Set(ByVal value As String)
            Me._itemID = value
        End Set
    End Property

    Private _sl As String
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property SL() As String
        Get
            Return Me._sl
        End Get
        Set(ByVal value As String)
            Me._sl = value
        End Set
    End Property

    Private _description As String
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property Description() As String
        Get
            Return Me._description
        End Get
        Set(ByVal value As String)
            Me._description = value
        End Set
    End Property

    Private _subDescription As String
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property SubDescription() As String
        Get
            Return Me._subDescription
        End Get
        Set(ByVal value As String)
            Me._subDescription = value
        End Set
    End Property

    Private _listPrice As Decimal
    ''' <summary>
    ''' Order 4 puts the decimal amounts ahead of every other member.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property ListPrice() As Decimal
        Get
            Return Me._listPrice
        End Get
        Set(ByVal value As Decimal)
            Me._listPrice = value
        End Set
    End Property

    Private _PromoDate As String
    ''' <summary>
    ''' Held as text, and nothing here parses or checks its format.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property PromoDate() As String
        Get
            Return Me._PromoDate
        End Get
        Set(ByVal value As String)
            Me._PromoDate = value
        End Set
    End Property

    Private _PromoPrice As Decimal
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property PromoPrice() As Decimal
        Get
            Return Me._PromoPrice
        End Get
        Set(ByVal value As Decimal)
            Me._PromoPrice = value
        End Set
    End Property

    Private _QtySold As Integer
    ''' <summary>
    ''' QtySold is the only member with Order 5, so it sits between the amounts and the text
    ''' members.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=5)> _
    Public Property QtySold() As Integer
        Get
            Return Me._QtySold
        End Get
        Set(ByVal value As Integer)
            Me._QtySold = value
        End Set
    End Property

    Private _PromoPriceTotal As Decimal
    ''' <summary>
    ''' Stored as given; the class does not compute it from PromoPrice and QtySold.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property PromoPriceTotal() As Decimal
        Get
            Return Me._PromoPriceTotal
        End Get
        Set(ByVal value As Decimal)
            Me._PromoPriceTotal = value
        End Set
    End Property

    Private _TotalDiscount As Decimal
    ''' <summary>
    ''' Likewise stored as given, not computed from ListPrice and PromoPrice.
    ''' </summary>
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property TotalDiscount() As Decimal
        Get
            Return Me._TotalDiscount
        End Get
        Set(ByVal value As Decimal)
            Me._TotalDiscount = value
        End Set
    End Property
End Class
End Namespace
