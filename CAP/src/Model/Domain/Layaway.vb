' Presents a stored hold as a layaway, passing reference, customer, sales code, time, totals and
' taxes straight through to it, and derives AmountDue and AmountPaid from the recorded payments. A
' layaway is either started from the current sale with a first payment, or loaded from a saved
' reference, from an existing hold, or from the active list of "LAYAWAY" holds. From there it can
' be reloaded into a sale, cancelled with a fee-reduced refund, or finalized once the balance is
' zero or within rounding. LayawayLoad works out the fee, deposit and minimum payment needed to
' start a new layaway.
Option Explicit On
Option Strict On
Option Infer On
Imports CAP.Configuration
Namespace Model.Domain
Public Class Layaway
    Public Property AmountDue As Decimal
    Public Property Result As String
    ''' <summary>
    ''' Every pass-through property dereferences this, so a constructor or SetNewHold must set it
    ''' before use.
    ''' </summary>
    Private Hold As Hold
    Public Property AmountPaid As Decimal
    Private mLineItems As List(Of PresentationModel.LineItem)
    ''' <summary>
    ''' Built from the hold's lines on first read and cached; assigning replaces the cache.
    ''' </summary>
    Public Property LineItems As List(Of PresentationModel.LineItem)
        Get
            If mLineItems Is Nothing Then
                mLineItems = GetLineItemList()
            End If
            Return mLineItems
        End Get
        Set(value As List(Of PresentationModel.LineItem))
            mLineItems = value
        End Set
    End Property
    Public Property Payments As List(Of DomainModel.Hold.LayawayPayment)
    Public Property Reference As String
        Get
            Return Hold.Reference
        End Get
        Set(value As String)
            Hold.Reference = value
        End Set
    End Property
    Public Property LayawayCustomer As Customer
        Get
            Return Hold.HoldCustomer
        End Get
        Set(value As Customer)
            Hold.HoldCustomer = value
        End Set
    End Property
    Public Property LayawaySalesCode As SalesCode
        Get
            Return Hold.SalesCode
        End Get
        Set(value As SalesCode)
            Hold.SalesCode = value
        End Set
    End Property
    Public Property Time As DateTime
        Get
            Return Hold.HoldDateTime
        End Get
        Set(value As DateTime)
            Hold.HoldDateTime = value
        End Set
    End Property
    Public Property Total As Decimal
        Get
            Return Hold.Total
        End Get
        Set(value As Decimal)
            Hold.Total = value
        End Set
    End Property
    Public Property Tax As List(Of Tax)
        Get
            Return Hold.lstTax
        End Get
        Set(value As List(Of Tax))
            Hold.lstTax = value
        End Set
    End Property
    Public Property SubTotal As Decimal
        Get
            Return Hold.SubTotal
        End Get
        Set(value As Decimal)
            Hold.SubTotal = value
        End Set
    End Property
    ''' <summary>
    ''' Total 100 with payments of 20 and 30 gives AmountDue 50 and AmountPaid 50.
    ''' </summary>
    Public Sub New(ByVal pReference As String)
        Hold = New Hold(DBHoldHeader.Load(pReference))
        Payments = DomainModel.Hold.LayawayPayment.GetLayawayPayments(pReference)
        AmountDue = Total
        For Each Payment In Payments
            AmountDue -= Payment.Amount
            AmountPaid += Payment.Amount
        Next


    End Sub

    ''' <summary>
    ''' Starts a layaway from the current sale: saves the hold as type "L" with a blank status under
    ''' the reference, then books the first payment against that reference.
    ''' </summary>
    Public Sub New(ByVal pReference As String, ByVal pPaymentAmount As Decimal)
        Hold = New Hold(Sale.CurrentSale)
        Reference = pReference
        Hold.TransType = "L"
        Hold.Status = " "
        Hold.Save(pReference)
        Dim payment As New DomainModel.Hold.LayawayPayment(Reference, pPaymentAmount, LayawayCustomer)
        payment.SaleAssign()
    End Sub


    Public Sub New(ByVal pHold As Hold)
        Hold = pHold
        Payments = DomainModel.Hold.LayawayPayment.GetLayawayPayments(Reference)
        ' AmountDue is Total minus the sum of every recorded payment, and AmountPaid that sum.
        AmountDue = Total
        For Each Payment In Payments
            AmountDue -= Payment.Amount
        Next
        AmountPaid = 0
        For Each payment In Payments
            AmountPaid = AmountPaid + payment.Amount
        Next
    End Sub
    Public Function Cancel() As Boolean
        ' Paid 60 with a fee of 10 books a payment of -50, marks the hold "X" and returns True; if
        ' paid does not exceed the fee nothing changes and it returns False.
        Dim RefundAmount = AmountPaid - Configuration.LayawayConfiguration.Instance.CancelFee
        If AmountPaid > Configuration.LayawayConfiguration.Instance().CancelFee Then
            Dim pay As New DomainModel.Hold.LayawayPayment(Reference, -1 * RefundAmount, LayawayCustomer)
            pay.SaleAssign()
            Hold.CancelHold(Reference, "X")
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A blank mark means "C"; Cancel uses "X", and GetActiveList treats F, C and X as inactive.
    ''' </summary>
    Public Sub CancelHold(Optional mark As String = "")
        If mark <> "" Then
            Hold.CancelHold(Reference, mark)
        Else
            Hold.CancelHold(Reference, "C")
        End If
    End Sub
    Public Sub Delete()
        Hold.FinalizeHold(Reference)
    End Sub
    Public Sub Save()
        Hold.TransType = "Layaway"
        Hold.Save(Reference)
    End Sub
    Public Shared Function GetActiveList() As List(Of Layaway)
        Dim Layaways = New List(Of Layaway)()
        Dim Holds = HoldFinder.Load("LAYAWAY")
        For Each h In Holds
            ' A hold with no status counts as active.
            If h.Status IsNot Nothing Then
                If h.Status <> "F" And h.Status <> "C" And h.Status <> "X" Then
                    Layaways.Add(New Layaway(h))
                End If
            Else
                Layaways.Add(New Layaway(h))
            End If
        Next
        Return Layaways
    End Function


    ''' <summary>
    ''' Only the hold is replaced; Payments, AmountDue and AmountPaid keep their earlier values.
    ''' </summary>
    Public Sub SetNewHold()
        Hold = New Hold(Sale.CurrentSale)
    End Sub

    ''' <summary>
    ''' Converts hold lines to domain line items, then wraps each in a presentation line item.
    ''' </summary>
    Private Function GetLineItemList() As List(Of PresentationModel.LineItem)
        Dim p As LineItem
        Dim HoldLineItems = New List(Of LineItem)()
        For Each li As DomainModel.Hold.HoldLine In Hold.lstLines
            p = New LineItem(li)
            HoldLineItems.Add(p)
        Next
        Dim ReturnItems = New List(Of PresentationModel.LineItem)()
        For Each v As LineItem In HoldLineItems
            ReturnItems.Add(New PresentationModel.LineItem(v))
        Next
        Return ReturnItems
    End Function

    ''' <summary>
    ''' Fills a temporary sale, makes it current, then stamps the layaway reference so the sale
    ''' stays linked to it.
    ''' </summary>
    Public Sub LayawayLoadToSale()

        Dim tmpSale = Sale.GetTempSale
        LoadSale(tmpSale)
        Sale.SetTempToCurrent(tmpSale)
        Sale.CurrentSale.HoldReference = Reference
    End Sub

    ''' <summary>
    ''' Uses AmountDue as computed at construction; with RoundTo 0.05 it must lie strictly between
    ''' -0.025 and 0.025, so 0.02 finalizes and 0.03 does not, while without rounding only exactly 0
    ''' finalizes.
    ''' </summary>
    Public Function LayawayFinalize() As Boolean
        If StoreSettings.getInstance.Country.Round Then

            Dim roundTo = StoreSettings.getInstance.Country.RoundTo
            If CDbl(AmountDue) < (roundTo / 2) And CDbl(AmountDue) > -1 * (roundTo / 2) Then
                fin()
                Return True
            Else
                Return False
            End If
        Else
            If AmountDue = 0 Then
                fin()
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' Pullup finalizes the hold and loads its lines; a payment of the negated sale total, capped
    ''' at AmountDue, is booked. Two OnAccount entries are then built against the customer's AR
    ''' code, first for the negated and then for the positive total. The sale is marked "ROAL" with
    ''' the hold reference and saved.
    ''' </summary>
    Private Sub fin()
        Dim tmpSale As Sale = Sale.GetTempSale
        Pullup(tmpSale)
        Dim sa As OnAccount
        SetupPayment(-1 * tmpSale.Total)
        sa = New OnAccount(-1 * tmpSale.Total, LayawayCustomer.ARCode)
        tmpSale.HoldReference = Reference
        tmpSale.Description = "ROAL"
        sa = New OnAccount(tmpSale.Total, LayawayCustomer.ARCode)
        tmpSale.Save(False)

    End Sub

    ''' <summary>
    ''' Same as LoadSale except that it also finalizes the hold.
    ''' </summary>
    Public Sub Pullup(ByRef Sale As Sale)
        Dim pLineItem As LineItem
        Sale.Clear()
        For Each pHoldLine As DomainModel.Hold.HoldLine In Hold.lstLines
            pLineItem = New LineItem(pHoldLine)
            Sale.AddLineItemToSale(pLineItem)
        Next
        Sale.DiscountPercent = CDec(Hold.POSDiscountPercent)
        Sale.Customer = Hold.HoldCustomer
        Hold.FinalizeHold(Hold.Reference)
    End Sub

    Public Sub LoadSale(ByRef Sale As Sale)
        Dim pLineItem As LineItem
        Sale.Clear()
        For Each pHoldLine As DomainModel.Hold.HoldLine In Hold.lstLines
            pLineItem = New LineItem(pHoldLine)
            Sale.AddLineItemToSale(pLineItem)
        Next
        Sale.DiscountPercent = CDec(Hold.POSDiscountPercent)
        Sale.Customer = Hold.HoldCustomer
    End Sub

    ''' <summary>
    ''' Amounts above AmountDue are capped, e.g. 80 with 50 due becomes 50, and being ByRef the
    ''' caller's variable sees the cap; smaller or negative amounts pass unchanged.
    ''' </summary>
    Public Sub SetupPayment(ByRef pAmount As Decimal)

        If pAmount > AmountDue Then
            pAmount = AmountDue
        End If
        Dim Payment As New DomainModel.Hold.LayawayPayment(Reference, pAmount, LayawayCustomer)
        Payment.SaleAssign()

    End Sub

End Class

Public Class LayawayLoad

    Public Property Reference As String
    Public Property TotalSale As Decimal
    Public Property LayawayFee As Decimal
    Public Property Deposit As Decimal
    Public Property MinimumPayment As Decimal
    Public Property PullLayaway As Boolean
    Public Property result As LayawayLoadResult

    ''' <summary>
    ''' Result stays Layaway_Load_Error until all steps pass. The deposit is the larger of MinDollar
    ''' and MinPercent of the total: a 200 total at 10% with MinDollar 25 gives 25, and a startup
    ''' fee of 5 makes the minimum payment 30.
    ''' </summary>
    Public Sub New()
        result = LayawayLoadResult.Layaway_Load_Error
        Dim Configuration As LayawayConfiguration = LayawayConfiguration.Instance
        If Configuration Is Nothing Then
            result = LayawayLoadResult.Layaway_Not_Configured
            Exit Sub
        End If
        If Sale.CurrentSale.Customer Is Nothing Then
            result = LayawayLoadResult.Customer_Not_Selected
            Exit Sub
        End If
        TotalSale = Sale.CurrentSale.Total
        If Configuration.MinDollar > TotalSale * (Configuration.MinPercent / 100) Then
            Deposit = Configuration.MinDollar
        Else
            Deposit = TotalSale * (Configuration.MinPercent / 100)
        End If
        ' The date and time to the second (14 characters); saving the hold appends its new UID.
        Reference = Now.ToString("yyyyMMddHHmmss")
        LayawayFee = Configuration.StartupFee
        MinimumPayment = LayawayFee + Deposit
        PullLayaway = Configuration.PullLayaway
        result = LayawayLoadResult.Success

    End Sub

End Class
End Namespace
