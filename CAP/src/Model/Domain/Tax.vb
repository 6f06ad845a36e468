Option Explicit On

Namespace Model.Domain
''' <summary>
''' One tax bucket of the current sale, together with the shared routines that rebuild all the
''' sale's buckets from its line items.
''' </summary>
Public Class Tax

    ''' <summary>
    ''' Accumulated tax for this bucket.
    ''' </summary>
    Public Property Taxs As Decimal
    ''' <summary>
    ''' Percent rate (it is divided by 100 when used). The value -1 marks an unused bucket during a
    ''' recalculation.
    ''' </summary>
    Public Property Rate As Double
    ''' <summary>
    ''' Taxable basis accumulated into this bucket.
    ''' </summary>
    Public Property Amount As Decimal
    ''' <summary>
    ''' Tax code letter of the bucket; "L" and "+" are also assigned by CalculateTaxesExcluded.
    ''' </summary>
    Public Property Code As Char

    ''' <summary>
    ''' Codes "A" to "D" map to indexes 0 to 3 of the configured rates. "0" means exempt and returns
    ''' 0, and any other code falls back to index 0.
    ''' </summary>
    Public Shared Function TaxRate(value As Char) As Decimal

        'Purpose: Get Tax Rate.

        Dim oCommon As Configuration.Common = Configuration.Common.Instance
        Select Case value
            Case "A"
                Return oCommon.TaxRate(0)
            Case "B"
                Return oCommon.TaxRate(1)
            Case "C"
                Return oCommon.TaxRate(2)
            Case "D"
                Return oCommon.TaxRate(3)
            Case "0"
                Return 0
            Case Else
                Return oCommon.TaxRate(0)
        End Select

    End Function

    ''' <summary>
    ''' MemberwiseClone gives a shallow copy, but every field here is a value type, so the copy is
    ''' fully independent.
    ''' </summary>
    Public Shared Function Copy(value As Tax) As Tax

        'Purpose: Copy value.

        Return value.MemberwiseClone

    End Function

    ''' <summary>
    ''' Resets buckets 0 to 4 to the unused marker and then rebuilds them, so lstTaxes must hold at
    ''' least five entries.
    ''' </summary>
    Public Shared Sub CalculateTaxTotals()

        'Purpose: Calculate Tax Totals.

        For x = 0 To 4
            Sale.CurrentSale.lstTaxes.Item(x).Rate = -1
            Sale.CurrentSale.lstTaxes.Item(x).Amount = 0
            Sale.CurrentSale.lstTaxes.Item(x).Taxs = 0
            Sale.CurrentSale.lstTaxes.Item(x).Code = " "
        Next

        ' Stores with tax in the price take the inclusive path; all others take the exclusive
        ' path.
        If Configuration.StoreSettings.getInstance.Country.TaxInPrice = True Then
            Tax.CalculateTaxesInclude()
        Else
            ' The city step runs only when TaxCity is "Y" or "C" and the sale's customer has a
            ' non-blank city.
            If CType(Configuration.Common.Instance.TaxCity, String) = "Y" Or CType(Configuration.Common.Instance.TaxCity, String) = "C" Then
                If Not Sale.CurrentSale.Customer Is Nothing Then
                    If Trim(Sale.CurrentSale.Customer.City) <> "" Then
                        Call CalculateStateTax()
                    End If
                End If
            End If
            Tax.CalculateTaxesExcluded()
        End If

    End Sub

    ''' <summary>
    ''' Walks every line once, fixing its tax code, splitting it at the price breakpoint when that
    ''' applies, and adding each part to the first bucket with the same code and rate or else to the
    ''' first unused bucket. If no bucket matches and none is free, that part is not totalled.
    ''' </summary>
    Private Shared Sub CalculateTaxesExcluded()

        'Purpose: Calculate Taxes Excluded.

        Dim oSale As Sale = Sale.CurrentSale
        Dim lBreakPointCt As Integer = 1
        Dim nTaxRate As Single
        Dim dBasis As Decimal
        Dim dBreakpointAmt As Decimal
        Dim m_dTaxAmtAbv As Decimal
        Dim oTax As Tax
        Dim oCommon As Configuration.Common = Configuration.Common.Instance

        For Each oItem As LineItem In oSale.getModelLineItems

            'Get tax rate.
            nTaxRate = 0
            dBasis = 0
            dBreakpointAmt = 0
            m_dTaxAmtAbv = 0

            'Check for price overrides.
            If oItem.SL = "~DISCNT" Or _
                    oItem.SL = "~SCOUPN" Or _
                    oItem.SL = "~VCOUPN" Then
                oItem.TaxCode = "0"
                ' With more than two lines, running dollar totals are kept per tax code. After
                ' each goods line, the first non-exempt code whose total is at least the
                ' discount's price is taken, so the last successful scan wins. If none qualifies,
                ' the line stays "0".
                If oSale.getModelLineItems.Count > 2 Then
                    Dim lstCodes As New List(Of String)
                    Dim lstDollars As New List(Of Decimal)
                    For Each oLineItem As LineItem In oSale.getModelLineItems
                        If oLineItem.SL <> "~DISCNT" And _
                            oLineItem.SL <> "~SCOUPN" And _
                            oLineItem.SL <> "~VCOUPN" Then
                            If lstCodes.Count() < 1 Then
                                lstCodes.Add(oLineItem.TaxCode)
                                lstDollars.Add(oLineItem.SalePrice)
                            Else
                                ' The inner loop adds a code only when the last entry has been
                                ' checked without a match.
                                For Z = 0 To lstCodes.Count - 1
                                    If lstCodes.Item(Z) = oLineItem.TaxCode Then
                                        lstDollars.Item(Z) = lstDollars.Item(Z) + oLineItem.SalePrice
                                        Exit For
                                    ElseIf Z = lstCodes.Count - 1 Then
                                        lstCodes.Add(oLineItem.TaxCode)
                                        lstDollars.Add(oLineItem.SalePrice)
                                    End If
                                Next
                            End If
                            For Z = 0 To lstCodes.Count - 1
                                If lstCodes.Item(Z) <> "0" Then
                                    If lstDollars.Item(Z) >= oItem.SalePrice Then
                                        oItem.TaxCode = lstCodes.Item(Z)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Next
                Else
                    ' With two lines or fewer, the discount simply takes the first goods line's
                    ' code.
                    For Each oLineItem As LineItem In oSale.getModelLineItems
                        If oLineItem.SL <> "~DISCNT" And _
                            oLineItem.SL <> "~SCOUPN" And _
                            oLineItem.SL <> "~VCOUPN" Then
                            oItem.TaxCode = oLineItem.TaxCode
                            Exit For
                        End If
                    Next
                End If
            End If

            ' "N" becomes exempt. Otherwise the linked item's code wins unless the line's tax was
            ' changed by hand, and an item with a blank code defaults to "A".
            If oItem.TaxCode <> "0" Then
                If oItem.TaxCode = "N" Then 'N means no tax
                    oItem.TaxCode = "0"
                Else
                    If oItem.Item IsNot Nothing Then
                        If CType(oItem.Item.TaxCode, String) = "" Then
                            oItem.TaxCode = "A"
                        Else
                            If Not oItem.TaxWasChanged Then
                                oItem.TaxCode = oItem.Item.TaxCode
                            End If
                        End If
                    End If
                End If
            End If

            oItem.LineTotal = 0
            ' A sale-level tax change locks every line's code and rate against the customer
            ' override below.
            If oSale.TaxWasChanged Then
                oItem.TaxWasChanged = True
            End If
            If Not oItem.TaxWasChanged Then
                ' A customer with both an AR code and a tax code replaces the code and rate of
                ' every non-exempt line.
                If oSale.Customer IsNot Nothing Then
                    If Trim(oSale.Customer.ARCode) <> "" Then
                        If Trim(oSale.Customer.TaxCode) <> "" Then
                            If oItem.TaxCode <> "0" Then
                                oItem.TaxCode = oSale.Customer.TaxCode
                                oItem.TaxRate = CType(oSale.Customer.LocalTaxRate, Double)
                            End If
                        End If
                    End If
                End If
            End If

            If Not oItem.TaxCode = "0" Then 'it's not tax exempt( 0 = tax exempt).
                oItem.SetTax(oItem.TaxCode) 'load default tax rate.
                nTaxRate = oItem.TaxRate
                ' The basis includes TaxAdjust only when the line is not split; the split parts
                ' below recompute their basis without it.
                If oCommon.TaxAdjust <> Nothing Then
                    dBasis = CDec(CDbl(oItem.SalePrice * oItem.Qty) + oCommon.TaxAdjust)
                Else
                    dBasis = oItem.SalePrice * oItem.Qty
                End If

                ' The line is split only when its rate differs from TaxRateAbove, a breakpoint is
                ' set, and the unit price exceeds it. For example, with breakpoint 100, price 150
                ' and quantity 2, part 1 is 200 at the item rate and part 2 is 300 - 200 = 100 at
                ' TaxRateAbove.
                If oCommon.TaxRateAbove <> oItem.TaxRate Then
                    If oCommon.BreakPoint > 0 Then
                        If oCommon.BreakPoint < oItem.SalePrice Then
                            lBreakPointCt = 2
                            dBreakpointAmt = oCommon.BreakPoint * oItem.Qty
                        Else
                            lBreakPointCt = 1
                        End If
                    Else
                        lBreakPointCt = 1
                    End If
                Else
                    lBreakPointCt = 1
                End If
                For y As Integer = 1 To lBreakPointCt
                    ' Each part adds only its own tax to the totals; the line's tax is set after the loop.
                    oItem.LineTax = 0
                    If y = 2 Then
                        dBasis = oItem.SalePrice * oItem.Qty - dBreakpointAmt
                        nTaxRate = oCommon.TaxRateAbove
                    Else
                        If lBreakPointCt = 2 And y = 1 Then
                            dBasis = dBreakpointAmt
                        End If
                    End If
                    For x = 0 To (oSale.lstTaxes.Count - 1)
                        oTax = oSale.lstTaxes.Item(x)
                        If oItem.TaxCode = oTax.Code And nTaxRate = oTax.Rate Then
                            oTax.Amount += dBasis
                            ' In "L" mode the bucket adds this part's tax, with the rate fraction
                            ' rounded to 4 places. Otherwise the bucket's tax is recomputed from
                            ' its whole accumulated basis.
                            If oCommon.TaxLineTot = "L" Then
                                oItem.LineTax += dBasis * Decimal.Round(CDec(oTax.Rate / 100), 4)
                                oTax.Taxs += oItem.LineTax
                            Else  '"T"
                                oTax.Taxs = oTax.Amount * oTax.Rate / 100
                            End If

                            If Configuration.StoreSettings.getInstance.OhioTaxTables = True Then
                                oTax.Taxs = RoundOhioWay(oTax.Taxs, 2)
                            Else
                                ' Adding 0.004 before rounding to cents pushes any third-decimal
                                ' remainder of at least 0.001 up a cent: 1.231 becomes 1.24, while
                                ' 1.2309 stays 1.23.
                                If oCommon.TaxRound = "Y" Then
                                    If oTax.Taxs < 0 Then
                                        oTax.Taxs = CDec(Math.Round(CType(oTax.Taxs - 0.004, Double), 2, MidpointRounding.AwayFromZero))
                                    Else
                                        oTax.Taxs = CDec(Math.Round(CType(oTax.Taxs + 0.004, Double), 2, MidpointRounding.AwayFromZero))
                                    End If
                                Else
                                    oTax.Taxs = Math.Round(oTax.Taxs, 2, MidpointRounding.AwayFromZero)
                                End If
                            End If
                            Exit For
                        ElseIf oItem.TaxCode = oTax.Code Then 'above price
                            If nTaxRate = oTax.Rate Then
                                oTax = oSale.lstTaxes.Item(x + 1)
                                oTax.Amount += dBasis
                                'Make sure Taxes do not have more than 2 decimal places
                                oTax.Taxs += CDec(Math.Round((dBasis * oTax.Rate) / 100, 2, MidpointRounding.AwayFromZero))
                                Exit For
                            End If
                        ElseIf oTax.Rate = -1 Then
                            ' This claims an unused bucket for the code and rate and starts its
                            ' basis at this part.
                            oTax.Rate = nTaxRate
                            oTax.Amount = dBasis
                            ' The bucket is coded "L" only when the part uses TaxRateAbove and its
                            ' basis equals the breakpoint amount.
                            If nTaxRate = oCommon.TaxRateAbove And dBasis = dBreakpointAmt Then
                                oTax.Code = "L"
                            Else
                                oTax.Code = oItem.TaxCode
                            End If

                            If oCommon.TaxLineTot = "L" Then
                                'Make sure Taxes do not have more than 2 decimal places
                                oItem.LineTax += CDec(Math.Round((dBasis * oTax.Rate) / 100, 2, MidpointRounding.AwayFromZero))
                                oTax.Taxs += oItem.LineTax
                            Else  '"T"
                                oTax.Taxs = CDec(oTax.Amount * oTax.Rate / 100)
                            End If

                            ' Here the 0.004 nudge is used only when TaxRound is "Y" and Ohio
                            ' tables are off, and it is added without regard to sign.
                            If Configuration.StoreSettings.getInstance.OhioTaxTables = True Or CType(oCommon.TaxRound, String) <> "Y" Then
                                oTax.Taxs = Math.Round(oTax.Taxs, 2, MidpointRounding.AwayFromZero)
                            Else
                                oTax.Taxs = CDec(Math.Round(CType(oTax.Taxs + 0.004, Double), 2, MidpointRounding.AwayFromZero))
                            End If
                            Exit For
                        End If
                    Next
                Next

                ' Replaces the line tax built in the loop. Normally it is price times quantity
                ' times the rate, rounded to 4 places through Single. In "L" mode with a split
                ' line, only the part above the breakpoint is taxed, at the final rate: with
                ' breakpoint 100, price 150, quantity 2 and rate 5, that gives (300 - 200) × 5 /
                ' 100 = 5.
                If Not (oCommon.TaxLineTot = "L" And oCommon.BreakPoint > 0 And Math.Abs(oItem.SalePrice) > oCommon.BreakPoint) Then
                    oItem.LineTax = CDec(Math.Round(CType(oItem.SalePrice * oItem.Qty * nTaxRate / 100, Single), 4, MidpointRounding.AwayFromZero))
                ElseIf oCommon.BreakPoint > 0 And Math.Abs(oItem.SalePrice) > oCommon.BreakPoint Then
                    oItem.LineTax = CDec(Math.Round(CType((oItem.SalePrice * oItem.Qty - (oCommon.BreakPoint * oItem.Qty)) * nTaxRate / 100, Single), 4, MidpointRounding.AwayFromZero))
                End If

                'Calculate Second Tax on basis of item price
                If oCommon.TaxRate2nd > 0 Then
                    ' The second tax is charged per unit price, not times quantity. For example,
                    ' price 20 at 1 percent adds 0.20 to the line and to the bucket with that
                    ' rate, or to a new bucket coded "+".
                    m_dTaxAmtAbv = CDec(CDbl(oItem.SalePrice) * oCommon.TaxRate2nd / 100)

                    'Add the extra tax to the line so that the correct amount is 
                    'charged to the customer. Part of it goes to the State and 
                    'part goes to the City
                    oItem.LineTax += m_dTaxAmtAbv
                    For i = 0 To oSale.lstTaxes.Count - 1
                        oTax = oSale.lstTaxes.Item(i)
                        If oTax.Rate = oCommon.TaxRate2nd Then
                            'Add the extra tax amount for State to 'Tax'
                            oTax.Taxs += m_dTaxAmtAbv
                            'Track the item amount to tax
                            oTax.Amount += dBasis
                            Exit For
                        ElseIf oTax.Rate = -1 Then
                            'This is the first tax to be calculated this time
                            'Set the tax rate
                            oTax.Rate = oCommon.TaxRate2nd
                            'Add the extra tax amount for State to 'Tax'
                            oTax.Taxs = m_dTaxAmtAbv
                            'Track the item amount to 'Tax'
                            oTax.Amount = dBasis
                            oTax.Code = "+"
                            Exit For
                        End If
                    Next
                End If

                ' Runs after every taxable line and re-rounds all buckets. With TaxRound "Y", any
                ' fraction of a cent moves up to the next cent away from zero: 1.231 becomes 1.24,
                ' and an exact 1.23 is left alone.
                For Each oTax In oSale.lstTaxes
                    If CType(oCommon.TaxRound, String) = "Y" Then
                        If (oTax.Taxs * 100) - Int(oTax.Taxs * 100) <> 0 Then
                            If oTax.Taxs > 0 Then
                                oTax.Taxs = Math.Round(oTax.Taxs + 0.005, 2, MidpointRounding.AwayFromZero)
                            Else
                                oTax.Taxs = Math.Round(oTax.Taxs - 0.005, 2, MidpointRounding.AwayFromZero)
                            End If
                        End If
                    Else
                        oTax.Taxs = Math.Round(oTax.Taxs, 2, MidpointRounding.AwayFromZero)
                    End If
                Next
            End If
            ' Runs for exempt lines too and excludes tax; it was zeroed earlier so the value is
            ' always rebuilt.
            oItem.LineTotal = oItem.SalePrice * oItem.Qty
        Next

        ' Unused buckets end with rate 0 instead of the -1 marker.
        For Each oRate As Tax In oSale.lstTaxes
            If oRate.Rate = -1 Then
                oRate.Rate = 0
            End If
        Next

    End Sub

    Private Shared Sub CalculateStateTax()

        'Purpose: Calculate State tax.

    End Sub

    ''' <summary>
    ''' Scales to cents and converts to an integer. Any leftover fraction above 0.00001 of a cent
    ''' then moves one cent away from zero: 1.2345 gives 123.45, CInt gives 123, the 0.45 remainder
    ''' makes it 124, and the result is 1.24. When CInt already rounded up, as with 1.237 (123.7 to
    ''' 124), the value is kept.
    ''' </summary>
    Private Shared Function RoundOhioWay(dNumber As Decimal, ByRef iDecimals As Integer) As Decimal

        'Purpose : Use a special function for Rounding

        Dim lNumber As Long
        Dim lNumber2 As Double
        lNumber2 = CDbl(dNumber * 100)
        lNumber = CInt(lNumber2)

        If ((Math.Abs(lNumber2) - Math.Abs(lNumber)) > 0.00001) Then
            Return CDec((lNumber + Math.Sign(lNumber2)) / 100)
        Else
            Return CDec(lNumber / 100)
        End If

    End Function

    ''' <summary>
    ''' Adds each taxable line's existing LineTax and its unit SalePrice to the bucket matched by
    ''' code alone, or claims the first unused bucket with the line's rate.
    ''' </summary>
    Private Shared Sub CalculateTaxesInclude()

        'Purpose: Calculate Taxes Include.

        Dim oSale As Sale = Sale.CurrentSale
        Dim sTax As String
        Dim oTax As Tax
        Dim nTaxRate As Decimal
        Dim dTotal As Decimal

        For Each row In oSale.getModelLineItems
            sTax = Trim(row.TaxCode)
            ' Codes "0" and "N" are exempt; Trim turns a missing code into an empty string, which
            ' is treated as taxable.
            If sTax <> "0" And sTax IsNot Nothing And sTax <> "N" Then
                row.SetTax(sTax)
                nTaxRate = row.TaxRate
                dTotal = row.SalePrice
                For i = 0 To (oSale.lstTaxes.Count() - 1)
                    oTax = oSale.lstTaxes.Item(i)
                    If sTax = oTax.Code Then
                        oTax.Taxs += row.LineTax
                        oTax.Amount += row.SalePrice
                        Exit For
                    ElseIf oTax.Rate = -1 Then
                        'This is the first tax to be calculated this time
                        'Set the tax rate
                        oTax.Rate = Decimal.ToDouble(nTaxRate)
                        'Track the item amount to 'Tax'
                        oTax.Amount = dTotal
                        'Add the extra tax amount for State to 'Tax'
                        oTax.Taxs = row.LineTax
                        oTax.Code = sTax
                        Exit For
                    End If
                Next
            Else
                ' For an exempt line, the item's tax-inclusive price is reset to the unit sale
                ' price when it differs from the line total.
                If row.Item IsNot Nothing Then
                    If row.Item.PriceIncTax <> row.LineTotal Then
                        row.Item.PriceIncTax = row.SalePrice / row.Qty
                    End If
                End If
            End If
        Next

    End Sub

End Class
End Namespace
