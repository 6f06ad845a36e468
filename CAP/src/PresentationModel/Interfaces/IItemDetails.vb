' Item details view. It takes previous and next button definitions, write-only captions and
' read-write item fields. It also holds an inventory list with an integer num, promo price rows, a
' title and grid headers.
Imports CAP.Model.Domain
Imports CAP.Model.Presentation
Namespace PresentationModel.Interfaces
Public Interface IItemDetails

    WriteOnly Property PrevItem() As ButtonFactory
    WriteOnly Property NextItem() As ButtonFactory
    WriteOnly Property LabelSL() As String
    WriteOnly Property LabelItemID() As String
    WriteOnly Property LabelSerialized() As String
    WriteOnly Property LabelDescription() As String
    WriteOnly Property LabelSubDescription() As String
    WriteOnly Property LabelPriceCode() As String
    WriteOnly Property LabelListPrice() As String
    WriteOnly Property LabelCost() As String
    WriteOnly Property LabelTaxCode() As String
    WriteOnly Property LabelDepartment() As String
    WriteOnly Property LabelQOH() As String
    WriteOnly Property LabelQOO() As String
    WriteOnly Property LabelInFron() As String
    WriteOnly Property LabelInBack() As String

    Property SL() As String
    Property ItemID() As String
    Property Serialized() As String
    Property Description() As String
    Property PriceCode() As String
    Property TaxCode() As String
    Property SubDescription() As String
    Property ListPrice() As String
    Property Cost() As String
    ''' <summary>
    ''' QOH and QOO are integers, while ListPrice and Cost are strings, so price conversion happens
    ''' outside this contract.
    ''' </summary>
    Property QOH() As Integer
    Property QOO() As Integer
    Property Department() As String
    Property LocationInFront() As String
    Property LocationInBack() As String
    Property Note() As String
    Property num() As Integer

    ''' <summary>
    ''' lstItems holds DBInventory records and, like num, is read-write.
    ''' </summary>
    Property lstItems() As List(Of DBInventory)
    Property Image As String

    ''' <summary>
    ''' Promo rows are write-only: the view shows them, but the presenter cannot read them back
    ''' here.
    ''' </summary>
    WriteOnly Property lstPromo() As List(Of PromoPriceDetail)

    WriteOnly Property Title() As String
    Property DGVHeader() As List(Of String)

End Interface
End Namespace
