' Carries twenty reference fields keyed by Invoice and TenderID and maps them to and from a
' DBCardRef record. Initialize builds a CardRef from a loaded record. Save finds the record
' matching this Invoice and TenderID, copies every field onto it and has the record save itself.
Namespace Model.Domain
Public Class CardRef

    ''' <summary>
    ''' Reads nothing from Me; the result is a new instance, so any CardRef, even an empty one, can
    ''' be used to convert a record.
    ''' </summary>
    Public Function Initialize(lDBCardRef As DBCardRef) As CardRef
        Dim lCardRef As New CardRef
        With lCardRef
            .Invoice = lDBCardRef.Invoice
            .TenderID = lDBCardRef.TenderID
            .RefNo = lDBCardRef.RefNo
            .AuthCode = lDBCardRef.AuthCode
            .AcqRefData = lDBCardRef.AcqRefData
            .ProcessData = lDBCardRef.ProcessData
            .Balance = lDBCardRef.Balance
            .TenderIndex = lDBCardRef.TenderIndex
            .Spare = lDBCardRef.Spare
            .Spare1 = lDBCardRef.Spare1
            .Spare2 = lDBCardRef.Spare2
            .Spare3 = lDBCardRef.Spare3
            .Spare4 = lDBCardRef.Spare4
            .Method = lDBCardRef.Method
            .Label = lDBCardRef.Label
            .AID = lDBCardRef.AID
            .IAD = lDBCardRef.IAD
            .TSI = lDBCardRef.TSI
            .ARC = lDBCardRef.ARC
            .CVM = lDBCardRef.CVM
        End With

        Return lCardRef
    End Function

    Public Sub Save()
        Dim lDBCardRef As DBCardRef
        Dim lDBCondition As DBCondition
        Dim lDBConditions As New List(Of DBCondition)

        ' The fourth argument carries the joining word, so the two conditions together pick the
        ' record by both Invoice and TenderID.
        lDBCondition = New DBCondition("Invoice", "=", Me.Invoice, "Where")
        lDBConditions.Add(lDBCondition)

        lDBCondition = New DBCondition("TenderID", "=", Me.TenderID, "And")
        lDBConditions.Add(lDBCondition)

        ' Every field of the loaded record, including the two keys, is then overwritten from this
        ' object before it is saved.
        lDBCardRef = DBCardRef.Load(lDBConditions)

        With lDBCardRef
            .Invoice = Me.Invoice
            .TenderID = Me.TenderID
            .RefNo = Me.RefNo
            .AuthCode = Me.AuthCode
            .AcqRefData = Me.AcqRefData
            .ProcessData = Me.ProcessData
            .Balance = Me.Balance
            .TenderIndex = Me.TenderIndex
            .Spare = Me.Spare
            .Spare1 = Me.Spare1
            .Spare2 = Me.Spare2
            .Spare3 = Me.Spare3
            .Spare4 = Me.Spare4
            .Method = Me.Method
            .Label = Me.Label
            .AID = Me.AID
            .IAD = Me.IAD
            .TSI = Me.TSI
            .ARC = Me.ARC
            .CVM = Me.CVM
        End With
        lDBCardRef.Save()
    End Sub

    Public Property Invoice() As String
    Public Property TenderID() As String
    Public Property RefNo() As String
    Public Property AuthCode() As String
    Public Property AcqRefData() As String
    Public Property ProcessData() As String
    Public Property Balance() As Decimal
    Public Property TenderIndex() As Integer
    Public Property Spare() As Decimal
    Public Property Spare1() As String
    Public Property Spare2() As String
    Public Property Spare3() As String
    Public Property Spare4() As String
    Public Property Method() As String
    Public Property Label() As String
    Public Property AID() As String
    Public Property IAD() As String
    Public Property TSI() As String
    Public Property ARC() As String
    Public Property CVM() As String

End Class
End Namespace
