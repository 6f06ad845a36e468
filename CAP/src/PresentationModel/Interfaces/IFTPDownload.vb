' FTP download settings: host, user name, password, remote file and SSL flag, plus a read-write
' message.
Namespace PresentationModel.Interfaces
Public Interface IFTPDownload
    Property Host As String
    Property UserName As String
    Property Password As String
    Property RemoteFile As String
    Property SSL As Boolean
    Property Message As String
End Interface
End Namespace
