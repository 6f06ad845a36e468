' Stand-in for SqlClient (SQL Server), on SQLite through Mono.Data.Sqlite: off Windows there is no SQL Server, so
' CAP's database is a SQLite file. Parameters are matched to the @names of the statement, ignoring case as SQL
' Server's default collation does.
Namespace Global.System.Data.SqlClient

    Public NotInheritable Class SqlParameterCollection

        Private ReadOnly mItems As New List(Of SqlParameter)

        Friend Sub New()
        End Sub

        Public Function AddWithValue(parameterName As String, value As Object) As SqlParameter
            Dim parameter As New SqlParameter(parameterName, value)
            mItems.Add(parameter)
            Return parameter
        End Function

        Friend Function Find(name As String) As SqlParameter
            For Each parameter As SqlParameter In mItems
                If String.Equals(parameter.ParameterName.TrimStart("@"c), name.TrimStart("@"c), StringComparison.OrdinalIgnoreCase) Then Return parameter
            Next
            Return Nothing
        End Function

    End Class

    Public NotInheritable Class SqlParameter

        Friend Sub New(parameterName As String, value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub

        Public Property ParameterName As String
        Public Property Value As Object

    End Class

End Namespace
