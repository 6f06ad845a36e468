' Represents one payment applied to a sale. It is either copied field by field from a stored
' DBTender row or built by the Cash, Check and OnAccount subclasses for a fixed tender type
' number. PaymentType holds the name that CAP.Configuration.TenderType.Instance returns for the
' numeric type. Check and OnAccount register themselves with the current Sale inside their
' constructors, so building one changes that sale; Cash does not. Clear and isClear let one
' instance be blanked and tested for reuse.
Imports CAP.Model.DAO
Imports CAP.Configuration
Imports CAP.Model.DataEntry
Imports CAP.ApplicationService

Namespace Model.Domain

Public Class Tender
    Property PaymentType As String = ""
    Property TransType As String = ""
    Property NameOnCard As String
    Property Amount As Decimal
    Property Reference As String = ""
    Property Authorization As String
    Property TenderType As Integer = 0
    Property BogusAccountNum As String
    Property Label As String
    Property AID As String
    Property ARQC As String
    Property TC As String
    Property Entry As String

    Property ExpDate As String
    Property ResultCode As String
    Property ResultTxt As String
    Property HostCode As String

    Public Sub New()
    End Sub
    ''' <summary>
    ''' PaymentType is looked up from .Type rather than read from the row, so it follows the name
    ''' configured now for that number.
    ''' </summary>
    Public Sub New(ByVal pDBTender As DBTender)
        With pDBTender
            TransType = .TransType
            TenderType = .Type
            PaymentType = CAP.Configuration.TenderType.Instance(.Type)
            NameOnCard = .NameOnCard
            Amount = .Amount
            Reference = .Ref
            Authorization = .Auth
            BogusAccountNum = .BogusAccountNum
            Label = .Label
            AID = .AID
            ARQC = .ARQC
            TC = .TC
            Entry = .Entry

            ExpDate = .ExpDate
            ResultCode = .ResultCode
            ResultTxt = .ResultTxt
            HostCode = .Hostcode
        End With
    End Sub

    ''' <summary>
    ''' MemberwiseClone makes a shallow copy of the same runtime type, so a Cash or Check stays its
    ''' subclass. No constructor runs, so the copy is not added to any sale.
    ''' </summary>
    Public Shared Function Copy(ByVal value As Tender) As Tender
        Return value.MemberwiseClone
    End Function

    ''' <summary>
    ''' TenderType and HostCode keep their values, so a cleared tender still carries its type
    ''' number.
    ''' </summary>
    Public Sub Clear()
        Me.TransType = ""
        Me.PaymentType = ""
        Me.NameOnCard = ""
        Me.Amount = 0
        Me.Reference = ""
        Me.Authorization = ""
        Me.BogusAccountNum = ""
        Me.Label = ""
        Me.AID = ""
        Me.ARQC = ""
        Me.TC = ""
        Me.Entry = ""
        Me.ExpDate = ""
        Me.ResultCode = ""
        Me.ResultTxt = ""
    End Sub
    Public Function isClear() As Boolean
        ' VB string equality treats Nothing as equal to "", so a tender from the parameterless
        ' constructor already tests as clear. TenderType and HostCode are not checked, which
        ' matches what Clear resets.
        If Me.PaymentType = "" And Me.TransType = "" And Me.NameOnCard = "" And Me.Amount = 0 And Me.Reference = "" And Me.Authorization = "" _
        And Me.BogusAccountNum = "" And Me.Label = "" And Me.AID = "" And Me.ARQC = "" And Me.TC = "" And Me.Entry = "" And Me.ExpDate = "" And Me.ResultCode = "" And Me.ResultTxt = "" Then
            Return True
        Else
            Return False
        End If
    End Function
End Class

Public Class Cash : Inherits Tender

    Public Sub New(ByVal pCashAmount As Decimal)
        Me.Amount = pCashAmount
        Me.Reference = ""
        Me.PaymentType = CAP.Configuration.TenderType.Instance(1)
        Me.TenderType = 1
    End Sub
End Class

Public Class Check : Inherits Tender
    Public Sub New(ByVal pdAmount As Decimal, ByVal CheckNo As String)
        Me.PaymentType = CAP.Configuration.TenderType.Instance(2)
        Me.TenderType = 2
        Me.Reference = CheckNo
        Me.Amount = pdAmount
        Dim lSale As Domain.Sale
        lSale = Domain.Sale.CurrentSale()
        lSale.AddTender(Me)
    End Sub
End Class

Public Class OnAccount : Inherits Tender
    Public Sub New(ByVal pdAmount As Decimal, ByVal ARCode As String)
        Me.PaymentType = CAP.Configuration.TenderType.Instance(0)
        Me.Reference = ARCode
        Me.Amount = pdAmount

        Dim lSale As Domain.Sale
        lSale = Domain.Sale.CurrentSale()
        ' The sale's customer is switched to ARCode before the charge, and SetCustomerForSale
        ' returns the sale to use.
        If lSale.Customer.ARCode <> ARCode Then
            lSale = Sale.SetCustomerForSale(ARCode)
        End If
        Dim lReturnCode As Boolean
        lReturnCode = lSale.Customer.PayOnAccount(pdAmount)
        ' The tender is attached only when PayOnAccount returns True. Otherwise the object exists
        ' but belongs to no sale.
        If lReturnCode Then
            lSale = Domain.Sale.CurrentSale()
            lSale.AddTender(Me)
        End If
    End Sub

End Class
End Namespace
