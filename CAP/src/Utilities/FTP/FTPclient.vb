Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports CAP.PresentationModel.Interfaces.Utilities

Namespace Utilities.FTP
''' <summary>
''' FTP over FtpWebRequest, one request and one control connection per call (passive, binary).
''' Server, Port, UserName and Password are read from the settings at each call; Directory is not
''' used here, the callers build their paths from it. Every remote path is taken from the login
''' folder: a leading "/" is optional and empty segments are dropped, so "/pos//bak/" is "pos/bak".
''' Server failures surface as WebException.
''' </summary>
Public Class FTPclient

    Private mFTPSettings As IFTPSettings

    ' ls -l form: type and permissions first, the date just before the name.
    Private Shared ReadOnly UnixLine As New Regex("^(?<type>[-dlbcps])\S{9,}\s+.*?\s(?<date>[A-Za-z]{3}\s+\d{1,2}\s+(\d{1,2}:\d{2}|\d{4}))\s(?<name>.+)$")
    ' MS-DOS form: "01-15-24  10:30AM  <DIR>  name" or a size in place of <DIR>.
    Private Shared ReadOnly DosLine As New Regex("^(?<date>\d{1,2}-\d{1,2}-\d{2,4})\s+(?<time>\d{1,2}:\d{2}\s*([AaPp][Mm])?)\s+(?<size><DIR>|\d+)\s+(?<name>.+)$")

    Public Sub New(ByVal pIFTPSettings As IFTPSettings)
        mFTPSettings = pIFTPSettings
    End Sub

    ''' <summary>
    ''' Creates one folder; its parent must exist. Returns False when the folder is already there
    ''' (the server refused MKD and the parent's listing holds the name); any other refusal is
    ''' thrown.
    ''' </summary>
    Public Function FtpCreateDirectory(ByVal psDirectory As String) As Boolean
        Try
            Call Execute(psDirectory, WebRequestMethods.Ftp.MakeDirectory)
            Return True
        Catch ex As WebException
            Dim sName As String = LastSegment(psDirectory)
            Dim lstEntries As New List(Of String)
            Try
                lstEntries = ListDirectory(ParentOf(psDirectory))
            Catch exList As WebException
                ' The MKD refusal below says more than a failed listing of the parent.
            End Try
            For Each sEntry As String In lstEntries
                If String.Equals(LastSegment(sEntry), sName, StringComparison.OrdinalIgnoreCase) Then Return False
            Next
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Stores the local file under psRemoteFile (a full remote file path), replacing a file of that
    ''' name. A missing local file throws before the server is contacted.
    ''' </summary>
    Public Sub Upload(ByVal psLocalFile As String, ByVal psRemoteFile As String)
        Using source As FileStream = File.OpenRead(psLocalFile)
            Dim request As FtpWebRequest = GetRequest(psRemoteFile, WebRequestMethods.Ftp.UploadFile)
            request.ContentLength = source.Length
            Using target As Stream = request.GetRequestStream()
                source.CopyTo(target)
            End Using
            Using response As WebResponse = request.GetResponse()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The LIST lines of a folder in the server's order, in the ls -l form: the name is the last
    ''' field and a folder's line starts with "d". MS-DOS style lines are rewritten to that form;
    ''' "total" lines, the "." and ".." entries and lines of no known form are left out.
    ''' </summary>
    Public Function FtpListStringDirectory(ByVal psDirectory As String) As List(Of String)
        Dim lstLines As New List(Of String)
        For Each sLine As String In ReadLines(psDirectory, WebRequestMethods.Ftp.ListDirectoryDetails)
            Dim sName As String = ""
            Dim bFolder As Boolean
            If Not ParseLine(sLine, sName, bFolder) OrElse sName = "." OrElse sName = ".." Then Continue For

            Dim dos As Match = DosLine.Match(sLine)
            If dos.Success Then
                sLine = If(bFolder, "d", "-") & "--------- 1 ftp ftp " & If(bFolder, "0", dos.Groups("size").Value) & " " &
                        dos.Groups("date").Value & " " & dos.Groups("time").Value.Replace(" ", "") & " " & sName
            End If
            lstLines.Add(sLine)
        Next
        Return lstLines
    End Function

    ''' <summary>
    ''' Removes a folder with everything in it: each entry in listing order (a subfolder in the
    ''' same way), then the folder itself. The login folder itself is refused.
    ''' </summary>
    Public Sub FtpDeleteDirectory(ByVal psDirectory As String)
        Dim sBase As String = Normalize(psDirectory)
        If sBase.Length = 0 Then Throw New ArgumentException("The login folder cannot be removed.", "psDirectory")
        For Each sLine As String In ReadLines(sBase, WebRequestMethods.Ftp.ListDirectoryDetails)
            Dim sName As String = ""
            Dim bFolder As Boolean
            If Not ParseLine(sLine, sName, bFolder) OrElse sName = "." OrElse sName = ".." Then Continue For
            If bFolder Then
                FtpDeleteDirectory(sBase & "/" & sName)
            Else
                FtpDelete(sBase & "/" & sName)
            End If
        Next
        Call Execute(sBase, WebRequestMethods.Ftp.RemoveDirectory)
    End Sub

    Public Sub FtpDelete(ByVal psFile As String)
        Call Execute(psFile, WebRequestMethods.Ftp.DeleteFile)
    End Sub

    ''' <summary>
    ''' The names in a folder (NLST), each returned as a path from the login folder without the
    ''' leading "/": listing "/pos/bak" gives "pos/bak/Backup20240101.zip". An entry can so be
    ''' passed back to Download, or listed in turn. An empty folder gives an empty list, also from
    ''' servers that answer 450 to NLST there.
    ''' </summary>
    Public Function ListDirectory(ByVal psDirectory As String) As List(Of String)
        Dim sBase As String = Normalize(psDirectory)
        Dim lstNames As New List(Of String)
        Try
            For Each sLine As String In ReadLines(sBase, WebRequestMethods.Ftp.ListDirectory)
                Dim sName As String = LastSegment(sLine)
                If sName.Length = 0 OrElse sName = "." OrElse sName = ".." Then Continue For
                lstNames.Add(If(sBase.Length = 0, sName, sBase & "/" & sName))
            Next
        Catch ex As WebException
            Dim response As FtpWebResponse = TryCast(ex.Response, FtpWebResponse)
            If response Is Nothing OrElse response.StatusCode <> FtpStatusCode.ActionNotTakenFileUnavailableOrBusy Then Throw
        End Try
        Return lstNames
    End Function

    ''' <summary>
    ''' Fetches psRemoteFile into psLocalFile, creating the local folder when needed. With
    ''' pbPermitOverwrite False an existing local file throws IOException. The local file is
    ''' created only once the server has accepted the transfer, and removed again if it breaks off.
    ''' </summary>
    Public Sub Download(ByVal psRemoteFile As String, ByVal psLocalFile As String, ByVal pbPermitOverwrite As Boolean)
        If Not pbPermitOverwrite AndAlso File.Exists(psLocalFile) Then
            Throw New IOException("The local file already exists: " & psLocalFile)
        End If

        Dim request As FtpWebRequest = GetRequest(psRemoteFile, WebRequestMethods.Ftp.DownloadFile)
        Using response As WebResponse = request.GetResponse()
            Using source As Stream = response.GetResponseStream()
                Dim sFolder As String = Path.GetDirectoryName(Path.GetFullPath(psLocalFile))
                If Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
                Try
                    Using target As New FileStream(psLocalFile, FileMode.Create, FileAccess.Write)
                        source.CopyTo(target)
                    End Using
                Catch
                    File.Delete(psLocalFile)
                    Throw
                End Try
            End Using
        End Using
    End Sub

    Private Function GetRequest(ByVal psPath As String, ByVal psMethod As String) As FtpWebRequest
        Dim sHost As String = Trim(mFTPSettings.Server)
        ' A scheme or a trailing path in the Server setting is dropped: "ftp://host/" is "host".
        If sHost.Contains("://") Then sHost = sHost.Substring(sHost.IndexOf("://") + 3)
        If sHost.Contains("/") Then sHost = sHost.Substring(0, sHost.IndexOf("/"))
        Dim iPort As Integer = If(mFTPSettings.Port > 0, mFTPSettings.Port, 21)

        Dim sUri As String = "ftp://" & sHost & ":" & iPort & "/"
        For Each sSegment As String In Normalize(psPath).Split("/"c)
            If sSegment.Length > 0 Then sUri = sUri & Uri.EscapeDataString(sSegment) & "/"
        Next
        ' A file or folder is named without the closing "/"; only the login folder keeps it.
        If Normalize(psPath).Length > 0 Then sUri = sUri.Substring(0, sUri.Length - 1)

        Dim request As FtpWebRequest = CType(WebRequest.Create(sUri), FtpWebRequest)
        request.Method = psMethod
        request.Credentials = New NetworkCredential(mFTPSettings.UserName, mFTPSettings.Password)
        request.UseBinary = True
        request.UsePassive = True
        request.KeepAlive = False
        ' FTP does not go through an HTTP proxy, whatever the system's proxy setting.
        request.Proxy = Nothing
        Return request
    End Function

    Private Sub Execute(ByVal psPath As String, ByVal psMethod As String)
        Using response As WebResponse = GetRequest(psPath, psMethod).GetResponse()
        End Using
    End Sub

    Private Function ReadLines(ByVal psPath As String, ByVal psMethod As String) As List(Of String)
        Dim lstLines As New List(Of String)
        Using response As WebResponse = GetRequest(psPath, psMethod).GetResponse()
            Using reader As New StreamReader(response.GetResponseStream())
                Dim sLine As String = reader.ReadLine()
                While sLine IsNot Nothing
                    If sLine.Trim().Length > 0 Then lstLines.Add(sLine)
                    sLine = reader.ReadLine()
                End While
            End Using
        End Using
        Return lstLines
    End Function

    ''' <summary>
    ''' Reads a LIST line of either form. A link's " -> target" is cut from its name.
    ''' </summary>
    Private Function ParseLine(ByVal psLine As String, ByRef psName As String, ByRef pbFolder As Boolean) As Boolean
        Dim unix As Match = UnixLine.Match(psLine)
        If unix.Success Then
            psName = unix.Groups("name").Value
            pbFolder = unix.Groups("type").Value = "d"
            If unix.Groups("type").Value = "l" AndAlso psName.Contains(" -> ") Then
                psName = psName.Substring(0, psName.IndexOf(" -> "))
            End If
            Return True
        End If

        Dim dos As Match = DosLine.Match(psLine)
        If dos.Success Then
            psName = dos.Groups("name").Value
            pbFolder = dos.Groups("size").Value = "<DIR>"
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The path without empty segments and without a leading or closing "/".
    ''' </summary>
    Private Shared Function Normalize(ByVal psPath As String) As String
        If psPath Is Nothing Then Return ""
        Return String.Join("/", psPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Private Shared Function LastSegment(ByVal psPath As String) As String
        Dim sPath As String = Normalize(psPath)
        Return sPath.Substring(sPath.LastIndexOf("/"c) + 1)
    End Function

    Private Shared Function ParentOf(ByVal psPath As String) As String
        Dim sPath As String = Normalize(psPath)
        If sPath.LastIndexOf("/"c) < 0 Then Return ""
        Return sPath.Substring(0, sPath.LastIndexOf("/"c))
    End Function

End Class
End Namespace
