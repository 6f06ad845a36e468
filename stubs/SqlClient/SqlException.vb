' Stand-in for SqlClient (SQL Server), on SQLite through Mono.Data.Sqlite: off Windows there is no SQL Server, so
' CAP's database is a SQLite file. This is the error the stand-in raises, worded as SQL Server words it.
Imports System.Data.Common

Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlException
        Inherits DbException

        Friend Sub New(message As String)
            MyBase.New(message)
        End Sub

        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

End Namespace
