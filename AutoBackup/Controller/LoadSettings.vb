Imports CAP.PresentationModel.Interfaces.Backup
Imports CAP.PresentationModel.Interfaces.Utilities

''' <summary>
''' Fills the IBackup it is given (the caller casts it back to its own class) from the Backup part of
''' AutoBackup.xml. Without the file the object keeps its values.
''' </summary>
Public Class LoadBackupSettings
    Public Sub New(ByRef backup As IBackup)
        Dim part As XElement = SettingsFiles.Load(CAP.Constants.Constants.AutoBackupFile, "AutoBackup").Element("Backup")
        If part Is Nothing Then Return
        backup.Zip = SettingsFiles.Flag(part, "Zip")
        backup.Offsite = SettingsFiles.Flag(part, "Offsite")
        backup.Onsite = SettingsFiles.Flag(part, "Onsite")
        backup.OnSiteDirectory = SettingsFiles.Text(part, "OnSiteDirectory")
        backup.Password = SettingsFiles.Text(part, "Password")
        backup.Reports = SettingsFiles.Flag(part, "Reports")
        backup.lstFiles = New List(Of String)
        If part.Element("Folders") IsNot Nothing Then
            For Each folder As XElement In part.Element("Folders").Elements("Folder")
                backup.lstFiles.Add(folder.Value)
            Next
        End If
    End Sub
End Class

''' <summary>
''' Fills the IFTPSettings it is given from the FTP part of AutoBackup.xml; isFtp tells FTP (True)
''' from SFTP (Protocol "SFTP"). Without the file the object keeps its values and Message says why.
''' </summary>
Public Class LoadFTPSettings
    Public Sub New(ByRef ftp As IFTPSettings, ByRef isFtp As Boolean)
        Dim part As XElement = SettingsFiles.Load(CAP.Constants.Constants.AutoBackupFile, "AutoBackup").Element("FTP")
        If part Is Nothing Then
            ftp.Message = "No FTP settings in " & SettingsFiles.FilePath(CAP.Constants.Constants.AutoBackupFile)
            Return
        End If
        ftp.Server = SettingsFiles.Text(part, "Server")
        ftp.UserName = SettingsFiles.Text(part, "UserName")
        ftp.Password = SettingsFiles.Text(part, "Password")
        ftp.Port = CInt(SettingsFiles.Text(part, "Port"))
        ftp.Directory = SettingsFiles.Text(part, "Directory")
        ftp.Protocol = SettingsFiles.Text(part, "Protocol")
        isFtp = Not String.Equals(ftp.Protocol, "SFTP", StringComparison.OrdinalIgnoreCase)
    End Sub
End Class
