Imports CAP.DomainModel
Imports CAP.DataBaseModel

Namespace PresentationModel
  ''' <summary>
  ''' One invoice still owed, for the ROA list.
  ''' </summary>
  Public Class InvoiceForROA
    Public Property Invoice As String
    Public Property AmountDue As Decimal
    Public Property oDate As Date
    Public Property Remark As String

    Public Sub New()
      AmountDue = 0D
    End Sub

    ''' <summary>
    ''' The default midnight searchDate means no date filter, so every record for the account is
    ''' loaded.
    ''' </summary>
    Public Shared Function getList(ARCode As String, Optional searchDate As Date = #12:00:00 AM#) As List(Of InvoiceForROA)

      'This function pulls all the invoices from the DBSale & DBTrackInv data pool in order to pass them on.

      Dim mList As New List(Of InvoiceForROA)
      Dim mTrackList As List(Of DBTrackInv)

      Dim tSaleList As List(Of DBSale)

      Dim boolProceed As Boolean = True


      'Load the data from DBSale and DBTrackInv

      'If a search date is specified then load the data based on the search date.
      'Otherwise load all the data.
      If searchDate = #12:00:00 AM# Then
        mTrackList = DBTrackInv.LoadList(ARCode)
        tSaleList = DBSale.LoadList(ARCode, 0, #12:00:00 AM#)
      Else
        mTrackList = DBTrackInv.LoadList(ARCode, searchDate)
        tSaleList = DBSale.LoadList(ARCode, 0, searchDate)
      End If

      'Go through the whole invoice list.
      'First check the data in DBTrackInv to see if there is any amount owed.
      'Second check the data in DBSale and if the sale invoice can not be found in DBTrackInv just add it to the to be sent list.
      For Each trackInvRow In tSaleList
        Dim amountPaid As Decimal = 0
        For Each singleSale In mTrackList
          ' The payments applied to the invoice add up, and one paid in full leaves it out.
          If singleSale.ApplyTo = trackInvRow.Invoice Then
            amountPaid += singleSale.Amount
            If singleSale.PaidInFull = "Y" Then boolProceed = False
          End If
        Next

        If boolProceed = True Then
          mList.Add(SaveInvoice(trackInvRow, amountPaid))
        End If

        boolProceed = True
      Next

      Return mList
    End Function

    ''' <summary>
    ''' AmountDue is the CHECK_OUT tenders minus DeductAmount: tenders of 80 and 20, deducting 30,
    ''' give 70.
    ''' </summary>
    Private Shared Function SaveInvoice(singleSale As DBSale, Optional DeductAmount As Decimal = 0) As InvoiceForROA

      'Store each individual invoice. 
      'Reformat the time in the dbmodel to make ROA only receives the date when it was entered into the system. 

      Dim mStr As String = singleSale.sDate

      ' Must form 12 digits, yyyyMMdd then HHmm, or ParseExact below throws.
      Dim sDateForROA As String = mStr & FixTime(singleSale.Time)
      Dim singleSaleForROA As New InvoiceForROA

      singleSaleForROA.Invoice = singleSale.Invoice

      'Go through the Total Price and set Total Amount. 
      For Each singleTender In singleSale.Tenders
        If singleTender.Type = ETenderType.CHECK_OUT Then singleSaleForROA.AmountDue += singleTender.Amount
      Next

      'Set the remark to the sales code.
      singleSaleForROA.AmountDue -= DeductAmount
      singleSaleForROA.Remark = singleSale.Reference
      singleSaleForROA.oDate = Date.ParseExact(sDateForROA, "yyyyMMddHHmm", System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None)

      Return singleSaleForROA
    End Function

    ''' <summary>
    ''' Throws on a non-numeric time; below 1000 it is padded, so "905" becomes "0905".
    ''' </summary>
    Private Shared Function FixTime(ByRef time As String) As String
      If CType(time, Integer) < 1000 Then Return time.PadLeft(4, "0"c)

      Return time

    End Function
  End Class
End Namespace
