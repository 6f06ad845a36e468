' Stand-in for SMO (SQL Server Management Objects), on SQLite through Mono.Data.Sqlite: off Windows there is no
' SQL Server, so CAP's database is a SQLite file. A ServerConnection's server instance is the folder of the
' database files (the database-file rule is in ../OleDb/StandInDatabase.vb); login and password are not used.
Namespace Microsoft.SqlServer.Management.Common

    Public NotInheritable Class ServerConnection

        Public Sub New(serverInstance As String, userName As String, password As String)
            Me.ServerInstance = serverInstance
            Me.Login = userName
            Me.Password = password
        End Sub

        Public ReadOnly Property ServerInstance As String
        Public ReadOnly Property Login As String
        Public ReadOnly Property Password As String

        ''' <summary>True once the server instance has been found.</summary>
        Public ReadOnly Property IsOpen As Boolean
            Get
                Return mOpen
            End Get
        End Property
        Private mOpen As Boolean

        ''' <summary>Connects when first needed, as SMO does: the server instance must be an existing folder.</summary>
        Friend Sub Connect()
            If Not Global.SqlServerStandIn.StandInDatabase.ServerExists(ServerInstance) Then
                Throw New ConnectionFailureException("Failed to connect to server " & ServerInstance & ".")
            End If
            mOpen = True
        End Sub

        Public Sub Disconnect()
            mOpen = False
        End Sub

    End Class

    Public NotInheritable Class ConnectionFailureException
        Inherits Exception

        Friend Sub New(message As String)
            MyBase.New(message)
        End Sub

    End Class

End Namespace
