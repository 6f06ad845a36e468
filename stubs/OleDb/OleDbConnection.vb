' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file.
' The connection string's Data Source (the setting Server) is a folder on this machine and Initial Catalog (the
' setting DBName) the database in it: the file <Data Source>/<Initial Catalog>.db (the rule is in
' StandInDatabase.vb). Open fails as SQL Server would when the folder or the file is not there; nothing is created.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbConnection

        Private ReadOnly mProvider As String
        Private ReadOnly mDataSource As String
        Private ReadOnly mCatalog As String
        Private mConnection As SqliteConnection

        Public Sub New(connectionString As String)
            Dim builder As New DbConnectionStringBuilder()
            builder.ConnectionString = connectionString
            mProvider = Value(builder, "Provider")
            If mProvider = "" Then Throw New ArgumentException("An OLE DB Provider was not specified in the ConnectionString.  An example would be, 'Provider=SQLOLEDB;'.")
            mDataSource = Value(builder, "Data Source")
            mCatalog = Value(builder, "Initial Catalog")
        End Sub

        Private Shared Function Value(builder As DbConnectionStringBuilder, key As String) As String
            Dim found As Object = Nothing
            If builder.TryGetValue(key, found) Then Return CStr(found).Trim()
            Return ""
        End Function

        Public Sub Open()
            If mConnection IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed. The connection's current state is open.")
            Dim provider As String = mProvider.ToUpperInvariant()
            If Not (provider.StartsWith("SQLOLEDB") OrElse provider.StartsWith("SQLNCLI") OrElse provider.StartsWith("MSOLEDBSQL")) Then
                Throw New InvalidOperationException("The '" & mProvider & "' provider is not registered on the local machine.")
            End If
            If Not Global.SqlServerStandIn.StandInDatabase.ServerExists(mDataSource) Then
                Throw New OleDbException("[DBNETLIB][ConnectionOpen (Connect()).]SQL Server does not exist or access denied.")
            End If
            Dim file As String = Global.SqlServerStandIn.StandInDatabase.FilePath(mDataSource, mCatalog)
            If mCatalog = "" OrElse Not System.IO.File.Exists(file) Then
                Throw New OleDbException("Cannot open database """ & mCatalog & """ requested by the login. The login failed.")
            End If
            Try
                mConnection = SqlServerDialect.Open(file)
            Catch ex As SqliteException
                Throw New OleDbException("Cannot open database """ & mCatalog & """ requested by the login. The login failed.", ex)
            End Try
        End Sub

        Friend Function Sqlite(method As String) As SqliteConnection
            If mConnection Is Nothing Then Throw New InvalidOperationException(method & " requires an open and available Connection. The connection's current state is closed.")
            Return mConnection
        End Function

    End Class

End Namespace
