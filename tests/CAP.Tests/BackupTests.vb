Imports System.IO
Imports System.Net
Imports CAP
Imports CAP.Model.Domain
Imports CAP.Utilities.FTP
Imports Ionic.Zip
Imports Xunit

Public Class BackupTests
    Implements IClassFixture(Of BackupServers)

    Private ReadOnly Servers As BackupServers
    Private ReadOnly Folders As New List(Of String)
    ''' <summary>
    ''' Uses the same yyyyMMdd form as the backup names the tests expect.
    ''' </summary>
    Private ReadOnly Stamp As String = Now.ToString("yyyyMMdd")

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the two folders and their files are rewritten
    ''' before every test.
    ''' </summary>
    Public Sub New(servers As BackupServers)
        TestEnvironment.Ready()
        Me.Servers = servers
        For Each name In {"bk-a", "bk-b"}
            Dim folder = Path.Combine(TestEnvironment.Root, name)
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, name & ".txt"), "file of " & name)
            Folders.Add(folder)
        Next
    End Sub

    <Fact>
    Public Sub AZippedBackupGoesToTheFtpServerAndTheLocalFolder()
        Dim local = Path.Combine(TestEnvironment.Root, "bk-local")
        ' With zipping on, one zip is expected both under FtpRoot/cap/zip and in the local folder.
        Call New Backup(True, Servers.Ftp("/cap/zip"), Folders, local, "").ah(True)

        For Each copy In {Path.Combine(Servers.FtpRoot, "cap", "zip", "Backup" & Stamp & ".zip"), Path.Combine(local, "Backup" & Stamp & ".zip")}
            Using zip = ZipFile.Read(copy)
                Dim names = zip.EntryFileNames
                ' There are three entries: the database copy under sqlbackup and the two text
                ' files. The text files keep their folder names in the entry paths.
                Assert.Equal(3, names.Count)
                Assert.Contains(names, Function(n) n.EndsWith("sqlbackup/CAPDATA8" & Stamp & ".bak"))
                Dim a = zip.Entries.Single(Function(e) e.FileName.EndsWith("/bk-a/bk-a.txt"))
                Assert.Equal("file of bk-a", New StreamReader(a.OpenReader()).ReadToEnd())
                Assert.Contains(names, Function(n) n.EndsWith("/bk-b/bk-b.txt"))
            End Using
        Next
        ' The zip built on the way is expected not to be left behind in DataPath.
        Assert.False(File.Exists(Path.Combine(TestEnvironment.DataPath, "Backup" & Stamp & ".zip")))
    End Sub

    <Fact>
    Public Sub AnUnzippedBackupGoesFileByFileToTheFtpServerAndTheLocalFolderAndToTheSftpServer()
        Dim expected = {"CAPDATA8" & Stamp & ".bak", "bk-a.txt", "bk-b.txt"}
        Dim local = Path.Combine(TestEnvironment.Root, "bk-local-unzipped")
        Call New Backup(False, Servers.Ftp("/cap/unzipped/"), Folders, local, "").ah(True)
        For Each folder In {Path.Combine(Servers.FtpRoot, "cap", "unzipped", "Backup" & Stamp), Path.Combine(local, "Backup" & Stamp)}
            ' The names are sorted ordinally, so the upper-case "CAPDATA8…" comes before
            ' "bk-a.txt", matching the order of expected.
            Assert.Equal(expected, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal))
            Assert.Equal("file of bk-b", File.ReadAllText(Path.Combine(folder, "bk-b.txt")))
        Next

        Using sftp = Servers.SftpReader()
            Dim folder = sftp.WorkingDirectory & "/cap-unzipped/"
            ' This constructor takes no local folder, and this run is expected to put each file
            ' into a dated folder on the SFTP server.
            Call New Backup(False, Servers.Sftp(folder), Folders, "").ah(False)
            ' Names starting with "." are filtered out, which drops the "." and ".." entries from
            ' the listing.
            Dim names = sftp.ListDirectory(folder & "Backup" & Stamp).Select(Function(f) f.Name).Where(Function(n) Not n.StartsWith("."))
            Assert.Equal(expected, names.OrderBy(Function(n) n, StringComparer.Ordinal))
            Assert.Equal("file of bk-b", sftp.ReadAllText(folder & "Backup" & Stamp & "/bk-b.txt"))
            Servers.SftpRemove(sftp, folder)
        End Using
    End Sub

    <Fact>
    Public Sub ALocalOnlyBackupIsUnzippedOnsite()
        Dim local = Path.Combine(TestEnvironment.Root, "bk-onsite")
        ' The password is passed both to the constructor and to ah, and every entry of the zip is
        ' expected to be encrypted.
        Call New Backup(True, local, Folders, "s3cret").ah(False, "s3cret")
        Using zip = ZipFile.Read(Path.Combine(local, "Backup" & Stamp & ".zip"))
            Assert.All(zip.Entries, Sub(e) Assert.True(e.UsesEncryption))
        End Using

        Dim target = Path.Combine(TestEnvironment.Root, "bk-unzipped")
        ' RestoreOnsite is expected to extract the zip, with its folder structure, into
        ' RestorePath using the same password.
        Call New Restore(New RestoreScreen With {.RestorePath = target, .Password = "s3cret"}).RestoreOnsite(New List(Of String) From {Path.Combine(local, "Backup" & Stamp & ".zip")})
        Dim restored = Directory.GetFiles(target, "*", SearchOption.AllDirectories)
        Assert.Equal("file of bk-a", File.ReadAllText(restored.Single(Function(f) f.EndsWith("/bk-a/bk-a.txt"))))
        Assert.Single(restored, Function(f) f.EndsWith("/sqlbackup/CAPDATA8" & Stamp & ".bak"))
    End Sub

    <Fact>
    Public Sub ARestoreFromTheFtpServerBringsBackARowDeletedAfterTheBackup()
        ' The row exists only at backup time: it is inserted, backed up with no extra folders,
        ' deleted, and then expected back after SQLRestore.
        TestEnvironment.Execute("INSERT INTO Shipping (ARCode, NameShipTo, Flag) VALUES ('BKUP1', 'Kept in the backup', 'Y')")
        Dim ftp = Servers.Ftp("/cap/restore")
        Call New Backup(True, ftp, New List(Of String), "").ah(True)
        TestEnvironment.Execute("DELETE FROM Shipping WHERE ARCode = 'BKUP1'")
        Assert.Equal(DBTable.RecordInDatabaseStatus.RecordNotInDatabase, DBShipping.Load("BKUP1").InDatabaseStatus)

        Dim restore As New Restore(ftp, New RestoreScreen With {.RestorePath = Path.Combine(TestEnvironment.Root, "bk-restore")})
        ' Remote paths come back relative, as "cap/restore/…", without a leading slash.
        Dim remote = restore.FetchFileList("cap/restore")
        Assert.Equal({"cap/restore/Backup" & Stamp & ".zip"}, remote)
        restore.DownLoadFiles(remote)
        restore.SQLRestore()
        ' A file the server does not give fails the download instead of being left out.
        For Each missing In {"cap/restore/Missing.zip", "cap/restore/Missing.txt"}
            ' Each attempt uses a fresh Restore, and both a .zip and a non-zip name are expected
            ' to throw WebException.
            Dim failing As New Restore(ftp, New RestoreScreen With {.RestorePath = Path.Combine(TestEnvironment.Root, "bk-restore")})
            Assert.Throws(Of WebException)(Sub() failing.DownLoadFiles(New List(Of String) From {missing}))
        Next
        ' The Finally block removes the test row and the .bak file even when the assertion fails,
        ' so later runs start clean.
        Try
            Assert.Equal("Kept in the backup", Trim(DBShipping.Load("BKUP1").NameShipTo))
        Finally
            TestEnvironment.Execute("DELETE FROM Shipping WHERE ARCode = 'BKUP1'")
            File.Delete("\backup\CAPDATA8" & Stamp & ".bak")
        End Try
    End Sub

    <Fact>
    Public Sub PruningKeepsTheLast30BackupsOnBothServers()
        ' The format 100+i as "0000" gives suffixes from "0101" to "0133". They all have the same
        ' length, so ordinal order matches numeric order.
        Dim names = Enumerable.Range(1, 33).Select(Function(i) "Backup2024" & (100 + i).ToString("0000")).ToList()
        Dim ftpFolder = Path.Combine(Servers.FtpRoot, "cap", "prune")
        Directory.CreateDirectory(ftpFolder)
        For Each name In names
            File.WriteAllText(Path.Combine(ftpFolder, name), name)
        Next
        ' The 33 files on the FTP server are expected to be cut down to 30.
        Call New Backup(True, Servers.Ftp("/cap/prune"), New List(Of String), "").DeleteBackup(True)
        Assert.Equal(30, Directory.GetFiles(ftpFolder).Length)

        Using sftp = Servers.SftpReader()
            ' An unzipped backup put in its own folder beside 33 older ones, then pruned as AutoBackup does.
            Dim folder = sftp.WorkingDirectory & "/cap-prune/"
            sftp.CreateDirectory(folder)
            For Each name In names
                sftp.CreateDirectory(folder & name)
            Next
            Dim job As New Backup(False, Servers.Sftp(folder), New List(Of String), "")
            ' ah adds today's folder, making 34 in all. Pruning to 30 should drop the 4 oldest,
            ' leaving names 5 to 33 plus today's folder, which is expected last in ordinal order.
            job.ah(False)
            job.DeleteBackup(False)
            Dim left = sftp.ListDirectory(folder).Select(Function(f) f.Name).Where(Function(n) Not n.StartsWith(".")).ToList()
            left.Sort(StringComparer.Ordinal)
            Assert.Equal(names.Skip(4).Concat({"Backup" & Stamp}), left)
            Servers.SftpRemove(sftp, sftp.WorkingDirectory & "/cap-prune")
        End Using
    End Sub

    <Fact>
    Public Sub AWrongFtpPasswordFailsTheUploadWithNotLoggedIn()
        ' The wrong password is expected to make the upload fail with NotLoggedIn, before the
        ' target folder is created.
        Dim backup As New Backup(True, Servers.Ftp("/cap/denied", "wrong"), Folders, Path.Combine(TestEnvironment.Root, "bk-denied"), "")
        Dim ex = Assert.Throws(Of WebException)(Sub() backup.ah(True))
        Assert.Equal(FtpStatusCode.NotLoggedIn, CType(ex.Response, FtpWebResponse).StatusCode)
        Assert.False(Directory.Exists(Path.Combine(Servers.FtpRoot, "cap", "denied")))
        ' The zip built before the failed upload remains in DataPath, so it is deleted here.
        File.Delete(Path.Combine(TestEnvironment.DataPath, "Backup" & Stamp & ".zip"))
    End Sub

    ''' <summary>
    ''' A minimal IRestore; the tests set only RestorePath and Password. Password starts as ""
    ''' rather than Nothing.
    ''' </summary>
    Private Class RestoreScreen
        Implements CAP.PresentationModel.Interfaces.Backup.IRestore
        Public Property lstFiles As List(Of String) Implements CAP.PresentationModel.Interfaces.Backup.IRestore.lstFiles
        Public Property RemoteDirectory As String Implements CAP.PresentationModel.Interfaces.Backup.IRestore.RemoteDirectory
        Public Property RestorePath As String Implements CAP.PresentationModel.Interfaces.Backup.IRestore.RestorePath
        Public Property Password As String = "" Implements CAP.PresentationModel.Interfaces.Backup.IRestore.Password
        Public Property OffSite As Boolean Implements CAP.PresentationModel.Interfaces.Backup.IRestore.OffSite
    End Class
End Class

''' <summary>
''' The FTP server (pyftpdlib, user ftptest/ftpsecret, its folder a temp folder) and the SFTP server
''' (a second OpenSSH sshd, user sftptest/sftpsecret) on loopback ports of their own, started for
''' these tests and stopped after them. Needs python3-pyftpdlib, openssh-server, the user sftptest
''' with that password, and root (sshd).
''' </summary>
Public Class BackupServers
    Implements IDisposable

    ''' <summary>
    ''' This folder is deleted and recreated at startup, so each run's FTP server starts empty.
    ''' </summary>
    Public ReadOnly Property FtpRoot As String = Path.Combine(Path.GetTempPath(), "cap-ftp")
    Private ReadOnly SshdFolder As String = Path.Combine(Path.GetTempPath(), "cap-sshd")
    ''' <summary>
    ''' Each server gets its own free loopback port, picked when the fixture is built.
    ''' </summary>
    Private ReadOnly FtpPort As Integer = FreePort()
    Private ReadOnly SftpPort As Integer = FreePort()
    Private ReadOnly Running As New List(Of Process)

    Public Sub New()
        For Each folder In {FtpRoot, SshdFolder}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            Directory.CreateDirectory(folder)
        Next
        ' In pyftpdlib, -w grants the user write access and -d serves FtpRoot as that user's root.
        Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & FtpPort & " -w -d " & FtpRoot & " -u ftptest -P ftpsecret", FtpPort)

        Dim key = Path.Combine(SshdFolder, "host_ed25519")
        ' The host key is made without a passphrase so that sshd can load it unattended.
        Process.Start("ssh-keygen", "-q -t ed25519 -N """" -f " & key).WaitForExit()
        ' The trailing empty string makes the joined text end with a newline after the last
        ' directive.
        File.WriteAllText(Path.Combine(SshdFolder, "sshd_config"), String.Join(vbLf,
            "Port " & SftpPort, "ListenAddress 127.0.0.1", "HostKey " & key, "PidFile " & Path.Combine(SshdFolder, "sshd.pid"),
            "UsePAM no", "PasswordAuthentication yes", "AllowUsers sftptest", "Subsystem sftp internal-sftp", ""))
        ' sshd will not start without its privilege-separation folder.
        Directory.CreateDirectory("/run/sshd")
        Start("/usr/sbin/sshd", "-D -e -f " & Path.Combine(SshdFolder, "sshd_config"), SftpPort)
        ' Removes folders that an earlier run left on the SFTP server, since they live outside the
        ' temp folders cleared above.
        Using client = SftpReader()
            For Each folder In {"cap-unzipped", "cap-prune"}
                If client.Exists(folder) Then SftpRemove(client, client.WorkingDirectory & "/" & folder)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The optional password lets a test log in with a wrong one.
    ''' </summary>
    Public Function Ftp(folder As String, Optional password As String = "ftpsecret") As FTPSettings
        Return New FTPSettings With {.Server = "127.0.0.1", .Port = FtpPort, .UserName = "ftptest", .Password = password, .Directory = folder, .Protocol = "FTP"}
    End Function

    Public Function Sftp(folder As String) As FTPSettings
        Return New FTPSettings With {.Server = "127.0.0.1", .Port = SftpPort, .UserName = "sftptest", .Password = "sftpsecret", .Directory = folder, .Protocol = "SFTP"}
    End Function

    ''' <summary>A client of the test's own, to read back what CAP wrote to the SFTP server.</summary>
    Public Function SftpReader() As Renci.SshNet.SftpClient
        Dim client As New Renci.SshNet.SftpClient("127.0.0.1", SftpPort, "sftptest", "sftpsecret")
        client.Connect()
        Return client
    End Function

    Public Sub SftpRemove(client As Renci.SshNet.SftpClient, folder As String)
        For Each entry In client.ListDirectory(folder)
            ' Skipping "." and ".." keeps the recursion from looping onto the folder itself or its
            ' parent.
            If entry.Name = "." OrElse entry.Name = ".." Then Continue For
            If entry.IsDirectory Then SftpRemove(client, entry.FullName) Else client.DeleteFile(entry.FullName)
        Next
        client.DeleteDirectory(folder)
    End Sub

    Private Sub Start(program As String, arguments As String, port As Integer)
        ' Output is read asynchronously so that the server never blocks on a full pipe.
        Running.Add(Process.Start(New ProcessStartInfo(program, arguments) With {.UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True}))
        Running.Last().BeginErrorReadLine()
        Running.Last().BeginOutputReadLine()
        ' The port is polled up to 100 times, 100 ms apart, which gives each server about ten
        ' seconds to start listening.
        For i = 1 To 100
            Try
                Using New Sockets.TcpClient("127.0.0.1", port)
                End Using
                Return
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException(program & " is not listening on port " & port)
    End Sub

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the OS pick a free port. The listener is then stopped so the server can bind
        ' that port.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each server In Running
            ' Servers that already exited are only waited on, because Kill would fail on them.
            If Not server.HasExited Then server.Kill()
            server.WaitForExit()
        Next
    End Sub
End Class
