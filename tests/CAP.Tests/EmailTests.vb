Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports Xunit
Imports CAP.Configuration
Imports CAP.PresentationModel
Imports CAP.PresentationModel.Interfaces

''' <summary>
''' E-mail goes over SMTP with STARTTLS and a login to the server the EMAIL settings name: here
''' Debian's Exim on this machine, started by the test with a certificate made for it.
''' </summary>
Public Class EmailTests
    ''' <summary>
    ''' Each test's attachments, the certificate, and the Exim spool and mailbox all live under this
    ''' folder.
    ''' </summary>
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
        ' The call passes one recipient, the two Nothing arguments, a subject, a body and the
        ' attachment path. Send reports failure through pos.Warning rather than throwing, so this
        ' method returns that warning, which is Nothing after a delivery.
        Call New CAP.Model.Domain.Email().Send(New List(Of String) From {"customer@example.com"}, Nothing, Nothing, "TL receipt", "Thank you", attached, pos)
        Return pos.Warning
    End Function

    <Fact>
    Public Sub AnEmailReachesTheSmtpServer()
        Dim cert As String = Path.Combine(Dir, "cert.pem"), key As String = Path.Combine(Dir, "key.pem"), conf As String = Path.Combine(Dir, "exim.conf")
        ' This makes a short-lived self-signed certificate and an unencrypted key for CN
        ' localhost; the validation callback below trusts only this certificate.
        Run("openssl", "req -x509 -newkey rsa:2048 -nodes -days 1 -subj /CN=localhost -keyout " & key & " -out " & cert)
        ' Exim works as its own user: it writes its spool, log and mailbox under Dir and reads the key.
        Run("chmod", "1777 " & Dir)
        Run("chmod", "644 " & key)
        ' Mono's SmtpClient asks for TLS 1.0; the login must match the EMAIL settings.
        File.WriteAllLines(conf, {"primary_hostname = localhost", "local_interfaces = 127.0.0.1", "keep_environment =",
            "spool_directory = " & Dir & "/spool", "log_file_path = " & Dir & "/spool/%slog",
            "tls_advertise_hosts = *", "tls_certificate = " & cert, "tls_privatekey = " & key,
            "tls_require_ciphers = NORMAL:+VERS-TLS1.0:+RSA:+SHA1", "acl_smtp_rcpt = rcpt",
            "begin acl", "rcpt:", " accept authenticated = *", " deny",
            "begin routers", "all:", " driver = accept", " transport = box",
            "begin transports", "box:", " driver = appendfile", " directory = " & Dir & "/box", " maildir_format",
            "begin authenticators", "login:", " driver = plaintext", " public_name = LOGIN", " server_prompts = Username:: : Password::",
            " server_condition = ${if and{{eq{$auth1}{till@example.com}}{eq{$auth2}{secret}}}}"})
        Dim server As Process = Process.Start("exim4", "-bdf -oX " & TestEnvironment.SmtpPort & " -C " & conf)
        Dim trusted As New X509Certificate2(cert)
        ' The callback is process-wide, so it accepts only a certificate equal to the generated
        ' one and is reset in Finally so other tests do not inherit it.
        ServicePointManager.ServerCertificateValidationCallback = Function(s, c, ch, e) trusted.Equals(New X509Certificate2(c))
        Try
            Dim box As String = Path.Combine(Dir, "box", "new")
            ' The daemon starts asynchronously, so the port is polled before anything is sent.
            Assert.True(WaitFor(Function() Listening()))
            Assert.Null(Send("receipt.txt"))
            ' Delivery is asynchronous as well, so the test waits for a file in the maildir's new
            ' folder; Assert.Single then requires exactly one message.
            Assert.True(WaitFor(Function() Directory.Exists(box) AndAlso Directory.GetFiles(box).Length > 0))
            Dim mail As String = File.ReadAllText(Assert.Single(Directory.GetFiles(box)))
            Assert.Contains("Subject: TL receipt", mail)
            Assert.Contains("From: till@example.com", mail)
            Assert.Contains("receipt.txt", mail)
        Finally
            ServicePointManager.ServerCertificateValidationCallback = Nothing
            ' WaitForExit after Kill makes sure the daemon is gone before the test returns.
            server.Kill()
            server.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' Runs a tool to completion, and any nonzero exit code fails the test at once.
    ''' </summary>
    Private Shared Sub Run(ByVal command As String, ByVal arguments As String)
        Dim p As Process = Process.Start(command, arguments)
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
    End Sub

    ''' <summary>
    ''' Polls up to 100 times, 100 ms apart, for about ten seconds in all; returning False on
    ''' timeout lets the caller's assert fail.
    ''' </summary>
    Private Shared Function WaitFor(ByVal done As Func(Of Boolean)) As Boolean
        For tries As Integer = 1 To 100
            If done() Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>
    ''' A connection that succeeds means the daemon is accepting; a SocketException means it is not
    ''' listening yet.
    ''' </summary>
    Private Shared Function Listening() As Boolean
        Try
            Call New Sockets.TcpClient("localhost", TestEnvironment.SmtpPort).Close()
            Return True
        Catch ex As Sockets.SocketException
            Return False
        End Try
    End Function

    <Fact>
    Public Sub AnUnreachableServerIsAWarningToTheCaller()
        ' No server is started here, so the send fails and the warning must hold text.
        Assert.False(String.IsNullOrEmpty(Send("unsent.txt")))
    End Sub
End Class

''' <summary>The main screen a program hands to CAP: here it keeps the warning shown.</summary>
Public Class RecordingMainPOS
    Implements IMainPOS
    ''' <summary>
    ''' Email.Send writes its failure message here, and the tests read only this member.
    ''' </summary>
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
    ''' <summary>
    ''' The members from here on are inert stubs that satisfy IMainPOS.
    ''' </summary>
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
