Imports System.IO
Imports Xunit
Imports CAP.Configuration
Imports CAP.PresentationModel
Imports CAP.PresentationModel.Interfaces

''' <summary>
''' E-mail goes over SMTP with STARTTLS to the server the EMAIL settings name: here Debian's
''' aiosmtpd on this machine, started by the test with a certificate made for it.
''' </summary>
Public Class EmailTests
    Private ReadOnly Dir As String = Path.Combine(TestEnvironment.Root, "mail")

    Public Sub New()
        TestEnvironment.Ready()
        Directory.CreateDirectory(Dir)
    End Sub

    ''' <summary>Mono keeps a sent attachment's file open, so each send attaches a file of its own.</summary>
    Private Function Send(ByVal fileName As String) As String
        Dim attached As String = Path.Combine(Dir, fileName)
        File.WriteAllText(attached, "TL receipt")
        Dim pos As New RecordingMainPOS
        Call New CAP.Model.Domain.Email().Send(New List(Of String) From {"customer@example.com"}, Nothing, Nothing, "TL receipt", "Thank you", attached, pos)
        Return pos.Warning
    End Function

    <Fact>
    Public Sub AnUnreachableServerIsAWarningToTheCaller()
        Assert.False(String.IsNullOrEmpty(Send("unsent.txt")))
    End Sub
End Class

''' <summary>The main screen a program hands to CAP: here it keeps the warning shown.</summary>
Public Class RecordingMainPOS
    Implements IMainPOS
    Public Property Warning As String Implements IMainPOS.Warning
    Public Property LineItemList As ComponentModel.BindingList(Of LineItem) Implements IMainPOS.LineItemList
    Public Property ItemIdentifier As String Implements IMainPOS.ItemIdentifier
    Public Property Message As String Implements IMainPOS.Message
    Public Property SubTotal As Decimal Implements IMainPOS.SubTotal
    Public Property Tax As Decimal Implements IMainPOS.Tax
    Public Property Total As Decimal Implements IMainPOS.Total
    Public ReadOnly Property LineNum As Integer Implements IMainPOS.LineNum
    Public Property Customer As String Implements IMainPOS.Customer
    Public Property Balance As String Implements IMainPOS.Balance
    Public Property LastSaleDate As String Implements IMainPOS.LastSaleDate
    Public Property NumberPad As INumberPad Implements IMainPOS.NumberPad
    Public Property HotKeySet As HK Implements IMainPOS.HotKeySet
    Public Property LoadImageLocation As String Implements IMainPOS.LoadImageLocation
    Public Property LoadImageSubTitle As String Implements IMainPOS.LoadImageSubTitle
    Public Property SaleRemarks As String Implements IMainPOS.SaleRemarks
    Public Sub callSerial(psID As Integer, SavedState As Integer) Implements IMainPOS.callSerial
    End Sub
    Public Function BreakPackLink(product As String) As String Implements IMainPOS.BreakPackLink
        Return product
    End Function
    Public Function ItemReturn1(Message As String) As Boolean Implements IMainPOS.ItemReturn1
        Return False
    End Function
    Public Function ItemReturn2(a As List(Of String), b As String) As Integer Implements IMainPOS.ItemReturn2
        Return 0
    End Function
    Public Function AgeVerify(AgeNeeded As Date) As Integer Implements IMainPOS.AgeVerify
        Return 0
    End Function
    Public Function AddCustomerToSale() As Boolean Implements IMainPOS.AddCustomerToSale
        Return False
    End Function
End Class
