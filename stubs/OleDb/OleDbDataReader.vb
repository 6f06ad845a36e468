' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file. The reader holds the rows of the first
' result set, read when the command ran; values come back as SQL Server's provider gives them: int columns as
' Integer, decimal as Decimal, float as Double, datetime as Date, char(n) padded to n, NULL as DBNull.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbDataReader

        Private ReadOnly mOrdinals As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly mRows As New List(Of Object())
        Private mRow As Integer = -1

        Friend Sub New(reader As SqliteDataReader)
            Dim count As Integer = reader.FieldCount
            Dim widths(Math.Max(count, 1) - 1) As Integer
            For i As Integer = 0 To count - 1
                If Not mOrdinals.ContainsKey(reader.GetName(i)) Then mOrdinals.Add(reader.GetName(i), i)
                widths(i) = CharWidth(reader.GetDataTypeName(i))
            Next
            While reader.Read()
                Dim row(count - 1) As Object
                For i As Integer = 0 To count - 1
                    Dim value As Object
                    Try
                        value = reader.GetValue(i)
                    Catch ex As FormatException
                        ' Mono.Data.Sqlite parses datetime text; SQL Server would not have stored text it can't read.
                        Throw New OleDbException("Conversion failed when converting date and/or time from character string.", ex)
                    End Try
                    If TypeOf value Is Long AndAlso reader.GetDataTypeName(i) = "" Then
                        ' An expression such as MAX(SaleID) + 1: SQL Server's int.
                        Dim number As Long = CLng(value)
                        If number >= Integer.MinValue AndAlso number <= Integer.MaxValue Then value = CInt(number)
                    ElseIf widths(i) > 0 AndAlso TypeOf value Is String Then
                        value = CStr(value).PadRight(widths(i))
                    End If
                    row(i) = value
                Next
                mRows.Add(row)
            End While
        End Sub

        ' n for a char(n) or nchar(n) column, else 0.
        Private Shared Function CharWidth(declared As String) As Integer
            Dim m = Text.RegularExpressions.Regex.Match(If(declared, ""), "^n?char\s*\(\s*(\d+)\s*\)$", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Return If(m.Success, Integer.Parse(m.Groups(1).Value), 0)
        End Function

        Private mClosed As Boolean

        Public Function Read() As Boolean
            If mClosed Then Throw New InvalidOperationException("Invalid attempt to call Read when reader is closed.")
            If mRow < mRows.Count Then mRow += 1
            Return mRow < mRows.Count
        End Function

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Dim ordinal As Integer
                If Not mOrdinals.TryGetValue(name, ordinal) Then Throw New IndexOutOfRangeException(name)
                If mRow < 0 OrElse mRow >= mRows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
                Return mRows(mRow)(ordinal)
            End Get
        End Property

        Public Sub Close()
            mClosed = True
            mRows.Clear()
        End Sub

    End Class

End Namespace
