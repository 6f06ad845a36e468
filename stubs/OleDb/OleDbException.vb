' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file. This is the error the stand-in raises, with
' SQL Server's message text (see SqlServerDialect.vb); CAP only catches it and calls ToString/Message.
Imports System.Runtime.InteropServices

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbException
        Inherits ExternalException

        ' DB_E_ERRORSINCOMMAND, the HRESULT of a command SQL Server rejected.
        Private Const ErrorsInCommand As Integer = &H80040E14

        Friend Sub New(message As String)
            MyBase.New(message, ErrorsInCommand)
        End Sub

        Friend Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
            HResult = ErrorsInCommand
        End Sub

    End Class

End Namespace
