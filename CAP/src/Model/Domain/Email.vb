' Sends one message with an attachment through the store's SMTP settings and reports problems
' through the Warning property of the main POS interface. The settings are checked in a fixed
' order, only the first failure is reported, and in that case nothing is sent.
Namespace Model.Domain
Public Class Email

    Public Sub New()

    End Sub

    Public Sub Send(ByVal CustomerEmails As List(Of String), _
                    ByVal Cc As List(Of String), _
                    ByVal Bcc As List(Of String), _
                    ByVal Subject As String, _
                    ByVal Body As String, _
                    ByVal AttachedFile As String, _
                    ByRef pIMainPOS As PresentationModel.Interfaces.IMainPOS)

        Dim mail As New System.Net.Mail.MailMessage()
        Dim UserID As String = Configuration.StoreSettings.getInstance.UserID
        Dim UserPassword As String = Configuration.StoreSettings.getInstance.UserPasssword
        Dim SmtpServer As String = Configuration.StoreSettings.getInstance.SMTPServer
        Dim SmptPort As String = Configuration.StoreSettings.getInstance.SMPTPort

        ' Recipients are checked last, and an empty list that is not Nothing passes.
        If Trim(UserID) = "" Then
            pIMainPOS.Warning = "Invalid E-Mail Address"
        ElseIf Trim(SmtpServer) = "" Then
            pIMainPOS.Warning = "Invalid SMTP Server"
        ElseIf Trim(UserPassword) = "" Then
            pIMainPOS.Warning = "Invalid User Password"
        ElseIf Trim(SmptPort) = "" Then
            pIMainPOS.Warning = "Invalid Smpt Port"
        ElseIf IsNothing(CustomerEmails) Then
            pIMainPOS.Warning = "Invalid Customer E-Mail Address"
        Else
            mail.From = New System.Net.Mail.MailAddress(CAP.Configuration.StoreSettings.getInstance.UserID)

            For Each c As String In CustomerEmails
                mail.To.Add(c)
            Next

            ' Cc and Bcc are optional and are skipped when Nothing.
            If Not IsNothing(Cc) Then
                For Each c In Cc
                    mail.CC.Add(c)
                Next
            End If

            If Not IsNothing(Bcc) Then
                For Each c In Bcc
                    mail.Bcc.Add(c)
                Next

            End If

            mail.Subject = Subject
            mail.Body = Body
            ' Attaching the file and converting the port with CInt both happen outside the Try, so
            ' a missing file or a non-numeric port raises an error to the caller instead of
            ' setting Warning.
            mail.Attachments.Add(New System.Net.Mail.Attachment(AttachedFile))

            Dim smtp As New System.Net.Mail.SmtpClient(CAP.Configuration.StoreSettings.getInstance.SMTPServer)

            smtp.Port = CInt(SmptPort)
            smtp.Credentials = New System.Net.NetworkCredential(UserID, UserPassword)

            ' SSL is always on, so the server must accept TLS on the given port.
            smtp.EnableSsl = True
            Try
                smtp.Send(mail)
            Catch ex As Exception
                pIMainPOS.Warning = ex.Message
            Finally
                ' Disposing the message also releases the attached file.
                mail.Dispose()
                smtp.Dispose()
            End Try
        End If
    End Sub
End Class
End Namespace
