' Keeps a running cash-drawer total for today, for either the current sales code or the current
' station depending on configuration, and records cash drops and cash-ins as sales. The
' constructor loads today's drop rows and adds their amounts to the configured minimum.
' GetCashDrawer keeps one instance per key in a shared dictionary. CashDrop and CashAdd change the
' total and set a signed CashAmount, then Save records it as a temporary sale, a line item and a
' DBCashDrop row. CashDrawerReport separately fills report with today's tender totals.
Imports CAP.Configuration
Imports CAP.Model.Domain

Namespace Model.Domain
Public Class CashDrawer
    ''' <summary>
    ''' Shared cache of drawers keyed by sales code or station text; it is created lazily by
    ''' GetCashDrawer, and no shown code removes entries.
    ''' </summary>
    Private Shared Property dictCashDrawer As Dictionary(Of String, CashDrawer)
    ''' <summary>
    ''' Starts at CashMinimum plus today's stored drop amounts; CashDrop subtracts from it and
    ''' CashAdd adds to it.
    ''' </summary>
    Public Property CashTotal As Decimal
    Public Property CashMinimum As Decimal
    Public Property CashMaximum As Decimal
    ''' <summary>
    ''' Signed amount of the pending transaction, negative for a drop and positive for a cash-in,
    ''' which Save copies to the line, tender and drop row.
    ''' </summary>
    Public Property CashAmount As Decimal
    Public Property Station As Integer
    Public Property SalesCode As SalesCode
    ''' <summary>
    ''' Tender name mapped to total, replaced by each CashDrawerReport call.
    ''' </summary>
    Public Property report As Dictionary(Of String, Decimal)
    Public Property TransType As Char
    ''' <summary>
    ''' Picks the "Cash Drop" labels in Save when True and the "Cash In" labels when False.
    ''' </summary>
    Public Property CashDeposit As Boolean
    Public Enum CashDropResult
        Success
        BelowMinimum
        AboveMaximum
        Failed
    End Enum

    Public Sub New()
        Dim condition As New List(Of DBCondition)
        Dim drops As List(Of DBCashDrop)
        Me.Station = DatabaseSettings.GetDatabaseSetting.Station
        Me.SalesCode = SalesCode.CurrentUser
        ' This filter must follow the same setting as the key in GetCashDrawer, so the cached
        ' drawer sums the same rows it is keyed by.
        If (CAP.Configuration.CAP.Instance.CalculationMethod = CashTotalCalculationMethod.BySalesCode) Then
            condition.Add(New DBCondition("SCode", "=", Me.SalesCode.bs, "Where"))
        Else
            condition.Add(New DBCondition("Station", "=", Me.Station, "Where"))
        End If
        ' Dates are compared as yyyyMMdd text from the local clock, so only rows dated today
        ' count.
        condition.Add(New DBCondition("DateTrans", "=", Now.ToString("yyyyMMdd"), "AND"))
        drops = DBCashDrop.LoadList(condition)
        Me.CashMinimum = CAP.Configuration.CAP.Instance.CashDropMinimum
        Me.CashMaximum = CAP.Configuration.CAP.Instance.CashDropMaximum
        ' Stored amounts carry their sign, so with a minimum of 100, a drop of 40 saved as -40 and
        ' a cash-in of 25, the total is 100 - 40 + 25 = 85.
        Me.CashTotal = Me.CashMinimum
        If (drops.Count > 0) Then
            For Each drop In drops
                Me.CashTotal += drop.Amount
            Next
        End If

    End Sub
    ''' <summary>
    ''' SaCoOrSt True filters by sales code and False by station; when TimeOrDay is True, only the
    ''' clock part of startTime and endTime is used, and the date is always today.
    ''' </summary>
    Public Sub CashDrawerReport(ByVal SaCoOrSt As Boolean, ByVal TimeOrDay As Boolean, ByVal startTime As Date, ByVal endTime As Date)
        Dim condition As New List(Of DBCondition)
        Dim Sales As New List(Of DBSale)
        If SaCoOrSt Then
            condition.Add(New DBCondition("SCode", "=", Me.SalesCode.bs, "Where"))
        Else
            condition.Add(New DBCondition("Station", "=", Me.Station, "Where"))
        End If
        condition.Add(New DBCondition("SaleDate", "=", Now.ToString("yyyyMMdd"), "AND"))
        If TimeOrDay = True Then
            ' Times compare as HHmm text, so 09:05 becomes "0905"; both ends of the range are
            ' included.
            condition.Add(New DBCondition("Time", ">=", startTime.ToString("HHmm"), "AND"))
            condition.Add(New DBCondition("Time", "<=", endTime.ToString("HHmm"), "AND"))
        End If
        Sales = DBSale.LoadList(condition)
        Dim myTenders As List(Of TenderType) = TenderType.GetTenders
        Dim key As String
        ' Every known tender starts at 0, so tenders with no sales still appear; keys are trimmed
        ' so the lookups below match them.
        report = New Dictionary(Of String, Decimal)
        For Each item In myTenders
            report.Add(Trim(TenderType.Instance(item.ID)), 0)
        Next
        For Each sale In Sales
            For Each tender In sale.Tenders
                ' Only positive tender amounts are summed, so a cash drop's negative tender is
                ' left out.
                If tender.Amount > 0 Then
                    key = Trim(TenderType.Instance(tender.Type))
                    If report.ContainsKey(key) Then
                        report(key) += tender.Amount
                    Else
                        ' A tender type that GetTenders did not return still gets its own entry.
                        report.Add(key, tender.Amount)
                    End If
                End If

            Next
        Next
    End Sub
    Public Function CashDrop(ByVal DropAmount As Decimal) As CashDrawer.CashDropResult
        Try
            ' The total changes before Save runs and stays changed whatever Save returns.
            Me.CashTotal -= DropAmount
            Me.CashAmount = DropAmount * -1
            Me.CashDeposit = True
            Return Me.Save()
        Catch ex As Exception
            Return CashDrawer.CashDropResult.Failed
        End Try
    End Function
    Public Function CashAdd(ByVal AddAmount As Decimal) As CashDrawer.CashDropResult
        Try
            Me.CashTotal += AddAmount
            Me.CashAmount = AddAmount
            Me.CashDeposit = False
            Return Me.Save()
        Catch ex As Exception
            Return CashDrawer.CashDropResult.Failed
        End Try
    End Function
    Public Shared Function GetCashDrawer() As CashDrawer
        Dim key As String
        ' The key follows the same configuration choice the constructor uses for its filter; a
        ' numeric station becomes its text form as the key.
        If CAP.Configuration.CAP.Instance.CalculationMethod = CAP.Configuration.CashTotalCalculationMethod.BySalesCode Then
            key = SalesCode.CurrentUser.bs
        Else
            key = DatabaseSettings.GetDatabaseSetting.Station
        End If
        If CashDrawer.dictCashDrawer Is Nothing Then
            CashDrawer.dictCashDrawer = New Dictionary(Of String, CashDrawer)
            dictCashDrawer.Add(key, New CashDrawer)
        Else
            If Not (CashDrawer.dictCashDrawer.ContainsKey(key)) Then
                CashDrawer.dictCashDrawer.Add(key, New CashDrawer)
            End If
        End If
        Return dictCashDrawer(key)
    End Function

    ''' <summary>
    ''' Records CashAmount as a temporary sale with one line and one cash tender, then writes a
    ''' DBCashDrop row tied to that sale.
    ''' </summary>
    Public Function Save() As CashDrawer.CashDropResult
        Dim tSale As Sale = Sale.GetTempSale
        Dim myLine As LineItem = LineItem.CashDrop(CashAmount)
        Dim myCashDrop As New DBCashDrop
        Dim tender As New Tender
        If CashDeposit Then
            myLine.Description = "Cash Drop"
            ' Both branches set TransType to "D", so drop and cash-in rows differ only by the sign
            ' of Amount.
            myCashDrop.TransType = "D"
            tender.Reference = "Cash Drop"
        Else
            myLine.Description = "Cash In"
            myCashDrop.TransType = "D"
            tender.Reference = "Cash In"
        End If
        tSale.AddLineItemToSale(myLine)
        With tender
            .Amount = CashAmount
            .PaymentType = "Cash"
            .TenderType = 1
        End With
        tSale.AddTender(tender)

        Try
            ' The sale is saved first so that SalesID and Invoice exist before the line and the
            ' drop row refer to them.
            tSale.SimpleSave()
            myLine.Save2(tSale.SalesID, tSale.Invoice, 0, True)
            With myCashDrop
                .Amount = Me.CashAmount
                .DateTrans = Now.ToString("yyyyMMdd")
                .SaleID = tSale.SalesID
                .SCode = tSale.SellingSalesCode.bs
                .Station = tSale.Station
            End With
            myCashDrop.Save()
            Model.Domain.Exceptions.CashDrop(myLine)
            Return CashDrawer.CashDropResult.Success
        Catch ex As Exception
            Return CashDrawer.CashDropResult.Failed
        End Try

    End Function

End Class
End Namespace
