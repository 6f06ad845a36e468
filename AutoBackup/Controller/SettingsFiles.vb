Imports System.IO
Imports System.Globalization

''' <summary>
''' Where the two settings files live: in CAP's DataPath (registry "CAP Settings"\DATABASE\DATAPATH),
''' beside the rest of CAP's data, under the names CAP's Constants give them.
''' AutoScheduler.xml:
'''   &lt;AutoScheduler&gt;&lt;Task Name="AutoBackup"&gt;&lt;StartTime&gt;01:00:00&lt;/StartTime&gt;&lt;EndTime&gt;05:00:00&lt;/EndTime&gt;
'''   &lt;Interval&gt;1.00:00:00&lt;/Interval&gt;&lt;Days&gt;&lt;Monday&gt;true&lt;/Monday&gt;...&lt;/Days&gt;&lt;LastRun&gt;2025-01-31T01:00:05&lt;/LastRun&gt;&lt;/Task&gt;&lt;/AutoScheduler&gt;
''' AutoBackup.xml:
'''   &lt;AutoBackup&gt;&lt;Backup&gt;&lt;Zip/&gt;&lt;Offsite/&gt;&lt;Onsite/&gt;&lt;OnSiteDirectory/&gt;&lt;Password/&gt;&lt;Reports/&gt;&lt;Folders&gt;&lt;Folder/&gt;...&lt;/Folders&gt;&lt;/Backup&gt;
'''   &lt;FTP&gt;&lt;Server/&gt;&lt;UserName/&gt;&lt;Password/&gt;&lt;Port/&gt;&lt;Directory/&gt;&lt;Protocol&gt;FTP or SFTP&lt;/Protocol&gt;&lt;/FTP&gt;&lt;/AutoBackup&gt;
''' Times are TimeSpans ("c" format), flags true/false, passwords plain text.
''' </summary>
Public Module SettingsFiles
    ''' <summary>
    ''' Reads DataPath from DatabaseSettings on every call and adds the file name to it.
    ''' </summary>
    Public Function FilePath(ByVal name As String) As String
        Return Path.Combine(CAP.Configuration.DatabaseSettings.GetDatabaseSetting.DataPath, name)
    End Function

    ''' <summary>
    ''' A missing file gives an empty root with the expected name, so callers find no child elements
    ''' and fall back to defaults or a Message. A malformed file throws from XElement.Load.
    ''' </summary>
    Friend Function Load(ByVal name As String, ByVal rootName As String) As XElement
        If File.Exists(FilePath(name)) Then Return XElement.Load(FilePath(name))
        Return New XElement(rootName)
    End Function

    Friend Function Text(ByVal parent As XElement, ByVal name As String) As String
        ' A missing parent or child gives "". From there Flag returns False and Span throws.
        If parent Is Nothing OrElse parent.Element(name) Is Nothing Then Return ""
        Return parent.Element(name).Value
    End Function

    Friend Function Flag(ByVal parent As XElement, ByVal name As String) As Boolean
        ' Case and surrounding spaces are ignored: " True " becomes "true" and gives True, while
        ' "1" or "yes" give False.
        Return Text(parent, name).Trim().ToLowerInvariant() = "true"
    End Function

    Friend Function Span(ByVal parent As XElement, ByVal name As String) As TimeSpan
        ' Reads the "c" format that SpanText writes; for example "1.00:00:00" is one day and
        ' "01:00:00" is one hour.
        Return TimeSpan.Parse(Text(parent, name), CultureInfo.InvariantCulture)
    End Function

    Friend Function SpanText(ByVal value As TimeSpan) As String
        ' The invariant "c" format writes one day as "1.00:00:00" and one hour as "01:00:00",
        ' which Span parses back unchanged.
        Return value.ToString("c", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Writes the backup and FTP settings to AutoBackup.xml (the Configuration dialog's Save).</summary>
    Public Sub SaveSettings(ByVal backup As CAP.PresentationModel.Interfaces.Backup.IBackup,
                            ByVal ftp As CAP.PresentationModel.Interfaces.Utilities.IFTPSettings)
        ' Each path becomes its own Folder element, which LoadBackupSettings reads back in the
        ' same order.
        Dim folders As New XElement("Folders")
        For Each folder As String In backup.lstFiles
            folders.Add(New XElement("Folder", folder))
        Next
        ' Builds the document from scratch, so anything else in AutoBackup.xml is replaced.
        ' Booleans are written as true/false for Flag, and Port as integer text for the CInt in
        ' LoadFTPSettings.
        Dim root As New XElement("AutoBackup",
            New XElement("Backup",
                New XElement("Zip", backup.Zip), New XElement("Offsite", backup.Offsite), New XElement("Onsite", backup.Onsite),
                New XElement("OnSiteDirectory", backup.OnSiteDirectory), New XElement("Password", backup.Password),
                New XElement("Reports", backup.Reports), folders),
            New XElement("FTP",
                New XElement("Server", ftp.Server), New XElement("UserName", ftp.UserName), New XElement("Password", ftp.Password),
                New XElement("Port", ftp.Port), New XElement("Directory", ftp.Directory), New XElement("Protocol", ftp.Protocol)))
        root.Save(FilePath(CAP.Constants.Constants.AutoBackupFile))
    End Sub
End Module
