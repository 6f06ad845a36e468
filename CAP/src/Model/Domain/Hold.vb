' Holds a held transaction, such as a suspended sale, work order, recurring invoice, layaway or
' pick list, stored as a DBHoldHeader with DBHoldLine rows. A Hold is built from a stored header
' (by UID, reference or row) or from a Sale. Save writes the header first, reads back its UID and
' reference, then saves every line under them. Shared helpers turn a sale that has lines and no
' payment into a hold and then clear the sale. HoldFinder lists the stored holds of one type.
Imports CAP.Configuration

Namespace Model.Domain
    Public Class Hold
        Public Property Reference As String
        Public Property HoldCustomer As Customer
        Public Property HoldDateTime As DateTime
        Public Property TransType As String
        Public Property Pulled As Boolean
        Public Property SalesCode As SalesCode
        Public Property SubTotal As Decimal
        Public Property Total As Decimal
        Public Property lstTax As List(Of Tax)
        Public Property Remarks As String
        Public Property POSDiscountPercent As Double
        Public Property Status As String
        Public Property HoldUID As Integer

        ''' <summary>
        ''' Filled by Initialize or the Sale constructor; otherwise the lstLines getter loads it
        ''' lazily by Reference.
        ''' </summary>
        Private mlstLines As List(Of DomainModel.Hold.HoldLine)
        Public Property lstLines() As List(Of DomainModel.Hold.HoldLine)
            Get
                InitializeLstLines()
                Return mlstLines
            End Get
            Set(value As List(Of DomainModel.Hold.HoldLine))
                mlstLines = value
            End Set

        End Property


        Sub New(ByVal HoldUID As Integer)
            Dim Hld As DBHoldHeader = DBHoldHeader.Load(HoldUID)
            Initialize(Hld)
        End Sub

        Sub New(ByVal pReferece As String)
            Dim Hld As DBHoldHeader = DBHoldHeader.Load(pReferece)
            Initialize(Hld)
        End Sub

        ''' <summary>
        ''' Maps stored codes to domain values: "Y" for Pulled, the first three tax slots, the type
        ''' letter, and lines loaded by HoldUID.
        ''' </summary>
        Public Sub Initialize(ByRef pDBHoldHeader As DBHoldHeader)
            With pDBHoldHeader
                Reference = .Reference
                ' A blank ARCode leaves HoldCustomer as Nothing.
                If .ARCode.Length > 0 Then HoldCustomer = Customer.Load(.ARCode)
                Status = .Status
                Dim lintTime As String
                Dim lstr As String
                ' HoldDate is read as yyyyMMdd and Time as an integer HHmm padded to four digits;
                ' for example, 930 becomes "0930" and then "09:30". A blank HoldDate leaves
                ' HoldDateTime at its default.
                If .HoldDate.Length > 0 Then
                    lintTime = .Time.ToString("0000")
                    lstr = Mid(.HoldDate, 1, 4) & "/" & Mid(.HoldDate, 5, 2) & "/" & Mid(.HoldDate, 7, 2) & " " & Mid(lintTime, 1, 2) & ":" & Mid(lintTime, 3, 2)
                    HoldDateTime = DateTime.Parse(lstr)
                End If
                If .Pulled = "Y" Then
                    Pulled = True
                Else
                    Pulled = False
                End If
                SalesCode = Model.Domain.SalesCode.Load(.SCode)
                SubTotal = .SubTotal
                lstTax = New List(Of Tax)
                ' Exactly three tax slots are copied; Save writes the same three back.
                For x As Integer = 0 To 2
                    Dim lTax As New Tax
                    lstTax.Add(lTax)
                    lstTax(x).Amount = .Tax(x).Amount
                    lstTax(x).Rate = .Tax(x).Rate
                    lstTax(x).Taxs = .Tax(x).Tax
                    lstTax(x).Code = .Tax(x).Code
                Next
                ' Only these codes get a name; any other code leaves TransType as it was.
                Select Case .TransType
                    Case "S"c
                        TransType = "Suspend"
                    Case "W"c
                        TransType = "Work Order"
                    Case "R"c
                        TransType = "Recurring Invoice"
                    Case "L"c
                        TransType = "Layaway"
                End Select
                Total = .Total
                POSDiscountPercent = .POSDiscount
                HoldUID = .HoldUID
                lstLines = DomainModel.Hold.HoldLine.LoadList(HoldUID)
            End With
        End Sub

        ''' <summary>
        ''' Starts a new hold: HoldUID -1 marks it unsaved, Pulled is False, and Status stays unset
        ''' until a caller assigns it.
        ''' </summary>
        Public Sub New(ByVal pSale As Sale)

            With pSale
                Reference = .Invoice
                HoldCustomer = .Customer
                HoldDateTime = Now
                POSDiscountPercent = .DiscountPercent
                HoldUID = -1
                TransType = "Suspend"
                Pulled = False

                SalesCode = .SellingSalesCode
                SubTotal = .SubTotal
                Total = .Total
                lstTax = .lstTaxes
                Remarks = .Remarks

                lstLines = New List(Of DomainModel.Hold.HoldLine)
                For Each li As LineItem In pSale.getModelLineItems
                    lstLines.Add(New DomainModel.Hold.HoldLine(li))
                Next
            End With
        End Sub

        ''' <summary>
        ''' Works only on stored rows found by the reference, marking the header and each of its
        ''' lines "F"; this instance's fields are not changed.
        ''' </summary>
        Public Sub FinalizeHold(ByVal preference As String)

            Dim lHold = DBHoldHeader.Load(preference)
            Dim lLines = DBHoldLine.LoadList(preference)

            'Cambiamos el Status

            lHold.Status = "F"c
            lHold.Save()

            For Each lline In lLines
                lline.Status = "F"c
                lline.Save()
            Next


        End Sub

        ''' <summary>
        ''' Reads the backing field rather than lstLines, so the lines must already be loaded. For a
        ''' pulled hold, each line's quantity is added back to the item's on-hand count before the
        ''' header status is set, "C" by default.
        ''' </summary>
        Public Sub CancelHold(ByVal preference As String, Optional ByRef status As String = "C")
            Dim lHold = DBHoldHeader.Load(preference)
            If lHold.Pulled = "Y" Then
                'If reversed then qty update otherwise just update status.
                For Each pline In mlstLines
                    Dim litem As New Item(pline.SL)
                    litem.QuanOH += pline.Qty
                    litem.Save()
                Next
            End If
            lHold.Status = CChar(status)
            lHold.Save()

        End Sub

        ''' <summary>
        ''' Loads lines only when none are held yet, matching on Reference, so set Reference before
        ''' the first read of lstLines.
        ''' </summary>
        Public Sub InitializeLstLines()
            If mlstLines Is Nothing Then
                Dim lstCond As New List(Of DBCondition)
                Dim condH As New DBCondition("Reference", "=", Reference, "Where")
                lstCond.Add(condH)

                mlstLines = New List(Of DomainModel.Hold.HoldLine)
                Dim lstHoldLine = DBHoldLine.LoadList(lstCond)


                For Each PHoldLine In lstHoldLine
                    Dim lHoldLine As New DomainModel.Hold.HoldLine(PHoldLine)
                    mlstLines.Add(lHoldLine)
                Next
            End If
        End Sub

        Public Sub Save(ByVal pReference As String)
            Reference = pReference
            Save()
        End Sub

        Public Sub Save(ByVal pHoldUID As Integer)
            HoldUID = pHoldUID
            Save()
        End Sub

        ''' <summary>
        ''' Builds a fresh header row each time. HoldUID is copied only when it is not -1, so an
        ''' unsaved hold gets its UID from the header save.
        ''' </summary>
        Public Sub Save()
            Dim lHold As New DBHoldHeader
            Dim lintTaxCount As Integer = 0
            With lHold
                If HoldUID <> -1 Then .HoldUID = HoldUID
                .Status = Status
                .Reference = Reference
                If HoldCustomer IsNot Nothing Then .ARCode = HoldCustomer.ARCode
                .HoldDate = HoldDateTime.ToString("yyyyMMdd")
                .ItemCount = lstLines.Count
                If Pulled Then
                    .Pulled = "Y"
                Else
                    .Pulled = "N"
                End If
                .SCode = SalesCode.bs
                .SubTotal = SubTotal
                ' TaxCount counts the slots whose Taxs flag is set, e.g. two taxed slots of three
                ' give 2.
                For x As Integer = 0 To 2
                    .Tax(x).Amount = lstTax(x).Amount
                    .Tax(x).Rate = lstTax(x).Rate
                    .Tax(x).Tax = lstTax(x).Taxs
                    .Tax(x).Code = lstTax(x).Code
                    If lstTax(x).Taxs Then lintTaxCount += 1
                Next

                ' Only the first character is stored, so "Pick List" is saved as "P" and "Work
                ' Order" as "W"; an empty TransType leaves the header's type unchanged.
                If TransType.Length > 0 Then
                    .TransType = TransType(0)
                End If
                .TaxCount = lintTaxCount
                .Time = HoldDateTime.ToString("HHmm")

                .Total = Total
                .POSDiscount = POSDiscountPercent
            End With

            lHold.Save()
            ' The UID and the reference (a new header's gets its UID appended) are read back after
            ' the header is saved, so every line is stored under them.
            HoldUID = lHold.HoldUID
            Reference = lHold.Reference

            For Each lHoldLine As DomainModel.Hold.HoldLine In lstLines
                lHoldLine.HoldUID = lHold.HoldUID
                lHoldLine.Save(Reference)
            Next

        End Sub

        Public Sub New(ByVal pDBHoldHeader As DBHoldHeader)
            Initialize(pDBHoldHeader)
        End Sub

        ''' <summary>
        ''' Acts only when the current sale has lines and nothing has been paid (AmountOwed equals
        ''' Total). The sale's own hold reference overrides pReference. The pick list is printed
        ''' before the sale is cleared.
        ''' </summary>
        Public Shared Sub PickListSave(ByVal pReference As String)

            Dim lSale As Sale = Sale.CurrentSale()

            If lSale.getLineItems.Count > 0 And lSale.AmountOwed = lSale.Total Then
                Dim lhold As New Hold(lSale)
                lhold.Status = " "
                lhold.TransType = "Pick List"
                If Trim(lSale.HoldReference).Length > 0 Then
                    pReference = lSale.HoldReference
                End If
                lhold.Save(pReference)
                If lhold.Pulled Then
                    For Each pLineItem As LineItem In lSale.getModelLineItems
                        Item.Save(pLineItem.Item.InvUID, CDbl(pLineItem.Qty))
                    Next
                End If
                PrinterFunctions.PrintPickList(lSale)
                lSale.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Same guard and reference rule as PickListSave; Status is left as the Sale constructor
        ''' set it.
        ''' </summary>
        Public Shared Sub SaveRecurringInvoice(ByVal pReference As String, ByRef lSale As Sale)
            If lSale.getLineItems.Count > 0 And lSale.AmountOwed = lSale.Total Then
                Dim lhold As New Hold(lSale)
                lhold.TransType = "Recurring Invoice"
                If Trim(lSale.HoldReference).Length > 0 Then
                    pReference = lSale.HoldReference
                End If
                lhold.Save(pReference)
                lSale.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Saves with status "T" under pReference as given, without the sale's hold-reference
        ''' override, then clears the sale.
        ''' </summary>
        Public Shared Sub Suspend(ByVal pReference As String, ByRef lSale As Sale)
            If lSale.getLineItems.Count > 0 And lSale.AmountOwed = lSale.Total Then
                Dim lhold As New Hold(lSale)
                lhold.Status = "T"
                lhold.Save(pReference)
                lSale.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Reloads the hold by UID and saves it under the same UID, so the stored header is
        ''' rewritten in place and its lines are saved again.
        ''' </summary>
        Public Shared Sub WorkOrderSave(ByRef HoldUID As Integer, Optional ByVal Status As String = " ")

            Dim lHold As Hold = New Hold(HoldUID)
            lHold.TransType = "Work Order"
            lHold.Status = Status
            lHold.Save(HoldUID)

        End Sub

        ''' <summary>
        ''' Returns the saved HoldUID, or 0 when the guard fails. The sale must have a customer,
        ''' because its AR code is read before the guard.
        ''' </summary>
        Public Shared Function WorkOrder(ByRef lSale As Sale, Optional ByVal Status As String = " ") As Integer

            Dim lstr As String = lSale.Customer.ARCode

            If lSale.getLineItems.Count > 0 And lSale.AmountOwed = lSale.Total Then
                Dim lhold As New Hold(lSale)
                lhold.TransType = "Work Order"
                lhold.Status = Status
                ' A non-blank hold reference replaces the AR code as the reference.
                If Trim(lSale.HoldReference).Length > 0 Then
                    lstr = Trim(lSale.HoldReference)
                End If
                lhold.Save(Trim(lstr))
                WorkOrder = lhold.HoldUID

                ' Remarks come from Sale.CurrentSale, not lSale, and the note is keyed by lstr,
                ' the reference passed to Save, not the one read back from the header.
                Dim lstrRemarks As String = Sale.CurrentSale.Remarks
                If Trim(lstrRemarks).Length > 0 Then
                    Dim lastrun As New Notes(lstr, lstrRemarks, "t"c)
                    lastrun.Save()
                End If
                lSale.Clear()
            End If
        End Function

    End Class

    ''' <summary>
    ''' Loads every stored hold of one type, excluding headers with status "X".
    ''' </summary>
    Public Class HoldFinder
        Public Shared Function Load(ByVal HoldTransType As String) As List(Of Hold)
            Dim dic As Dictionary(Of String, Hold) = New Dictionary(Of String, Hold)
            Dim pHoldHeaders As List(Of Hold) = New List(Of Hold)

            Dim lchr As String
            ' Matching ignores case but not spaces, so "PICKLIST" maps to "P" while "Pick List"
            ' does not. An unknown name looks for the type " ".
            Select Case UCase(HoldTransType)
                Case "SUSPEND"
                    lchr = "S"
                Case "RECURRING INVOICE"
                    lchr = "R"
                Case "LAYAWAY"
                    lchr = "L"
                Case "PICKLIST"
                    lchr = "P"
                Case "WORKORDER"
                    lchr = "W"
                Case Else
                    lchr = " "
            End Select

            Dim lstCond As New List(Of DBCondition)
            Dim cond As New DBCondition("TranType", "=", lchr, "Where")
            lstCond.Add(cond)
            cond = New DBCondition("Status", "<>", "X", "And")
            lstCond.Add(cond)

            Dim lstArco As List(Of DBHoldHeader) = DBHoldHeader.LoadList(lstCond)

            For Each PHold In lstArco
                Dim lHold As New Hold(PHold)
                pHoldHeaders.Add(lHold)
            Next

            Return pHoldHeaders
        End Function

    End Class
End Namespace
