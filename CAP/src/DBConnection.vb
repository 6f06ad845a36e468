Imports CAP.Configuration
Public Class DBConnection
    Private Shared Connection As System.Data.OleDb.OleDbConnection
    Private Shared sqlConnection As System.Data.SqlClient.SqlConnection
    Public Sub New()

        ' Used when no provider is configured: the Pervasive OLE DB provider, with only the
        ' database name as the data source.
        Dim connectionString As String = "Provider=PervasiveOLEDB;Data Source=" & DatabaseSettings.GetDatabaseSetting.DBName & ";"
        With DatabaseSettings.GetDatabaseSetting
            If .Provider.Length > 0 Then
                ' A non-empty Provider setting switches to a full string with server, catalog and
                ' credentials, all taken from the same settings object.
                connectionString = "Provider=" & .Provider & ";Data Source=" & .Server & ";Initial Catalog=" & .DBName & ";User Id=" & .UserName & ";Password=" & .Password & ";"

                Connection = New System.Data.OleDb.OleDbConnection(connectionString)
            Else
                Connection = New System.Data.OleDb.OleDbConnection(connectionString)
            End If
        End With

        ' The connection is opened here, so DBConnection returns an already open connection.
        ' Because the field is Shared, each construction replaces it for every instance.
        Connection.Open()

    End Sub

    Public Function DBConnection() As System.Data.OleDb.OleDbConnection

        Return Connection

    End Function

    Public Function SqlDBConnection() As System.Data.SqlClient.SqlConnection

        Return sqlConnection

    End Function
End Class
