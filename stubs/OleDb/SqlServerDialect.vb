' Stand-in for the SQL Server OLE DB provider (SQLOLEDB), on SQLite through Mono.Data.Sqlite: off Windows there is
' neither OLE DB nor SQL Server, so CAP's T-SQL runs on a SQLite file (see StandInDatabase.vb for which file).
' This file does the only translation CAP's SQL needs, and turns SQLite's errors into SQL Server's messages:
'   - "with (nolock)" is dropped;
'   - "ident" becomes [ident], so that a quoted name SQLite can't find is an error, not a string; SQLite matches
'     names without regard to case, as SQL Server does;
'   - each ? is bound by position to the command's parameters (as OLE DB does, whatever their names);
'   - an @name left in the text is an undeclared variable, as on SQL Server;
'   - a string literal compared with = <> < > gets COLLATE SQLSERVER_CI: text then compares as SQL Server's default
'     collation compares it, ignoring case and trailing spaces;
'   - MAX(x) + n takes the numeric maximum of x, so MAX(Invoice) + 1 on a text column gives the next number;
'   - a NUL inside a string literal is one more character of the value (SQLite would end the statement there).
' Not done, as CAP doesn't need it: TOP, N'...', string lengths (SQLite stores longer text than varchar(n) holds),
' case-insensitive unique indexes and ORDER BY on text (SQLite compares those exactly), text-to-int conversion
' errors (SQLite compares an int column with 'abc' as unequal instead of failing).
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>Text compared as SQL Server's case-insensitive default collation compares it.</summary>
    <SqliteFunction(Name:="SQLSERVER_CI", FuncType:=FunctionType.Collation)>
    Friend NotInheritable Class SqlServerCollation
        Inherits SqliteFunction

        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            Return String.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>One statement text, translated for SQLite.</summary>
    Friend NotInheritable Class SqlServerDialect

        Private Const LiteralStart As Char = ChrW(&HE000)
        Private Const LiteralEnd As Char = ChrW(&HE001)
        Friend Const ParameterPrefix As String = "@__p"

        Private Shared ReadOnly NoLock As New Regex("\bWITH\s*\(\s*NOLOCK\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly MaxPlus As New Regex("\bMAX\s*\(\s*((?:\[[^\]]*\]|\w+)(?:\s*\.\s*(?:\[[^\]]*\]|\w+))?)\s*\)(?=\s*\+)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly Variable As New Regex("@@?\w+")
        Private Shared ReadOnly Marker As New Regex(LiteralStart & "(\d+)" & LiteralEnd)
        Private Shared ReadOnly InsertForm As New Regex("^\s*INSERT\s+(?:INTO\s+)?\S+?\s*\((?<columns>[^)]*)\)\s*VALUES\s*\((?<values>.*)\)\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Private Shared ReadOnly UpdateForm As New Regex("^\s*UPDATE\s+\S+\s+SET\s+(?<set>.*?)(?:\bWHERE\b.*)?;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)


        ''' <summary>The text as SQLite is to run it; its parameters are named @__p1, @__p2, ... in order.</summary>
        Friend ReadOnly Property Sql As String
        ''' <summary>How many ? placeholders the text has.</summary>
        Friend ReadOnly Property ParameterCount As Integer

        ' The text with each string literal replaced by a marker, and the literals themselves.
        Private ReadOnly mCode As String
        Private ReadOnly mLiterals As New List(Of String)

        Shared Sub New()
            ' Mono.Data.Sqlite adds registered functions and collations to every connection opened afterwards.
            SqliteFunction.RegisterFunction(GetType(SqlServerCollation))
        End Sub

        ''' <summary>Opens a database file with the collation in place.</summary>
        Friend Shared Function Open(file As String) As SqliteConnection
            Return Global.SqlServerStandIn.StandInDatabase.Open(file)
        End Function

        Friend Sub New(text As String)
            Dim code As New StringBuilder(text.Length + 16)
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If c = "'"c Then
                    Dim start As Integer = i
                    i += 1
                    Do
                        If i >= text.Length Then Throw New OleDbException("Unclosed quotation mark after the character string '" & text.Substring(start + 1) & "'.")
                        If text(i) = "'"c Then
                            If i + 1 < text.Length AndAlso text(i + 1) = "'"c Then
                                i += 2
                            Else
                                Exit Do
                            End If
                        Else
                            i += 1
                        End If
                    Loop
                    code.Append(LiteralStart).Append(mLiterals.Count).Append(LiteralEnd)
                    Dim quoted As String = text.Substring(start, i - start + 1)
                    If quoted.Contains(ChrW(0)) Then quoted = "(" & quoted.Replace(ChrW(0), "' || char(0) || '") & ")"
                    mLiterals.Add(quoted)
                    i += 1
                ElseIf c = """"c Then
                    Dim close As Integer = text.IndexOf(""""c, i + 1)
                    If close < 0 Then Throw New OleDbException("Unclosed quotation mark after the character string '" & text.Substring(i + 1) & "'.")
                    code.Append("["c).Append(text, i + 1, close - i - 1).Append("]"c)
                    i = close + 1
                ElseIf c = "["c Then
                    Dim close As Integer = text.IndexOf("]"c, i + 1)
                    If close < 0 Then close = text.Length - 1
                    code.Append(text, i, close - i + 1)
                    i = close + 1
                ElseIf c = "-"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = "-"c Then
                    Dim lineEnd As Integer = text.IndexOf(ControlChars.Lf, i)
                    i = If(lineEnd < 0, text.Length, lineEnd)
                ElseIf c = "/"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = "*"c Then
                    Dim close As Integer = text.IndexOf("*/", i + 2, StringComparison.Ordinal)
                    i = If(close < 0, text.Length, close + 2)
                    code.Append(" "c)
                Else
                    code.Append(c)
                    i += 1
                End If
            End While

            Dim translated As String = NoLock.Replace(code.ToString(), "")
            translated = MaxPlus.Replace(translated, "MAX(CAST($1 AS NUMERIC))")
            Dim count As Integer = 0
            translated = Regex.Replace(translated, "\?", Function(m)
                                                             count += 1
                                                             Return ParameterPrefix & count
                                                         End Function)
            ParameterCount = count
            For Each m As Match In Variable.Matches(translated)
                If Not m.Value.StartsWith(ParameterPrefix, StringComparison.Ordinal) Then
                    Throw New OleDbException("Must declare the scalar variable """ & m.Value & """.")
                End If
            Next
            mCode = translated
            Sql = Marker.Replace(translated, AddressOf Literal)
        End Sub

        ' A literal beside a comparison operator compares as SQL Server compares text.
        Private Function Literal(m As Match) As String
            Dim text As String = mLiterals(Integer.Parse(m.Groups(1).Value))
            Dim before As String = mCode.Substring(0, m.Index).TrimEnd()
            Dim after As String = mCode.Substring(m.Index + m.Length).TrimStart()
            If before.EndsWith("=") OrElse before.EndsWith("<") OrElse before.EndsWith(">") OrElse
               after.StartsWith("=") OrElse after.StartsWith("<") OrElse after.StartsWith(">") OrElse after.StartsWith("!") Then
                Return text & " COLLATE SQLSERVER_CI"
            End If
            Return text
        End Function

        ''' <summary>The OleDbException SQL Server would have raised where SQLite raised <paramref name="ex"/>.</summary>
        Friend Function ToOleDbException(ex As SqliteException, connection As SqliteConnection) As OleDbException
            Dim detail As String = ex.Message
            Dim newLine As Integer = detail.IndexOf(ControlChars.Lf)
            If newLine >= 0 Then detail = detail.Substring(newLine + 1).Trim()
            Dim m As Match
            m = Regex.Match(detail, "^no such column: (?:.*\.)?(.+)$")
            If m.Success Then Return New OleDbException("Invalid column name '" & m.Groups(1).Value & "'.", ex)
            m = Regex.Match(detail, "^no such table: (?:main\.)?(.+)$")
            If m.Success Then Return New OleDbException("Invalid object name '" & m.Groups(1).Value & "'.", ex)
            m = Regex.Match(detail, "^near ""(.*)"": syntax error$", RegexOptions.Singleline)
            If m.Success Then Return New OleDbException("Incorrect syntax near '" & m.Groups(1).Value & "'.", ex)
            m = Regex.Match(detail, "^UNIQUE constraint failed: (\S+?)\.")
            If m.Success Then
                Dim table As String = m.Groups(1).Value
                Dim columns As New List(Of String)
                For Each column As Match In Regex.Matches(detail.Substring(detail.IndexOf(":"c) + 1), "[^,\s.]+\.([^,\s]+)")
                    columns.Add(column.Groups(1).Value)
                Next
                Dim index As String = UniqueIndex(connection, table, columns)
                Dim values As String = "(" & String.Join(", ", DuplicateValues(columns)) & ")."
                Dim message As String
                If index Is Nothing Then
                    message = "Violation of PRIMARY KEY constraint 'PK_" & table & "'. Cannot insert duplicate key in object 'dbo." & table & "'. The duplicate key value is " & values
                Else
                    message = "Cannot insert duplicate key row in object 'dbo." & table & "' with unique index '" & index & "'. The duplicate key value is " & values
                End If
                Return New OleDbException(message & Environment.NewLine & "The statement has been terminated.", ex)
            End If
            Return New OleDbException(detail, ex)
        End Function

        ' The unique index on exactly these columns, or Nothing for the primary key.
        Private Shared Function UniqueIndex(connection As SqliteConnection, table As String, columns As List(Of String)) As String
            For Each index As String In Names(connection, "SELECT name FROM pragma_index_list(@name) WHERE [unique] = 1 AND origin <> 'pk'", table)
                Dim indexColumns As List(Of String) = Names(connection, "SELECT name FROM pragma_index_info(@name) ORDER BY seqno", index)
                If String.Join(",", indexColumns).Equals(String.Join(",", columns), StringComparison.OrdinalIgnoreCase) Then Return index
            Next
            Return Nothing
        End Function

        ' The first column of every row a pragma query about one table or index gives.
        Private Shared Function Names(connection As SqliteConnection, sql As String, name As String) As List(Of String)
            Dim result As New List(Of String)
            Using command As SqliteCommand = connection.CreateCommand()
                command.CommandText = sql
                command.Parameters.AddWithValue("@name", name)
                Using reader As SqliteDataReader = command.ExecuteReader()
                    While reader.Read()
                        result.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            Return result
        End Function

        ' The values the statement gave the key columns, as SQL Server lists them.
        Private Function DuplicateValues(columns As List(Of String)) As List(Of String)
            Dim given As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim m As Match = InsertForm.Match(mCode)
            If m.Success Then
                Dim names As List(Of String) = SplitList(m.Groups("columns").Value)
                Dim values As List(Of String) = SplitList(m.Groups("values").Value)
                For i As Integer = 0 To Math.Min(names.Count, values.Count) - 1
                    given(names(i).Trim("["c, "]"c)) = values(i)
                Next
            Else
                m = UpdateForm.Match(mCode)
                If m.Success Then
                    For Each assignment As String In SplitList(m.Groups("set").Value)
                        Dim equals As Integer = assignment.IndexOf("="c)
                        If equals > 0 Then given(assignment.Substring(0, equals).Trim().Trim("["c, "]"c)) = assignment.Substring(equals + 1).Trim()
                    Next
                End If
            End If
            Dim result As New List(Of String)
            For Each column As String In columns
                Dim value As String = Nothing
                If given.TryGetValue(column, value) Then
                    Dim literal As Match = Marker.Match(value)
                    If literal.Success AndAlso literal.Value = value Then
                        Dim text As String = mLiterals(Integer.Parse(literal.Groups(1).Value))
                        value = text.Substring(1, text.Length - 2).Replace("''", "'")
                    End If
                    result.Add(value)
                Else
                    result.Add("?")
                End If
            Next
            Return result
        End Function

        Private Shared Function SplitList(list As String) As List(Of String)
            Dim items As New List(Of String)
            Dim depth As Integer = 0
            Dim start As Integer = 0
            For i As Integer = 0 To list.Length - 1
                Select Case list(i)
                    Case "("c : depth += 1
                    Case ")"c : depth -= 1
                    Case ","c
                        If depth = 0 Then
                            items.Add(list.Substring(start, i - start).Trim())
                            start = i + 1
                        End If
                End Select
            Next
            items.Add(list.Substring(start).Trim())
            Return items
        End Function

    End Class

End Namespace
