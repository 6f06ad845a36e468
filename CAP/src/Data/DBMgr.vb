Namespace Data
''' <summary>
''' Lazily created single instance holding the one DBConnection that DBTable.Load and LoadList
''' share.
''' </summary>
Public Class DBMgr
    Private Connection As New DBConnection

    ''' <summary>
    ''' Being private, it leaves Instance as the only way to get an object.
    ''' </summary>
    Private Sub New()
    End Sub

    Shared mDBMgr As DBMgr

    ' Get Instance of object
    Public Shared Function Instance() As DBMgr
        If mDBMgr Is Nothing Then
            mDBMgr = New DBMgr
        End If
        Return mDBMgr
    End Function

    ''' <summary>
    ''' Shared shortcut to the singleton's connection.
    ''' </summary>
    Public Shared Function getDBConnection() As DBConnection
        Return Instance().Connection
    End Function

    Public Function getDB() As DBConnection
        Return Me.Connection
    End Function

End Class
End Namespace
