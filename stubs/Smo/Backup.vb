' Stand-in for SMO (SQL Server Management Objects), on SQLite through Mono.Data.Sqlite: off Windows there is no
' SQL Server, so CAP's database is a SQLite file (../OleDb/StandInDatabase.vb). A backup is a copy of that file
' written to the device's path; a restore puts such a copy back as the database. A .bak holds one backup: a
' backup to an existing file replaces it (SQL Server would append another backup set).
Imports Microsoft.SqlServer.Management.Common
Imports SqlServerStandIn

Namespace Microsoft.SqlServer.Management.Smo

    Public Enum DeviceType
        File = 2
    End Enum

    Public Enum BackupActionType
        Database = 0
    End Enum

    Public NotInheritable Class BackupDeviceItem

        Public Sub New(name As String, deviceType As DeviceType)
            Me.Name = name
            Me.DeviceType = deviceType
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property DeviceType As DeviceType

    End Class

    Public NotInheritable Class BackupDeviceList
        Inherits List(Of BackupDeviceItem)

        Public Sub AddDevice(name As String, deviceType As DeviceType)
            Add(New BackupDeviceItem(name, deviceType))
        End Sub

        ' The one file device the stand-in can read or write.
        Friend Function File(operation As String) As String
            If Count <> 1 OrElse Me(0).DeviceType <> DeviceType.File Then
                Throw New InvalidOperationException(operation & " needs exactly one file device.")
            End If
            Return Me(0).Name
        End Function

    End Class

    Public NotInheritable Class Backup

        Public Property Action As BackupActionType = BackupActionType.Database
        Public Property Database As String
        Public ReadOnly Property Devices As New BackupDeviceList()

        Public Sub SqlBackup(srv As Server)
            Try
                Dim file As String = srv.DatabaseFile(Database)
                If Not IO.File.Exists(file) Then Throw New InvalidOperationException("Database '" & Database & "' does not exist.")
                StandInDatabase.BackUp(file, Devices.File("Backup"))
            Catch ex As Exception When Not TypeOf ex Is ConnectionFailureException
                Throw New FailedOperationException("Backup failed for Server '" & srv.Name & "'.", ex)
            End Try
        End Sub

    End Class

    Public NotInheritable Class Restore

        Public Property Database As String
        Public Property NoRecovery As Boolean
        Public ReadOnly Property Devices As New BackupDeviceList()

        ''' <summary>Makes the database hold what the device's .bak holds, creating its file if needed.</summary>
        Public Sub SqlRestore(srv As Server)
            Try
                If NoRecovery Then Throw New NotSupportedException("A SQLite file cannot be left restoring (NoRecovery).")
                Dim backupFile As String = Devices.File("Restore")
                If Not IO.File.Exists(backupFile) Then Throw New IO.FileNotFoundException("Cannot open backup device '" & backupFile & "'.", backupFile)
                StandInDatabase.Restore(backupFile, srv.DatabaseFile(Database))
            Catch ex As Exception When Not TypeOf ex Is ConnectionFailureException
                Throw New FailedOperationException("Restore failed for Server '" & srv.Name & "'.", ex)
            End Try
        End Sub

    End Class

End Namespace
