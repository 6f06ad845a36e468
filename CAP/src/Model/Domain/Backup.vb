Imports System.IO
Imports System.Data.SqlClient
Imports Ionic.Zip

Namespace Model.Domain
Public Class Backup

    ''' <summary>
    ''' Stays Nothing with the local-only constructor, in which case ah never uploads.
    ''' </summary>
    Private mFTPSettings As PresentationModel.Interfaces.Utilities.IFTPSettings
    ''' <summary>
    ''' When True, ah replaces the list with a single archive; when False, files are sent one by one
    ''' into dated folders.
    ''' </summary>
    Private mZip As Boolean
    Private mBackupList As List(Of String)
    ''' <summary>
    ''' Stays Nothing with the FTP-only constructor; Trim of Nothing gives "", so ah then copies
    ''' nothing locally.
    ''' </summary>
    Private mLocalDirectory As String
    Private mFailedList As List(Of String)
    Private mZipPassword As String

    Public Sub New(ByVal Zip As Boolean, ByVal pIFTPSettings As PresentationModel.Interfaces.Utilities.IFTPSettings, _
                   ByVal backupList As List(Of String), ByVal sLocalDirectory As String,
                   ByVal password As String)

        mFTPSettings = pIFTPSettings
        mZip = Zip
        mBackupList = New List(Of String)
        ' The database backup runs during construction, so creating an instance already writes a
        ' .bak file even if ah is never called.
        Dim zipFile As String = Me.SQLBackup()

        ' Without zipping, files go into a dated subfolder: "D:\Bk" becomes "D:\Bk\Backup"
        ' followed by today's yyyyMMdd stamp. A zip already carries the date in its own name.
        If Zip Then
            Me.mLocalDirectory = sLocalDirectory
        Else
            Me.mLocalDirectory = sLocalDirectory & "\Backup" & Now.ToString("yyyyMMdd")
        End If

        mBackupList.Add(zipFile)
        ' The .bak survives BuildFileList's filter, which drops only .ldf, .mdf, .sdf and .zip
        ' endings.
        BuildFileList(backupList)
        mZipPassword = password
    End Sub

    ''' <summary>
    ''' FTP-only variant: mLocalDirectory is never set, so ah uploads but makes no local copy.
    ''' </summary>
    Public Sub New(ByVal Zip As Boolean, ByVal pIFTPSettings As PresentationModel.Interfaces.Utilities.IFTPSettings,
    ByVal backupList As List(Of String),
   ByVal password As String)
        Me.mFTPSettings = pIFTPSettings
        mZip = Zip
        mBackupList = New List(Of String)
        Dim zipFile As String = Me.SQLBackup()
        mBackupList.Add(zipFile)
        BuildFileList(backupList)
        mZipPassword = password
    End Sub

    Public Sub New(ByVal Zip As Boolean, ByVal sLocalDirectory As String, ByVal backupList As List(Of String),
                   ByVal password As String)
        mZip = Zip
        mBackupList = New List(Of String)
        mZipPassword = password
        If Zip Then
            Me.mLocalDirectory = sLocalDirectory
        Else
            Me.mLocalDirectory = sLocalDirectory & "\Backup" & Now.ToString("yyyyMMdd")
        End If

        Dim zipFile As String = Me.SQLBackup()
        mBackupList.Add(zipFile)
        BuildFileList(backupList)

    End Sub
    ''' <summary>
    ''' Builds the remote path one segment at a time and skips empty segments, so "a//b/" yields
    ''' "/a" and then "/a/b". Over FTP each level is created before the files are uploaded to it.
    ''' Over SFTP only the final path, with a trailing slash, is passed for each file.
    ''' </summary>
    Public Sub FTPUpload(ByVal isFtp As Boolean)
        Dim ftpUploader As New Utilities.FTP.FTPclient(mFTPSettings)
        Dim sFTPUploader As New Utilities.SFTP.SFTPclient(mFTPSettings)
        Dim ftpList As String() = Split(mFTPSettings.Directory, "/")
        Dim dir As String = ""

        If isFtp Then
            For Each lDirectory As String In ftpList
                If Len(lDirectory) > 0 Then
                    dir = dir & "/" & lDirectory
                    Call ftpUploader.FtpCreateDirectory(dir)
                End If
            Next

            For Each s As String In mBackupList
                ' The name is what follows the last "\" or "/" (off Windows a folder's files are listed with "/").
                Dim filename As String = s.Substring(s.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
                ftpUploader.Upload(s, dir & "/" & filename)
            Next
        Else
            For Each lDirectory As String In ftpList
                If Len(lDirectory) > 0 Then
                    dir = dir & "/" & lDirectory
                End If
            Next

            For Each s As String In mBackupList
                Dim filename As String = s.Substring(s.LastIndexOf("\") + 1)
                sFTPUploader.Upload(s, dir & "/")
            Next
        End If

    End Sub
    ''' <summary>
    ''' With mZip the archive is built first, and mBackupList is swapped for its single path, so the
    ''' upload and the local copy both send just that file. The archive is deleted only after both
    ''' are done.
    ''' </summary>
    Public Sub ah(ByVal isFtp As Boolean, Optional Password As String = "")
        Dim ZipName As String
        If mZip Then
            ZipName = "Backup" & Now.ToString("yyyyMMdd") & ".zip"
            Call zip(ZipName, Password)
            mBackupList.Clear()
            mBackupList.Add(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & ZipName)
        End If

        If mFTPSettings IsNot Nothing Then
            Call Me.FTPUpload(isFtp)
        End If

        If Trim(Me.mLocalDirectory).Length > 0 Then
            For Each s In mBackupList
                CopyFile(s)
            Next
        End If
        If mZip Then File.Delete(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\Backup" & Now.ToString("yyyyMMdd") & ".zip")
    End Sub

    ''' <summary>
    ''' Prunes each remote directory level, from the root down, to its last 30 listed entries, and
    ''' removes the same-named item under DataPath as well.
    ''' </summary>
    Public Sub DeleteBackup(ByVal isFtp As Boolean)
        Dim ftpUploader As New Utilities.FTP.FTPclient(mFTPSettings)
        Dim sFTPUploader As New Utilities.SFTP.SFTPclient(mFTPSettings)
        Dim ftpList As String() = Split(mFTPSettings.Directory, "/")
        Dim dir As String = ""

        If isFtp Then
            For Each lDirectory As String In ftpList
                If Len(lDirectory) > 0 Then
                    dir = dir & "/" & lDirectory

                    Dim nameList As New List(Of String)
                    nameList = ftpUploader.FtpListStringDirectory(dir)

                    ' Entries are taken from the start of the listing while more than 30 remain
                    ' after them. With 35 entries, i = 0 to 4 gives 5 down to 1 and is deleted; at
                    ' i = 5 the result is 0, the loop exits, and the last 30 are kept.
                    For i As Integer = 0 To nameList.Count - 1
                        If nameList.Count - 30 - i > 0 Then
                            ' A listing line is split on spaces: its last token is used as the
                            ' name, and a leading "d" in its first token marks a directory.
                            Dim dirFile As String() = nameList(i).Split(" "c)
                            Dim dirFileName As String = dirFile(dirFile.Length - 1)
                            Dim dirFileStr As String = dirFile(0)
                            Dim localPath As String = Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & dirFileName
                            If dirFileStr(0) = "d"c Then
                                ftpUploader.FtpDeleteDirectory(dir & "/" & dirFileName)
                                If Directory.Exists(localPath) Then
                                    Directory.Delete(localPath, True)
                                End If
                            Else
                                ftpUploader.FtpDelete(dir & "/" & dirFileName)
                                If File.Exists(localPath) Then
                                    File.Delete(localPath)
                                End If
                            End If
                        Else
                            Exit For
                        End If
                    Next
                End If
            Next

        Else
            ' As for FTP, each level of the path from the root is pruned.
            For Each lDirectory As String In ftpList
                If Len(lDirectory) > 0 Then
                    dir = dir & "/" & lDirectory
                    sFTPUploader.SFTPDelete(dir)
                End If
            Next

        End If

    End Sub

    ''' <summary>
    ''' The ZipFile object only carries ZipName; the Save path decides where the archive lands,
    ''' which is DataPath\ZipName, the path ah later uploads and deletes.
    ''' </summary>
    Public Sub zip(ByVal ZipName As String, Optional ByVal Password As String = "")
        Using deviceZip As New Ionic.Zip.ZipFile(ZipName)
            deviceZip.UseZip64WhenSaving = CType(-1, Zip64Option)
            ' An empty password would still encrypt, so only a given one is set.
            If Password <> "" Then deviceZip.Password = Password

            For Each s In mBackupList
                ' Database and archive files, and names containing Convert9 or Convert11, are left
                ' out; the .bak from SQLBackup passes this test and is archived.
                If Not (s.Contains(".zip") Or s.Contains(".sdf") Or s.Contains(".ldf") Or s.Contains(".mdf") Or s.Contains("Convert9") Or s.Contains("Convert11")) Then
                    deviceZip.AddFile(s)
                End If
            Next

            deviceZip.Save(Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\" & ZipName)
        End Using
    End Sub

    ''' <summary>
    ''' Creates mLocalDirectory if needed and overwrites any same-named file there. A missing source
    ''' is skipped silently, and other errors go to a message box instead of being thrown, so ah
    ''' moves on to the next file.
    ''' </summary>
    Public Sub CopyFile(ByVal s As String)
        Try
            ' As in FTPUpload: the name is what follows the last "\" or "/".
            Dim filename As String = s.Substring(s.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)

            If Not Directory.Exists(Me.mLocalDirectory) Then
                Directory.CreateDirectory(Me.mLocalDirectory)
            End If

            If File.Exists(s) Then
                File.Copy(s, Me.mLocalDirectory & "\" & filename, True)

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' When not zipping, "Backup" and today's stamp are appended to the shared FTP Directory with
    ''' no separator added. Each backupList entry is a folder whose top-level files are added. A
    ''' folder whose path contains an excluded marker is skipped whole.
    ''' </summary>
    Private Sub BuildFileList(ByVal backupList As List(Of String))
        If mZip = False Then
            If mFTPSettings IsNot Nothing Then
                mFTPSettings.Directory = mFTPSettings.Directory & "Backup" & Now.ToString("yyyyMMdd")
            End If
        End If

        For Each s As String In backupList
            If Trim(s).Length > 0 Then
                If Not (s.Contains(".zip") Or s.Contains(".sdf") Or s.Contains(".ldf") Or s.Contains(".mdf") Or s.Contains("Convert9") Or s.Contains("Convert11")) Then
                    mBackupList.AddRange(Directory.GetFiles(s, "*.*", SearchOption.TopDirectoryOnly))
                End If
            End If
        Next

        ' A second pass drops files by extension, including entries added before this call, so
        ' only the .bak and other files remain.
        Dim tempList As New List(Of String)

        For Each s In mBackupList
            If s.EndsWith(".ldf") Or s.EndsWith(".mdf") Or s.EndsWith(".sdf") Or s.EndsWith(".zip") Then

            Else
                tempList.Add(s)
            End If
        Next

        mBackupList = tempList

    End Sub

    ''' <summary>
    ''' COPY_ONLY leaves SQL Server's normal backup sequence untouched, and INIT overwrites earlier
    ''' sets in the file, so a second run on the same day replaces that day's .bak. For Server
    ''' "HOST\INSTANCE" the file is "\\HOST\c\sqlbackup\" plus DBName, the stamp and ".bak". Errors
    ''' go to message boxes; the path is returned anyway, or "" if it was never built.
    ''' </summary>
    Private Function SQLBackup() As String
        Dim sqlLocalBackupFileBackup As String = ""
        Dim localSqlBackupPath As String = ""

        Try
            Dim localServer As String = Configuration.DatabaseSettings.GetDatabaseSetting.Server
            Dim sqlServer As String() = localServer.Split("\"c)
            localSqlBackupPath = "\\" & sqlServer(0) & "\c\sqlbackup"

            If Not Directory.Exists(localSqlBackupPath) Then
                Directory.CreateDirectory(localSqlBackupPath)
            End If

            sqlLocalBackupFileBackup = localSqlBackupPath & "\" & Configuration.DatabaseSettings.GetDatabaseSetting.DBName & Now.ToString("yyyyMMdd") & ".bak"

            Dim connString As String = "Data Source=" & Configuration.DatabaseSettings.GetDatabaseSetting.Server & _
                                       ";User ID=" & Configuration.DatabaseSettings.GetDatabaseSetting.UserName & _
                                       ";Password=" & Configuration.DatabaseSettings.GetDatabaseSetting.Password & _
                                       ";MultipleActiveResultSets=False"

            Dim backupConn As New SqlConnection(connString)
            Dim backupCmd As New SqlCommand
            With backupCmd
                .CommandType = CommandType.Text
                .CommandText = "BACKUP DATABASE @DBName TO DISK = @BackupFile WITH COPY_ONLY, INIT;"
                .Parameters.AddWithValue("@DBName", Configuration.DatabaseSettings.GetDatabaseSetting.DBName)
                .Parameters.AddWithValue("@BackupFile", sqlLocalBackupFileBackup)
                .Connection = backupConn

            End With

            Using (backupConn)
                backupConn.Open()
                Using (backupCmd)
                    backupCmd.ExecuteNonQuery()
                End Using
            End Using

        Catch ex As Exception
            MsgBox(localSqlBackupPath)
            MsgBox(ex.ToString)
        End Try

        Return sqlLocalBackupFileBackup

    End Function
End Class
End Namespace
