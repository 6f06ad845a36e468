' Holds one line of a held sale and moves it between a sale's LineItem and the stored DBHoldLine
' record. A line is built from a LineItem when a sale is put on hold, or from a DBHoldLine when it
' is read back, either singly or per hold through LoadList. Load and both Save overloads mirror
' each other's column mapping: Qty goes to Shipped, Taxed becomes "Y" or "N", and the sales code
' is stored by its bs value. Only the fields named in Save are written, so Kit, Serialized,
' Vendor, Ordered, SubDescription and TaxAmount do not come back through Load.
Namespace DomainModel.Hold
Public Class HoldLine
    Public Property Amount() As Decimal
    Public Property Cost() As Decimal
    Public Property Department() As String
    Public Property Description() As String
    Public Property Discount() As Double
    Public Property [Exception]() As String
    Public Property Kit() As String
    Public Property KitQty() As String
    Public Property LineTax() As Decimal
    Public Property OriginalPrice() As Decimal
    Public Property Price() As Decimal
    Public Property Qty() As Decimal
    Public Property SellingSalesCode() As CAP.Model.Domain.SalesCode
    Public Property Serialized() As Char
    Public Property SL() As String
    Public Property Spare() As String
    Public Property Reference() As String
    Public Property TaxAmount() As Decimal
    Public Property Taxed() As Boolean
    Public Property Vendor() As String
    Public Property Ordered() As Decimal
    Public Property SubDescription() As String
    Public Property LineNum() As Integer
    Public Property HoldUID() As Integer
    ''' <summary>
    ''' Copies a sale line under the hold's names: LineTotal becomes Amount, DiscountPercent becomes
    ''' Discount, ListPrice becomes OriginalPrice and SalePrice becomes Price; HoldUID and Reference
    ''' keep their defaults until set.
    ''' </summary>
    Public Sub New(ByVal pLineItem As Model.Domain.LineItem)
        With pLineItem
            Me.Amount = .LineTotal
            Me.Cost = .Cost
            Me.Department = .DepartmentCode
            Me.Description = .Description
            Me.Discount = .DiscountPercent
            Me.Exception = .Exception
            Me.LineTax = .LineTax
            Me.OriginalPrice = .ListPrice
            Me.Price = .SalePrice
            Me.Qty = .Qty
            Me.SellingSalesCode = .SellingSalesCode
            Me.Serialized = .Serialized
            Me.SL = .SL
            ' TaxAmount takes the same LineTax value, so the two match for lines built here.
            Me.TaxAmount = .LineTax
            Me.Taxed = .Taxed
            Me.Vendor = .Vendor
            Me.Ordered = .Order
            Me.SubDescription = .SubDescription
            Me.LineNum = .LineNum
        End With
    End Sub
    Public Sub New(ByVal pDBHoldLine As DBHoldLine)
        Me.Load(pDBHoldLine)
    End Sub
    ''' <summary>
    ''' The argument is passed to DBHoldLine.Load to fetch one record, and that record is then
    ''' copied into this object.
    ''' </summary>
    Public Sub Load(ByVal HoldUID As Integer)
        Dim oHl As DBHoldLine = DBHoldLine.Load(HoldUID)
        Me.Load(oHl)
    End Sub
    ''' <summary>
    ''' Builds one HoldLine per stored line for the hold; if none are stored, the result is an empty
    ''' list, not Nothing.
    ''' </summary>
    Public Shared Function LoadList(ByVal HoldUID As Integer) As List(Of HoldLine)
        Dim lstHoldLine As New List(Of HoldLine)
        Dim oHoldLines As List(Of DBHoldLine) = DBHoldLine.LoadList(HoldUID)
        For Each hLine As DBHoldLine In oHoldLines
            lstHoldLine.Add(New HoldLine(hLine))
        Next
        Return lstHoldLine
    End Function
    Public Sub Load(ByVal pDBHoldLine As DBHoldLine)
        With pDBHoldLine
            Me.Amount = .Amount
            Me.Cost = .Cost
            Me.Department = .Dept
            Me.Description = .Desc
            Me.Discount = .Discount
            Me.Exception = .Exception
            Me.LineTax = .LineTax
            Me.OriginalPrice = .OrigPrice
            Me.Price = .Price
            ' The stored Shipped column is what holds the line quantity.
            Me.Qty = .Shipped
            ' The sales code is stored only as its code value, so each loaded line performs a
            ' SalesCode.Load lookup.
            Me.SellingSalesCode = Model.Domain.SalesCode.Load(.SCode)
            Me.SL = .SL
            ' Only the exact value "Y" counts as taxed; "N", an empty value or Nothing all give
            ' False.
            If .TaxIt = "Y" Then
                Me.Taxed = True
            Else
                Me.Taxed = False 'Check for N.  Not sure of possible other settings. 
            End If
            Me.LineNum = .LineNum
            Me.HoldUID = .HoldUID
        End With
    End Sub

    ''' <summary>
    ''' Same mapping as Save(), except that the stored Reference comes from the argument; the
    ''' Reference property itself is left unchanged.
    ''' </summary>
    Public Sub Save(ByVal pReference As String)
        Dim oDBHoldLine As New DBHoldLine()
        With oDBHoldLine
            .Reference = pReference
            .Amount = Me.Amount
            .Cost = Me.Cost
            .Dept = Me.Department
            .Desc = Me.Description
            .Discount = Me.Discount
            .Exception = Me.Exception
            .LineTax = Me.LineTax
            .OrigPrice = Me.OriginalPrice
            .Price = Me.Price
            .Shipped = Me.Qty
            ' SellingSalesCode must be set before saving, or this line raises a
            ' NullReferenceException; Load turns the bs value back into a SalesCode.
            .SCode = Me.SellingSalesCode.bs
            .SL = Me.SL
            ' This is the inverse of the test in Load, so a saved and reloaded line keeps its
            ' Taxed value.
            If Me.Taxed = True Then
                .TaxIt = "Y"
            Else
                .TaxIt = "N"
            End If
            .LineNum = Me.LineNum
            .HoldUID = Me.HoldUID
        End With
        oDBHoldLine.Save()

    End Sub

    ''' <summary>
    ''' Stores Me.Reference, which no constructor or Load here assigns, so it must be set first for
    ''' the record to carry a reference.
    ''' </summary>
    Public Sub Save()
        Dim oDBHoldLine As New DBHoldLine()
        With oDBHoldLine
            .Reference = Me.Reference
            .Amount = Me.Amount
            .Cost = Me.Cost
            .Dept = Me.Department
            .Desc = Me.Description
            .Discount = Me.Discount
            .Exception = Me.Exception
            .LineTax = Me.LineTax
            .OrigPrice = Me.OriginalPrice
            .Price = Me.Price
            .Shipped = Me.Qty
            .SCode = Me.SellingSalesCode.bs
            .SL = Me.SL
            If Me.Taxed = True Then
                .TaxIt = "Y"
            Else
                .TaxIt = "N"
            End If
            .LineNum = Me.LineNum
            .HoldUID = Me.HoldUID
        End With
        oDBHoldLine.Save()
    End Sub
End Class
End Namespace
