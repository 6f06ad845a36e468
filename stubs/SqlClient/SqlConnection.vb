' Stand-in for SqlClient (SQL Server), on SQLite through Mono.Data.Sqlite: off Windows there is no SQL Server, so
' CAP's database is a SQLite file (see stubs/OleDb/StandInDatabase.vb for the database-file rule, shared with the
' OLE DB stand-in). CAP uses SqlClient only to back the database up (Model/Domain/Backup.vb), so that is all this
' stand-in runs. The connection string's Data Source is the folder of the database files.
Imports System.Data.Common

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlConnection
        Implements IDisposable

        Private ReadOnly mDataSource As String
        Private mOpen As Boolean

        Public Sub New(connectionString As String)
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            Dim found As Object = Nothing
            If builder.TryGetValue("Data Source", found) OrElse builder.TryGetValue("Server", found) Then mDataSource = CStr(found).Trim()
        End Sub

        Public Sub Open()
            If mOpen Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            If Not Global.SqlServerStandIn.StandInDatabase.ServerExists(mDataSource) Then
                Throw New SqlException("A network-related or instance-specific error occurred while establishing a connection to SQL Server. The server was not found or was not accessible. Verify that the instance name is correct and that SQL Server is configured to allow remote connections.")
            End If
            mOpen = True
        End Sub

        Friend Function DataSource(method As String) As String
            If Not mOpen Then Throw New InvalidOperationException(method & " requires an open and available Connection. The connection's current state is closed.")
            Return mDataSource
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mOpen = False
        End Sub

    End Class

End Namespace
