' Stand-in for SQL Server (reached by CAP through the SQL Server OLE DB provider, SqlClient and SMO) on SQLite,
' through Mono.Data.Sqlite: off Windows there is no SQL Server and no OLE DB, so the data lives in one SQLite file.
' This file holds what the OLE DB, SqlClient and SMO stand-ins share: the database-file rule, backup, restore
' and drop. It is compiled into CAP (with stubs/OleDb) and linked into stubs/Smo, so the rule is written once.
'
' The database-file rule:
'   Data Source (the registry setting Server) names a folder on this machine, and Initial Catalog (the setting
'   DBName) a database in it: the database is the SQLite file <Data Source>/<Initial Catalog>.db.
'   For example Server = /var/lib/cap and DBName = CAPDATA8 give /var/lib/cap/CAPDATA8.db.
'   A Data Source that is not an existing folder (the host the code's defaults name, for one) is a server that
'   cannot be reached; a missing file is a database that does not exist. User Id and Password are not used.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.SqlServerStandIn

    Friend NotInheritable Class StandInDatabase

        Private Sub New()
        End Sub

        ''' <summary>True when Data Source names an existing folder: the "server" is reachable.</summary>
        Friend Shared Function ServerExists(dataSource As String) As Boolean
            Return Not String.IsNullOrEmpty(dataSource) AndAlso Directory.Exists(dataSource)
        End Function

        ''' <summary>The database file of database <paramref name="database"/> on server <paramref name="dataSource"/>.</summary>
        Friend Shared Function FilePath(dataSource As String, database As String) As String
            Return Path.Combine(dataSource, database & ".db")
        End Function

        ''' <summary>Opens an existing database file.</summary>
        Friend Shared Function Open(file As String) As SqliteConnection
            Return Open(file, False)
        End Function

        Private Shared Function Open(file As String, create As Boolean) As SqliteConnection
            Dim builder As New SqliteConnectionStringBuilder()
            builder.DataSource = file
            builder.FailIfMissing = Not create
            Dim connection As New SqliteConnection(builder.ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Writes a consistent copy of the database file to <paramref name="backupFile"/>, replacing that file.
        ''' SQLite writes the copy to a temporary file (VACUUM INTO), which is then copied by managed code, so
        ''' that MONO_IOMAP applies to the path the caller gave.
        ''' </summary>
        Friend Shared Sub BackUp(file As String, backupFile As String)
            Dim temporary As String = TemporaryFile()
            Try
                Using connection As SqliteConnection = Open(file)
                    Using command As SqliteCommand = connection.CreateCommand()
                        command.CommandText = "VACUUM INTO @file"
                        command.Parameters.AddWithValue("@file", temporary)
                        command.ExecuteNonQuery()
                    End Using
                End Using
                System.IO.File.Copy(temporary, backupFile, True)
            Finally
                System.IO.File.Delete(temporary)
            End Try
        End Sub

        ''' <summary>
        ''' Makes the database file hold what <paramref name="backupFile"/> holds, creating it if needed. The file
        ''' is rewritten in place (in one transaction), so connections already open on it, such as CAP's shared
        ''' OLE DB connection, stay usable and see the restored data.
        ''' </summary>
        Friend Shared Sub Restore(backupFile As String, file As String)
            Dim temporary As String = TemporaryFile()
            Try
                System.IO.File.Copy(backupFile, temporary, True)
                Using connection As SqliteConnection = Open(file, True)
                    Execute(connection, "ATTACH DATABASE @file AS bak", temporary)
                    Try
                        Execute(connection, "BEGIN IMMEDIATE", Nothing)
                        Try
                            DropObjects(connection)
                            Dim objects = Query(connection, "SELECT type, name, sql FROM bak.sqlite_master WHERE sql IS NOT NULL AND substr(name, 1, 7) <> 'sqlite_' ORDER BY CASE type WHEN 'table' THEN 0 ELSE 1 END")
                            For Each row As String() In objects
                                Execute(connection, row(2), Nothing)
                                If row(0) = "table" Then
                                    Execute(connection, "INSERT INTO main." & Quote(row(1)) & " SELECT * FROM bak." & Quote(row(1)), Nothing)
                                End If
                            Next
                            Execute(connection, "COMMIT", Nothing)
                        Catch
                            Execute(connection, "ROLLBACK", Nothing)
                            Throw
                        End Try
                    Finally
                        Execute(connection, "DETACH DATABASE bak", Nothing)
                    End Try
                End Using
            Finally
                System.IO.File.Delete(temporary)
            End Try
        End Sub

        ''' <summary>Empties the database file (drops every table, view, index and trigger), in place.</summary>
        Friend Shared Sub Drop(file As String)
            Using connection As SqliteConnection = Open(file)
                Execute(connection, "BEGIN IMMEDIATE", Nothing)
                Try
                    DropObjects(connection)
                    Execute(connection, "COMMIT", Nothing)
                Catch
                    Execute(connection, "ROLLBACK", Nothing)
                    Throw
                End Try
            End Using
        End Sub

        Private Shared Sub DropObjects(connection As SqliteConnection)
            ' Views first; dropping a table drops its indexes and triggers.
            For Each row As String() In Query(connection, "SELECT type, name FROM main.sqlite_master WHERE type IN ('view', 'table') AND substr(name, 1, 7) <> 'sqlite_' ORDER BY type DESC")
                Execute(connection, "DROP " & row(0).ToUpperInvariant() & " main." & Quote(row(1)), Nothing)
            Next
        End Sub

        Private Shared Function Query(connection As SqliteConnection, sql As String) As List(Of String())
            Dim rows As New List(Of String())
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = sql
                Using reader As SqliteDataReader = command.ExecuteReader()
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As String
                        For i As Integer = 0 To reader.FieldCount - 1
                            row(i) = reader.GetString(i)
                        Next
                        rows.Add(row)
                    End While
                End Using
            End Using
            Return rows
        End Function

        Private Shared Sub Execute(connection As SqliteConnection, sql As String, file As String)
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = sql
                If file IsNot Nothing Then command.Parameters.AddWithValue("@file", file)
                command.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        Private Shared Function TemporaryFile() As String
            Return Path.Combine(Path.GetTempPath(), "sqlserver-standin-" & Guid.NewGuid().ToString("N") & ".db")
        End Function

    End Class

End Namespace
