' Stand-in for SqlClient (SQL Server), on SQLite through Mono.Data.Sqlite: off Windows there is no SQL Server, so
' CAP's database is a SQLite file (see stubs/OleDb/StandInDatabase.vb for the database-file rule, shared with the
' OLE DB stand-in). The one statement it runs is Backup.vb's
'   BACKUP DATABASE @DBName TO DISK = @BackupFile WITH COPY_ONLY, INIT;
' by writing a copy of the database file to the .bak path; anything else is rejected with a SqlException.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlCommand
        Implements IDisposable

        Private Shared ReadOnly BackupStatement As New Regex(
            "^\s*BACKUP\s+DATABASE\s+(?<database>@\w+|\[[^\]]+\]|\w+)\s+TO\s+DISK\s*=\s*(?<disk>@\w+|N?'(?:[^']|'')*')" &
            "(?:\s+WITH\s+(?<option>\w+)(?:\s*,\s*(?<option>\w+))*)?\s*;?\s*$", RegexOptions.IgnoreCase)

        Private ReadOnly mParameters As New SqlParameterCollection()

        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandText As String
        Public Property Connection As SqlConnection

        Public ReadOnly Property Parameters As SqlParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            If Connection Is Nothing Then Throw New InvalidOperationException("ExecuteNonQuery: Connection property has not been initialized.")
            Dim dataSource As String = Connection.DataSource("ExecuteNonQuery")
            If String.IsNullOrEmpty(CommandText) Then Throw New InvalidOperationException("ExecuteNonQuery: CommandText property has not been initialized")
            If CommandType <> CommandType.Text Then Throw New SqlException("The stand-in runs text commands only (CommandType.Text).")
            Dim m As Match = BackupStatement.Match(CommandText)
            If Not m.Success Then Throw New SqlException("The stand-in runs BACKUP DATABASE ... TO DISK = ... only; it cannot run: " & CommandText)
            For Each capture As Capture In m.Groups("option").Captures
                Select Case capture.Value.ToUpperInvariant()
                    Case "COPY_ONLY", "INIT"
                    Case Else
                        Throw New SqlException("The stand-in does not support the BACKUP option " & capture.Value & ".")
                End Select
            Next
            Dim database As String = Operand(m.Groups("database").Value)
            Dim disk As String = Operand(m.Groups("disk").Value)

            Dim file As String = Global.SqlServerStandIn.StandInDatabase.FilePath(dataSource, database)
            If Not System.IO.File.Exists(file) Then
                Throw New SqlException("Database '" & database & "' does not exist. Make sure that the name is entered correctly." & Environment.NewLine & "BACKUP DATABASE is terminating abnormally.")
            End If
            Try
                Global.SqlServerStandIn.StandInDatabase.BackUp(file, disk)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is NotSupportedException
                Throw New SqlException("Cannot open backup device '" & disk & "'. Operating system error: " & ex.Message & Environment.NewLine & "BACKUP DATABASE is terminating abnormally.", ex)
            End Try
            Return -1
        End Function

        ' The value of a @variable, a quoted string or a name.
        Private Function Operand(text As String) As String
            If text.StartsWith("@") Then
                Dim parameter As SqlParameter = mParameters.Find(text)
                If parameter Is Nothing Then Throw New SqlException("Must declare the scalar variable """ & text & """.")
                Return Convert.ToString(parameter.Value)
            End If
            If text.EndsWith("'") Then Return text.Substring(text.IndexOf("'"c) + 1, text.Length - text.IndexOf("'"c) - 2).Replace("''", "'")
            Return text.Trim("["c, "]"c)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
