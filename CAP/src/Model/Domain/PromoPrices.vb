' Works out the lowest promotional price for a sale line from stored promotion records. Reading
' BestPrice runs setBestPrice, which loads candidate records by SL, by three levels of the
' department code and by vendor group. getBestPrice keeps the best record of each list, then picks
' the best of those five winners the same way. Nothing is cached, so every read repeats the
' lookups. LoadPromoPrice is a separate shared helper that gathers records for an item by
' inventory ID and by department.
Namespace Model.Domain
Public Class PromoPrices
    Public Property Price As Decimal
    Public Property SL As String
    Public Property Department As String = "Empty"
    Public Property saleDate As Date
    Private Property pBestPrice As Decimal
    Public ReadOnly Property BestPrice() As Decimal
        Get
            setBestPrice()
            Return pBestPrice
        End Get
    End Property
    ''' <summary>
    ''' The parameterless constructor leaves SL and Department at "Empty", so BestPrice on such an
    ''' object returns Price without loading anything.
    ''' </summary>
    Public Sub New()
        SL = "Empty"
    End Sub
    Public Sub New(ByVal vPrice As Decimal, ByVal vSL As String, ByVal vDept As String, ByVal vDate As Date)
        Price = vPrice
        SL = vSL
        Department = vDept
        saleDate = vDate
    End Sub
    Private Sub setBestPrice()
        If (Department <> "Empty") And (SL <> "Empty") Then
            pBestPrice = Price
            Dim listPromoPricesByItem As Generic.List(Of DBPromoPrices)
            ' These start as Nothing so that, when Department is blank, getBestPrice receives
            ' Nothing and returns a new DBPromoPrices.
            Dim listPromoPricesTopDept As Generic.List(Of DBPromoPrices) = Nothing
            Dim listPromoPricesMidDept As Generic.List(Of DBPromoPrices) = Nothing
            Dim listPromoPricesLowDept As Generic.List(Of DBPromoPrices) = Nothing
            'Vendor group price
            Dim listPromoPricesByVendor As Generic.List(Of DBPromoPrices)

            Dim condition As New DBCondition("SL", "=", SL, "Where")
            Dim conditions As New Generic.List(Of DBCondition)
            conditions.Add(condition)
            listPromoPricesByItem = DBPromoPrices.LoadList(conditions)

            If Not Trim(Department) = "" Then
                conditions.Clear()
                ' Department needs at least 7 characters or Substring throws. With "123.456.789"
                ' the three lookups use "123.000.000", "123.456.000" and the full code.
                condition = New DBCondition("Dept", "=", Department.Substring(0, 3) + ".000.000", "Where")
                conditions.Add(condition)
                listPromoPricesTopDept = DBPromoPrices.LoadList(conditions)
                conditions.Clear()
                condition = New DBCondition("Dept", "=", Department.Substring(0, 7) + ".000", "Where")
                conditions.Add(condition)
                listPromoPricesMidDept = DBPromoPrices.LoadList(conditions)
                conditions.Clear()
                condition = New DBCondition("Dept", "=", Department, "Where")
                conditions.Add(condition)
                listPromoPricesLowDept = DBPromoPrices.LoadList(conditions)
            End If
            conditions.Clear()
            condition = New DBCondition("groupID", "=", "-1", "Where")
            conditions.Add(condition)
            listPromoPricesByVendor = DBPromoPrices.LoadList(conditions)

            'Get pricing with best deal
            Dim listPromoPrices As New Generic.List(Of DBPromoPrices)
            ' Each list gives one winner, or a new DBPromoPrices when nothing qualifies, so
            ' listPromoPrices always ends with five entries.
            Dim bestPromo As DBPromoPrices = getBestPrice(listPromoPricesByItem)
            listPromoPrices.Add(bestPromo)
            bestPromo = getBestPrice(listPromoPricesTopDept)
            listPromoPrices.Add(bestPromo)
            bestPromo = getBestPrice(listPromoPricesMidDept)
            listPromoPrices.Add(bestPromo)
            bestPromo = getBestPrice(listPromoPricesLowDept)
            listPromoPrices.Add(bestPromo)
            bestPromo = getBestPrice(listPromoPricesByVendor)
            listPromoPrices.Add(bestPromo)

            ' The winners are checked again against Price and saleDate, so the result is the
            ' lowest across all five sources, with ties going to the earlier list.
            bestPromo = getBestPrice(listPromoPrices)

            ' Only a record whose Dept is not "Empty" is applied, starting from pBestPrice, which
            ' already holds Price.
            If bestPromo.Dept <> "Empty" Then
                bestPromo.finalSalesPrice(pBestPrice)
            Else
                pBestPrice = Price
            End If
        Else
            pBestPrice = Price
        End If

    End Sub
    ''' <summary>
    ''' Returns the record giving the lowest price strictly below Price, or a new DBPromoPrices when
    ''' the list is Nothing or no record beats Price.
    ''' </summary>
    Private Function getBestPrice(ByVal listPromoPrices As Generic.List(Of DBPromoPrices)) As DBPromoPrices
        Dim returnPricing As New DBPromoPrices
        Dim lowestPrice As Decimal
        Dim pPrice As Decimal
        lowestPrice = Price
        If listPromoPrices Is Nothing Then
            Return returnPricing
        End If
        For Each pricingRecord As DBPromoPrices In listPromoPrices
            ' A record qualifies when its Dept is not "Empty" and the date part of saleDate falls
            ' between StartDate and EndDate, both ends included.
            If Not pricingRecord.Dept = "Empty" And pricingRecord.StartDate <= saleDate.Date And pricingRecord.EndDate >= saleDate.Date Then
                ' Reset for each record so discounts never stack; the comparison relies on
                ' finalSalesPrice writing the record's price back into pPrice.
                pPrice = Price
                pricingRecord.finalSalesPrice(pPrice)
                If pPrice < lowestPrice Then
                    lowestPrice = pPrice
                    returnPricing = pricingRecord
                End If
            End If
        Next
        Return returnPricing
    End Function
    ''' <summary>
    ''' Item-level records come first, then department records. The result is never Nothing, and a
    ''' record matching both queries appears twice.
    ''' </summary>
    Public Shared Function LoadPromoPrice(ByVal pItem As Item) As Generic.List(Of DBPromoPrices)
        '---Searching promoprice by Item before searching by Dept
        Dim condition As DBCondition
        Dim conditions As New Generic.List(Of DBCondition)
        condition = New DBCondition("InvUID", "=", CStr(pItem.InvUID), "Where")
        conditions.Add(condition)
        Dim listPromoPricesItem As Generic.List(Of DBPromoPrices) = DBPromoPrices.LoadList(conditions)
        conditions.Clear()
        '---Searching promoprice by Dept
        condition = New DBCondition("Dept", "=", pItem.DeptCode, "Where")
        conditions.Add(condition)
        Dim listPromoPricesDept As Generic.List(Of DBPromoPrices) = DBPromoPrices.LoadList(conditions)
        If listPromoPricesItem Is Nothing Then listPromoPricesItem = New Generic.List(Of DBPromoPrices)
        If listPromoPricesDept IsNot Nothing Then
            If listPromoPricesDept.Count > 0 Then
                For Each pricingRecord As DBPromoPrices In listPromoPricesDept
                    listPromoPricesItem.Add(pricingRecord)
                Next
            End If
        End If
        Return listPromoPricesItem
    End Function

End Class
End Namespace
