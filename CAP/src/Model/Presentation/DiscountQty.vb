Namespace Model.Presentation
''' <summary>
''' Members with lower Order values come first, and members that share one are sorted by name. That
''' gives ListPrice, QtyPrice, TotalDiscount, TotalQtyPrice, then QtySold, then Description, ItemID,
''' SL, SaleDate, SubDescription. Changing a name or an Order changes what clients receive.
''' </summary>
<Runtime.Serialization.DataContractAttribute([Namespace]:="http://datacontracts.example/DiscountQty")> _
Public Class DiscountQty


    ''' <summary>
    ''' The DataMember attribute sits on the property, not on this field, so the wire element is
    ''' named ItemID after the property.
    ''' </summary>
    Private _itemID As String
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property ItemID() As String
        Get
            Return Me._itemID
        End Get
        Set(ByVal value As String)
            Me._itemID = value
        End Set
    End Property

    ''' <summary>
    ''' Like the other String fields here, this starts as Nothing, so an instance whose SL was never
    ''' set is serialized with a null element.
    ''' </summary>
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

    ''' <summary>
    ''' ListPrice, QtyPrice, TotalQtyPrice and TotalDiscount are stored independently. Nothing in
    ''' this class derives a total from a unit price and QtySold, so whoever sets QtySold must also
    ''' set the totals.
    ''' </summary>
    Private _listPrice As Decimal
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property ListPrice() As Decimal
        Get
            Return Me._listPrice
        End Get
        Set(ByVal value As Decimal)
            Me._listPrice = value
        End Set
    End Property

    ''' <summary>
    ''' This field's name differs from its property. Renaming the field leaves the serialized form
    ''' unchanged, but renaming SaleDate changes it. The date travels as free text, with no parsing
    ''' or format check here.
    ''' </summary>
    Private _Date As String
    <Runtime.Serialization.DataMemberAttribute(Order:=6)> _
    Public Property SaleDate() As String
        Get
            Return Me._Date
        End Get
        Set(ByVal value As String)
            Me._Date = value
        End Set
    End Property

    Private _QtyPrice As Decimal
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property QtyPrice() As Decimal
        Get
            Return Me._QtyPrice
        End Get
        Set(ByVal value As Decimal)
            Me._QtyPrice = value
        End Set
    End Property

    ''' <summary>
    ''' An Integer, so a fractional quantity cannot be held, and nothing checks that it is
    ''' non-negative.
    ''' </summary>
    Private _QtySold As Integer
    <Runtime.Serialization.DataMemberAttribute(Order:=5)> _
    Public Property QtySold() As Integer
        Get
            Return Me._QtySold
        End Get
        Set(ByVal value As Integer)
            Me._QtySold = value
        End Set
    End Property

    ''' <summary>
    ''' No member is marked IsRequired, so a message without this element deserializes with it left
    ''' at the Decimal default of 0 instead of failing.
    ''' </summary>
    Private _TotalQtyPrice As Decimal
    <Runtime.Serialization.DataMemberAttribute(Order:=4)> _
    Public Property TotalQtyPrice() As Decimal
        Get
            Return Me._TotalQtyPrice
        End Get
        Set(ByVal value As Decimal)
            Me._TotalQtyPrice = value
        End Set
    End Property

    Private _TotalDiscount As Decimal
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
