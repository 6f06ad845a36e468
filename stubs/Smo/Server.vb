' Stand-in for SMO (SQL Server Management Objects), on SQLite through Mono.Data.Sqlite: off Windows there is no
' SQL Server, so CAP's database is a SQLite file, <server instance>/<database name>.db (../OleDb/StandInDatabase.vb).
' A SQLite file has no server sessions: KillAllProcesses ends nothing, and Drop empties the file in place rather
' than deleting it, so that CAP's own open connection stays on the file the restore then fills.
Imports Microsoft.SqlServer.Management.Common
Imports SqlServerStandIn

Namespace Microsoft.SqlServer.Management.Smo

    Public NotInheritable Class Server

        Public Sub New(serverConnection As ServerConnection)
            ConnectionContext = serverConnection
            Databases = New DatabaseCollection(Me)
        End Sub

        Public ReadOnly Property ConnectionContext As ServerConnection
        Public ReadOnly Property Databases As DatabaseCollection

        Public ReadOnly Property Name As String
            Get
                Return ConnectionContext.ServerInstance
            End Get
        End Property

        ''' <summary>Ends the sessions using the database: a SQLite file has none, so this only checks the server.</summary>
        Public Sub KillAllProcesses(databaseName As String)
            ConnectionContext.Connect()
        End Sub

        ''' <summary>The file of database <paramref name="databaseName"/>, after connecting.</summary>
        Friend Function DatabaseFile(databaseName As String) As String
            ConnectionContext.Connect()
            Return StandInDatabase.FilePath(ConnectionContext.ServerInstance, databaseName)
        End Function

    End Class

    Public NotInheritable Class DatabaseCollection

        Private ReadOnly mServer As Server

        Friend Sub New(server As Server)
            mServer = server
        End Sub

        ''' <summary>The database of that name, or Nothing when there is none (as SMO returns).</summary>
        Default Public ReadOnly Property Item(name As String) As Database
            Get
                If Not IO.File.Exists(mServer.DatabaseFile(name)) Then Return Nothing
                Return New Database(mServer, name)
            End Get
        End Property

    End Class

    Public NotInheritable Class Database

        Private ReadOnly mServer As Server

        Friend Sub New(server As Server, name As String)
            mServer = server
            Me.Name = name
        End Sub

        Public ReadOnly Property Name As String

        ''' <summary>Drops the database: every table, view, index and trigger in its file goes.</summary>
        Public Sub Drop()
            Try
                StandInDatabase.Drop(mServer.DatabaseFile(Name))
            Catch ex As Exception When Not TypeOf ex Is ConnectionFailureException
                Throw New FailedOperationException("Drop failed for Database '" & Name & "'.", ex)
            End Try
        End Sub

    End Class

    Public NotInheritable Class FailedOperationException
        Inherits Exception

        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

End Namespace
