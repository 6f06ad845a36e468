Imports System.IO
Imports Renci.SshNet
Imports Renci.SshNet.Sftp
Imports CAP.PresentationModel.Interfaces.Utilities

Namespace Utilities.SFTP
''' <summary>
''' SFTP over SSH.NET, one connection per call, logging in with the settings' UserName and
''' Password (password or keyboard-interactive). The server's host key is accepted unchecked.
''' Paths are the server's own: with a leading "/" a path starts at the server's root (the login
''' folder only where the server confines the user to it), without one at the login folder.
''' Failures surface as SSH.NET's exceptions (SshAuthenticationException, SftpPathNotFoundException,
''' SshConnectionException, SocketException).
''' </summary>
Public Class SFTPclient

    ' SFTPDelete keeps this many entries of a folder: the last ones in name order.
    Private Const KeepCount As Integer = 30

    Private mFTPSettings As IFTPSettings

    Public Sub New(ByVal pIFTPSettings As IFTPSettings)
        mFTPSettings = pIFTPSettings
    End Sub

    ''' <summary>
    ''' Stores the local file in the folder psRemoteDirectory under the file's own name, replacing a
    ''' file of that name. Folders of psRemoteDirectory that are missing are created first. The
    ''' name is what follows the last "\" or "/" of psLocalFile.
    ''' </summary>
    Public Sub Upload(ByVal psLocalFile As String, ByVal psRemoteDirectory As String)
        Dim sFileName As String = psLocalFile.Substring(psLocalFile.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        Dim sFolder As String = Normalize(psRemoteDirectory)

        Using source As FileStream = File.OpenRead(psLocalFile)
            Using client As Renci.SshNet.SftpClient = Connect()
                CreateFolders(client, sFolder)
                client.UploadFile(source, If(sFolder.EndsWith("/"), sFolder, sFolder & "/") & sFileName, True, Nothing)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prunes the folder psDirectory: all but its last 30 entries in name order (oldest first for
    ''' names that carry a yyyyMMdd date) are removed, folders with everything in them. A folder
    ''' that is not there has nothing to prune.
    ''' </summary>
    Public Sub SFTPDelete(ByVal psDirectory As String)
        Dim sFolder As String = Normalize(psDirectory)

        Using client As Renci.SshNet.SftpClient = Connect()
            If Not client.Exists(sFolder) Then Return

            Dim lstEntries As List(Of ISftpFile) = ListEntries(client, sFolder)
            lstEntries.Sort(Function(a, b) String.CompareOrdinal(a.Name, b.Name))
            For i As Integer = 0 To lstEntries.Count - KeepCount - 1
                DeleteEntry(client, lstEntries(i))
            Next
        End Using
    End Sub

    Private Sub DeleteEntry(ByVal client As Renci.SshNet.SftpClient, ByVal entry As ISftpFile)
        ' A link is removed as a file, never followed.
        If entry.IsDirectory Then
            For Each child As ISftpFile In ListEntries(client, entry.FullName)
                DeleteEntry(client, child)
            Next
            client.DeleteDirectory(entry.FullName)
        Else
            client.DeleteFile(entry.FullName)
        End If
    End Sub

    Private Function ListEntries(ByVal client As Renci.SshNet.SftpClient, ByVal psFolder As String) As List(Of ISftpFile)
        Dim lstEntries As New List(Of ISftpFile)
        For Each entry As ISftpFile In client.ListDirectory(psFolder, Nothing)
            If entry.Name <> "." AndAlso entry.Name <> ".." Then lstEntries.Add(entry)
        Next
        Return lstEntries
    End Function

    ''' <summary>
    ''' Creates each missing level of psFolder, parent before child.
    ''' </summary>
    Private Sub CreateFolders(ByVal client As Renci.SshNet.SftpClient, ByVal psFolder As String)
        Dim sPath As String = If(psFolder.StartsWith("/"), "/", "")
        For Each sSegment As String In psFolder.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If sSegment = "." Then Continue For
            sPath = sPath & sSegment
            If Not client.Exists(sPath) Then client.CreateDirectory(sPath)
            sPath = sPath & "/"
        Next
    End Sub

    Private Function Connect() As Renci.SshNet.SftpClient
        Dim sHost As String = Trim(mFTPSettings.Server)
        ' A scheme or a trailing path in the Server setting is dropped: "sftp://host/" is "host".
        If sHost.Contains("://") Then sHost = sHost.Substring(sHost.IndexOf("://") + 3)
        If sHost.Contains("/") Then sHost = sHost.Substring(0, sHost.IndexOf("/"))
        Dim iPort As Integer = If(mFTPSettings.Port > 0, mFTPSettings.Port, 22)
        Dim sUserName As String = mFTPSettings.UserName
        Dim sPassword As String = mFTPSettings.Password

        ' Servers that take passwords only through keyboard-interactive get it as every answer.
        Dim keyboard As New KeyboardInteractiveAuthenticationMethod(sUserName)
        AddHandler keyboard.AuthenticationPrompt,
            Sub(sender As Object, e As Renci.SshNet.Common.AuthenticationPromptEventArgs)
                For Each prompt As Renci.SshNet.Common.AuthenticationPrompt In e.Prompts
                    prompt.Response = sPassword
                Next
            End Sub

        Dim info As New ConnectionInfo(sHost, iPort, sUserName,
                                       New PasswordAuthenticationMethod(sUserName, sPassword), keyboard)
        Dim client As New Renci.SshNet.SftpClient(info)
        Try
            client.Connect()
        Catch
            client.Dispose()
            Throw
        End Try
        Return client
    End Function

    ''' <summary>
    ''' Drops empty segments and keeps a leading "/"; nothing at all is the login folder ".".
    ''' </summary>
    Private Shared Function Normalize(ByVal psPath As String) As String
        If psPath Is Nothing Then psPath = ""
        Dim sPath As String = String.Join("/", psPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries))
        If psPath.StartsWith("/") Then Return "/" & sPath
        If sPath.Length = 0 Then Return "."
        Return sPath
    End Function

End Class
End Namespace
