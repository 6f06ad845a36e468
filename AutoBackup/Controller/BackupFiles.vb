Imports CAP.Model.Domain
Imports CAP.PresentationModel.Interfaces.Backup
Imports CAP.PresentationModel.Interfaces.Utilities

''' <summary>
''' Runs one backup with CAP's Backup: offsite (upload by FTP, or SFTP when isFtp is False) and/or
''' onsite (copy to OnSiteDirectory), then prunes the old offsite backups.
''' </summary>
Public Class BackupFiles
    Public Sub New(ByVal backup As IBackup, ByVal ftp As IFTPSettings, ByVal isFtp As Boolean)
        Dim job As Backup
        If backup.Offsite AndAlso backup.Onsite Then
            job = New Backup(backup.Zip, ftp, backup.lstFiles, backup.OnSiteDirectory, backup.Password)
        ElseIf backup.Offsite Then
            job = New Backup(backup.Zip, ftp, backup.lstFiles, backup.Password)
        ElseIf backup.Onsite Then
            job = New Backup(backup.Zip, backup.OnSiteDirectory, backup.lstFiles, backup.Password)
        Else
            Return
        End If
        job.ah(isFtp, backup.Password)
        If backup.Offsite Then job.DeleteBackup(isFtp)
    End Sub
End Class
