' Settings contracts for backup and restore views: IBackup carries files, zip and reports flags, a
' password and onsite or offsite targets, while IRestore carries files, a remote directory, a
' restore path, a password and an offsite flag.
Namespace PresentationModel.Interfaces.Backup
    Public Interface IBackup
        Property lstFiles() As List(Of String)
        Property Zip() As Boolean
        Property Offsite() As Boolean
        Property Onsite() As Boolean
        Property OnSiteDirectory() As String
        Property Password() As String
        Property Reports() As Boolean
    End Interface

    Public Interface IRestore
        Property lstFiles() As List(Of String)
        Property RemoteDirectory() As String
        Property RestorePath() As String
        Property Password() As String
        Property OffSite() As Boolean
    End Interface
End Namespace
