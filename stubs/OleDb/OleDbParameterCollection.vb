' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file. As with OLE DB, parameters are bound to the
' ? placeholders by position; their names are not used.
Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbParameterCollection

        Private ReadOnly mItems As New List(Of OleDbParameter)

        Friend Sub New()
        End Sub

        Public Function AddWithValue(parameterName As String, value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter(parameterName, value)
            mItems.Add(parameter)
            Return parameter
        End Function

        Friend ReadOnly Property Items As List(Of OleDbParameter)
            Get
                Return mItems
            End Get
        End Property

    End Class

    Public NotInheritable Class OleDbParameter

        Friend Sub New(parameterName As String, value As Object)
            Me.ParameterName = parameterName
            Me.Value = value
        End Sub

        Public Property ParameterName As String
        Public Property Value As Object

    End Class

End Namespace
