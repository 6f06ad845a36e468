' Restores a backup into RestorePath, either from an FTP server or from local zip files, and can
' then replace the configured SQL Server database with a .bak found inside them. DownLoadFiles
' walks a remote listing and unzips each archive as soon as it arrives. Unzip records the matching
' sqlbackup entries in zipList, which SQLRestore reads later. Only the constructor taking
' FTPSettings creates the FTP client, so FetchFileList and DownLoadFiles need that constructor,
' while RestoreOnsite does not. SQLRestore must run after an Unzip call, and each Unzip call
' replaces zipList, so only the last archive's entries count.
Imports CAP.PresentationModel.Interfaces.Backup
Imports CAP.PresentationModel.Interfaces.Utilities

Imports CAP.Utilities.FTP
Imports CAP.Data
Imports CAP.Configuration
Imports System.Net
Imports System.IO
Imports Ionic.Zip

Namespace Model.Domain
    Public Class Restore

        Private mFTPSettings As FTPSettings
        Private mFTPClient As FTPclient
        Public Property ZipPassword As String
        Public Property RestorePath As String
        ''' <summary>
        ''' Full local paths of extracted entries whose names contain sqlbackup/ plus the database
        ''' name.
        ''' </summary>
        Private Property zipList As List(Of String)
        ' A download that failed, for DownLoadFiles to throw once its downloads are done.
        Private mDownloadError As WebException

        Sub New(pFTPSettings As FTPSettings, piRestore As PresentationModel.Interfaces.Backup.IRestore)
            mFTPSettings = pFTPSettings
            mFTPClient = New FTPclient(mFTPSettings)
            RestorePath = piRestore.RestorePath
            ZipPassword = piRestore.Password
        End Sub

        Sub New(ByVal piRestore As PresentationModel.Interfaces.Backup.IRestore)
            RestorePath = piRestore.RestorePath
            ZipPassword = piRestore.Password
        End Sub

        Public Function FetchFileList(ByVal RemotePath As String) As List(Of String)
            Return mFTPClient.ListDirectory("/" & RemotePath)
        End Function

        ''' <summary>
        ''' Each name is sorted by its text. A name containing ".zip" is downloaded on this thread
        ''' and unzipped at once. Any other name with a dot is downloaded on a worker thread. A name
        ''' with no dot is treated as a remote folder, which is created locally and recursed into.
        ''' Names that resolve outside RestorePath are skipped.
        ''' </summary>
        Public Sub DownLoadFiles(lstFiles As List(Of String))
            Dim lstSubFiles As List(Of String)
            Dim lstThreads As New List(Of System.Threading.Thread)
            For Each sFileName As String In lstFiles
                If Not IsInsideRestorePath(RestorePath & "\" & sFileName) Then Continue For
                If sFileName.Contains(".zip") Then
                    RestoreFile(sFileName)
                    ' A stored error stops the run before unzipping; it may have been recorded by
                    ' an earlier worker thread.
                    If mDownloadError IsNot Nothing Then Throw mDownloadError
                    Unzip(RestorePath & "\" & sFileName)
                Else
                    If sFileName.Contains(".") Then
                        Dim newThread As New System.Threading.Thread(AddressOf RestoreFile)
                        ' Threads run in batches: once 11 are pending, all of them are joined
                        ' before the 12th starts.
                        If lstThreads.Count > 10 Then
                            For Each thrd In lstThreads
                                thrd.Join()
                            Next
                            lstThreads.Clear()
                        End If
                        newThread.Start(sFileName)
                        lstThreads.Add(newThread)

                    Else
                        ' The recursive call keeps its own thread list, so its downloads are
                        ' joined and checked before this loop moves on.
                        lstSubFiles = FetchFileList(sFileName)
                        System.IO.Directory.CreateDirectory(RestorePath & "\" & sFileName)
                        DownLoadFiles(lstSubFiles)
                    End If
                End If
            Next
            ' Waits for the last batch, so no download is still running when the method returns or
            ' throws.
            For Each thrd In lstThreads
                thrd.Join()
            Next
            If mDownloadError IsNot Nothing Then Throw mDownloadError
        End Sub

        ''' <summary>
        ''' GetFullPath resolves ".." segments. With RestorePath C:\r, the name "..\x.dll" becomes
        ''' C:\x.dll, which does not start with "C:\r\" and is rejected. The trailing separator
        ''' keeps C:\r2 from passing as inside C:\r.
        ''' </summary>
        Private Function IsInsideRestorePath(ByVal psPath As String) As Boolean
            Dim sBase As String = Path.GetFullPath(RestorePath & "\")
            Dim sFull As String = Path.GetFullPath(psPath)
            Return sFull.StartsWith(sBase, StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Runs either directly or as a thread start with the name as its argument. A WebException
        ''' is stored rather than thrown, so DownLoadFiles can raise it on its own thread.
        ''' </summary>
        Private Sub RestoreFile(psFileName As String)
            Try
                mFTPClient.Download(psFileName, RestorePath & "\" & psFileName, True)

            Catch exWebExcept As WebException
                mDownloadError = exWebExcept
            End Try
        End Sub

        ''' <summary>
        ''' Extracts every entry into RestorePath, overwriting existing files, and rebuilds zipList
        ''' from scratch.
        ''' </summary>
        Private Function Unzip(ByVal ZipName As String, Optional ByVal Password As String = "") As UnzipResponse
            zipList = New List(Of String)
            Dim thisZip As New ZipFile(ZipName)
            thisZip.Password = ZipPassword
            ' An entry that fails to read or extract is logged to unziperror.log in RestorePath,
            ' and extraction continues with the next entry.
            For Each entry As ZipEntry In thisZip.Entries
                Try
                    If Not IsInsideRestorePath(RestorePath & "\" & entry.FileName) Then Continue For
                    entry.Extract(RestorePath, ExtractExistingFileAction.OverwriteSilently)
                    ' With the separator SQLRestore finds the .bak inside RestorePath.
                    If entry.FileName.Contains("sqlbackup/" & DatabaseSettings.GetDatabaseSetting.DBName) Then zipList.Add(RestorePath & "\" & entry.FileName)
                Catch ex As Ionic.Zip.BadReadException
                    Dim w As StreamWriter = File.AppendText(RestorePath & "\unziperror.log")
                    If Not IO.File.Exists(RestorePath & "\unziperror.log") Then IO.File.Create(RestorePath & "\unziperror.log")
                    w.WriteLine("Bad Read Extracting: " & entry.FileName)
                    w.Close()

                Catch ex As Ionic.Zip.ZipException
                    If Not IO.File.Exists(RestorePath & "\unziperror.log") Then IO.File.Create(RestorePath & "\unziperror.log").Close()
                    Dim w As StreamWriter = File.AppendText(RestorePath & "\unziperror.log")
                    w.WriteLine("Error Extracting: " & entry.FileName & " " & ex.Message)
                    w.Close()
                End Try
            Next
            ' Success is returned even when some entries failed and were only logged.
            Return UnzipResponse.Success
        End Function

        ''' <summary>
        ''' Unzips archives already on disk, with no FTP involved.
        ''' </summary>
        Public Sub RestoreOnsite(list As List(Of String))
            For Each zip In list
                Unzip(zip)
            Next
        End Sub

        ''' <summary>
        ''' Takes a safety backup of the current database, drops it, and restores it from the .bak
        ''' picked out of zipList.
        ''' </summary>
        Public Sub SQLRestore()
            Dim backupfile = ""
            ' When several entries match, the last one in zipList is used.
            For Each zipentry In zipList
                If zipentry.Contains("sqlbackup") Then
                    If zipentry.Contains(DatabaseSettings.GetDatabaseSetting.DBName) Then backupfile = zipentry
                End If
            Next
            ' Zip entry names use forward slashes; converting them gives a Windows path for
            ' File.Move.
            backupfile = backupfile.Replace("/", "\")
            ' "\backup" is the root of the program's drive (C: as installed), /backup off Windows: Mono maps backslashes
            ' but not drive letters.
            If Not IO.Directory.Exists("\backup") Then IO.Directory.CreateDirectory("\backup")
            If IO.File.Exists("\backup\rest.bak") Then IO.File.Delete("\backup\rest.bak")
            ' Moving rather than copying takes the .bak out of RestorePath.
            IO.File.Move(backupfile, "\backup\rest.bak")
            If IO.File.Exists("\backup\rest.bak") Then
                ' The current database is backed up before it is dropped.
                BackupSQL()
                Dim cSrvConn As New Microsoft.SqlServer.Management.Common.ServerConnection(Configuration.DatabaseSettings.GetDatabaseSetting.Server, Configuration.DatabaseSettings.GetDatabaseSetting.UserName, Configuration.DatabaseSettings.GetDatabaseSetting.Password)
                Dim server As New Microsoft.SqlServer.Management.Smo.Server(cSrvConn)
                Dim rst As New Microsoft.SqlServer.Management.Smo.Restore
                ' Open sessions are killed first, so Drop does not fail on a database that is in
                ' use.
                server.KillAllProcesses(DatabaseSettings.GetDatabaseSetting.DBName)
                server.Databases(DatabaseSettings.GetDatabaseSetting.DBName).Drop()
                rst.Devices.AddDevice("\backup\rest.bak", Microsoft.SqlServer.Management.Smo.DeviceType.File)
                rst.Database = DatabaseSettings.GetDatabaseSetting.DBName
                ' With NoRecovery False, the restored database is left online after SqlRestore.
                rst.NoRecovery = False
                rst.SqlRestore(server)
                server.ConnectionContext.Disconnect()
                IO.File.Delete("\backup\rest.bak")
            End If
        End Sub

        ''' <summary>
        ''' Writes a full database backup into \backup, named after the database and the current
        ''' date.
        ''' </summary>
        Private Sub BackupSQL()
            Dim olecon = DBMgr.getDBConnection.DBConnection
            Dim bkp As New Microsoft.SqlServer.Management.Smo.Backup
            Dim cSrvConn As New Microsoft.SqlServer.Management.Common.ServerConnection(Configuration.DatabaseSettings.GetDatabaseSetting.Server _
                        , Configuration.DatabaseSettings.GetDatabaseSetting.UserName, Configuration.DatabaseSettings.GetDatabaseSetting.Password)
            Dim server As New Microsoft.SqlServer.Management.Smo.Server(cSrvConn)
            Dim backuppath = "\backup" ' see SQLRestore
            bkp.Action = Microsoft.SqlServer.Management.Smo.BackupActionType.Database
            bkp.Database = DatabaseSettings.GetDatabaseSetting.DBName
            If Not IO.Directory.Exists(backuppath) Then IO.Directory.CreateDirectory(backuppath)
            ' The name is the database name followed by eight yyyyMMdd digits, so repeated runs on
            ' one day target the same file.
            Dim sbkpFile As String = backuppath & "\" & Configuration.DatabaseSettings.GetDatabaseSetting.DBName & Now.ToString("yyyyMMdd") & ".bak"
            Dim bkpDevice As New Microsoft.SqlServer.Management.Smo.BackupDeviceItem(sbkpFile, Microsoft.SqlServer.Management.Smo.DeviceType.File)
            bkp.Devices.Add(bkpDevice)
            bkp.SqlBackup(server)
            server.ConnectionContext.Disconnect()
        End Sub

    End Class
End Namespace
