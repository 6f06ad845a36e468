Imports CAP.PresentationModel.Interfaces.Utilities

Namespace Utilities.FTP
''' <summary>
''' Plain holder of the connection settings. Nothing is defaulted or checked here: the clients
''' take a Port of 0 or less as the protocol's own (21 for FTP, 22 for SFTP).
''' </summary>
Public Class FTPSettings
    Implements IFTPSettings

    Public Property Server As String Implements IFTPSettings.Server
    Public Property UserName As String Implements IFTPSettings.UserName
    Public Property Password As String Implements IFTPSettings.Password
    Public Property Port As Integer Implements IFTPSettings.Port
    Public Property Directory As String Implements IFTPSettings.Directory
    Public Property Protocol As String Implements IFTPSettings.Protocol

    ''' <summary>
    ''' Write-only in IFTPSettings; readable here so the last message can be shown.
    ''' </summary>
    Public Property Message As String Implements IFTPSettings.Message

End Class
End Namespace
