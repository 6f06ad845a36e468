' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file. A command's text is translated by
' SqlServerDialect (only as far as CAP's SQL needs) and run as is; several statements may be run at once.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbCommand
        Implements IDisposable

        Private ReadOnly mText As String
        Private ReadOnly mConnection As OleDbConnection
        Private ReadOnly mParameters As New OleDbParameterCollection()

        Public Sub New(cmdText As String, connection As OleDbConnection)
            mText = cmdText
            mConnection = connection
        End Sub

        Public Property CommandType As CommandType = CommandType.Text

        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return CInt(Run("ExecuteNonQuery", Function(command) command.ExecuteNonQuery()))
        End Function

        ''' <summary>The rows are read at once: CAP does not close all its readers, and an open SQLite statement would hold
        ''' the file (a backup or restore, or a later write, would wait on it).</summary>
        Public Function ExecuteReader() As OleDbDataReader
            Return DirectCast(Run("ExecuteReader", Function(command)
                                                       Using reader As SqliteDataReader = command.ExecuteReader()
                                                           Return New OleDbDataReader(reader)
                                                       End Using
                                                   End Function), OleDbDataReader)
        End Function

        ''' <summary>Nothing to release: each run opens and disposes its own SQLite command.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Function Run(method As String, action As Func(Of SqliteCommand, Object)) As Object
            If mConnection Is Nothing Then Throw New InvalidOperationException(method & ": Connection property has not been initialized.")
            Dim connection As SqliteConnection = mConnection.Sqlite(method)
            If CommandType <> CommandType.Text Then Throw New OleDbException("The stand-in runs text commands only (CommandType.Text).")
            If String.IsNullOrEmpty(mText) Then Throw New InvalidOperationException(method & ": CommandText property has not been initialized")
            Dim dialect As New SqlServerDialect(mText)
            If dialect.ParameterCount > mParameters.Items.Count Then Throw New OleDbException("No value given for one or more required parameters.")
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = dialect.Sql
                For i As Integer = 1 To dialect.ParameterCount
                    Dim value As Object = mParameters.Items(i - 1).Value
                    command.Parameters.AddWithValue(SqlServerDialect.ParameterPrefix & i, If(value, DBNull.Value))
                Next
                Try
                    Return action(command)
                Catch ex As SqliteException
                    Throw dialect.ToOleDbException(ex, connection)
                End Try
            End Using
        End Function

    End Class

End Namespace
