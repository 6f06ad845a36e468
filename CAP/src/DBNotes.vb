Imports CAP.Data

Public Class DBNotes
    Inherits DBTable

    ''' <summary>
    ''' Table name used for every query this class builds through DBTable.
    ''' </summary>
    Const DBName As String = "Notes"

#Region "Class Fields"
    Public Property FileCode() As Char
    Public Property RefCode() As String
    ''' <summary>
    ''' Line number kept as text. Save converts it to an integer and back to a four-digit
    ''' zero-padded string, so it must hold digits.
    ''' </summary>
    Public Property LineNum() As String
    Public Property Width() As Integer
    Public Property Text() As String

#End Region

#Region "Methods"
    Public Sub New()
        MyBase.New()
        ' RefCode "Empty" is the marker the save methods test on a loaded note to decide that no
        ' stored row matched.
        Me.RefCode = "Empty"
    End Sub

    ''' <summary>
    ''' Width and Text come from the NoteWidth and NoteText columns, whose names differ from the
    ''' properties.
    ''' </summary>
    Sub Initalize(ByVal pReader As OleDb.OleDbDataReader)
        Me.read(Me.FileCode, pReader, "FileCode")
        Me.read(Me.RefCode, pReader, "RefCode")
        Me.read(Me.LineNum, pReader, "LineNum")
        Me.read(Me.Width, pReader, "NoteWidth")
        Me.read(Me.Text, pReader, "NoteText")
    End Sub

    ''' <summary>
    ''' Calls Save on each note in list order. Each call may also write or delete continuation
    ''' lines.
    ''' </summary>
    Public Shared Sub SaveList(ByVal lstDBNotes As List(Of DBNotes))
        For Each dbNote As DBNotes In lstDBNotes
            dbNote.Save()
        Next
    End Sub

    ''' <summary>
    ''' Writes this note keyed by RefCode, LineNum and FileCode. Text longer than 500 characters is
    ''' split into following line numbers, and a stale next line is removed when the text fits.
    ''' </summary>
    Public Sub Save()
        Dim LDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("RefCode", "=", Me.RefCode, "Where")
        LDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("LineNum", "=", Me.LineNum, "And")
        LDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("FILECODE", "=", Me.FileCode, "And")
        LDBConditionList.Add(LdbCon)

        Dim lstNote As DBNotes = DBNotes.Load(LDBConditionList)

        Dim ret As Boolean = False
        Dim lquery As String = ""
        Dim lDBConnection As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection

        ' Text over 500 characters is cut, and the remainder goes to a new note at the next line
        ' number. That note is saved first through this same method, so it splits again as needed.
        ' For example, line "0003" with 1200 characters saves "0004" with 700, which saves "0005"
        ' with 200; "0004" and "0003" then keep 500 each.
        If (Text.Length > 500) Then
            Dim LNote2 As New DBNotes
            LNote2.FileCode = Me.FileCode
            Dim LLineNum As Integer = Me.LineNum
            LLineNum = LLineNum + 1
            Dim LStrLineNum As String = LLineNum.ToString("0000")
            LNote2.LineNum = LStrLineNum
            LNote2.RefCode = Me.RefCode
            LNote2.Width = Me.Width
            LNote2.Text = Me.Text.Substring(500)
            LNote2.Save()
            Me.Text = Left(Me.Text, 500)
        Else
            ' When the text fits, any note stored at the next line number for the same RefCode is
            ' deleted, so a shorter rewrite leaves no old continuation behind. Only that one next
            ' line is checked.
            Dim LNextConditionList As New List(Of DBCondition)
            LdbCon = New DBCondition("RefCode", "=", Me.RefCode, "Where")
            LNextConditionList.Add(LdbCon)
            Dim LLineNum As Integer = Me.LineNum
            LLineNum = LLineNum + 1
            Dim LStrLineNum As String = LLineNum.ToString("0000")
            LdbCon = New DBCondition("LineNum", "=", LStrLineNum, "And")
            LNextConditionList.Add(LdbCon)
            Dim LNote3 As DBNotes = DBNotes.Load(LNextConditionList)
            If LNote3.RefCode <> "Empty" Then
                LNote3.Remove()
            End If
        End If

        ' No match means an Insert with cleared conditions. Otherwise the Update reuses the
        ' RefCode, LineNum and FileCode conditions built above.
        If (lstNote.RefCode = "Empty") Then
            LDBConditionList.Clear()
            ret = lstNote.bGetQuery(DBName, LDBConditionList, lquery, "Insert")
        Else
            ret = lstNote.bGetQuery(DBName, LDBConditionList, lquery, "Update")
        End If
        If (ret) Then
            ' ReplaceParameter collects each value into lvalues. OleDb binds "?" parameters by
            ' position, so the values are added in the order collected, and that order must match
            ' the placeholder order in the query.
            Dim lvalues As New List(Of Object)
            lquery = DBTable.ReplaceParameter(lquery, "@FILECODE", Me.FileCode, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@REFCODE", Me.RefCode, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@LINENUM", Me.LineNum, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@NoteWIDTH", Me.Width, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@NoteTEXT", Me.Text, lvalues, True)
            Dim lcmd As System.Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(lquery, lDBConnection)
            lcmd.CommandType = System.Data.CommandType.Text
            For Each lvalue In lvalues
                lcmd.Parameters.AddWithValue("?", lvalue)
            Next
            lcmd.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Deletes rows matching RefCode and LineNum through a Delete query built from a fresh note.
    ''' ReplaceLine substitutes the values straight into the query text rather than binding them as
    ''' parameters.
    ''' </summary>
    Public Sub Remove()
        Dim LDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        Dim lstNote As New DBNotes
        LdbCon = New DBCondition("RefCode", "=", Me.RefCode, "Where")
        LDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("LineNum", "=", Me.LineNum, "And")
        LDBConditionList.Add(LdbCon)

        Dim ret As Boolean = False
        Dim lquery As String = ""
        Dim lDBConnection As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection

        ret = lstNote.bGetQuery(DBName, LDBConditionList, lquery, "Delete")
        If (ret) Then
            lquery = DBTable.ReplaceLine(lquery, "@FILECODE", Me.FileCode, False)
            lquery = DBTable.ReplaceLine(lquery, "@REFCODE", Me.RefCode, False)
            lquery = DBTable.ReplaceLine(lquery, "@LINENUM", Me.LineNum, False)
            lquery = DBTable.ReplaceLine(lquery, "@NoteWIDTH", Me.Width, False)
            lquery = DBTable.ReplaceLine(lquery, "@NoteTEXT", Me.Text, True)
            Dim lcmd As System.Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(lquery, lDBConnection)
            lcmd.CommandType = System.Data.CommandType.Text
            lcmd.ExecuteNonQuery()
        End If


    End Sub

    ''' <summary>
    ''' Calls SaveRemark for each note in list order.
    ''' </summary>
    Public Shared Sub SaveRemarksList(ByVal lstDBNotes As List(Of DBNotes))
        For Each dbNote As DBNotes In lstDBNotes
            dbNote.SaveRemark()
        Next
    End Sub

    ''' <summary>
    ''' Trims the text and keys before saving and matches only on RefCode and FileCode. LineNum
    ''' takes no part in finding the row, and no 500-character split is applied.
    ''' </summary>
    Public Sub SaveRemark()
        Dim LDBConditionList As New List(Of DBCondition)
        Me.Text = Trim(Me.Text)
        Me.RefCode = Trim(Me.RefCode)
        Me.LineNum = Trim(Me.LineNum)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("RefCode", "=", Me.RefCode, "Where")
        LDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("FILECODE", "=", Me.FileCode, "And")
        LDBConditionList.Add(LdbCon)
        Dim lstNote As DBNotes = DBNotes.Load(LDBConditionList)
        Dim ret As Boolean = False
        Dim lquery As String = ""
        Dim lDBConnection As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection

        If (lstNote.RefCode = "Empty") Then
            LDBConditionList.Clear()
            ret = lstNote.bGetQuery(DBName, LDBConditionList, lquery, "Insert")
        Else
            ret = lstNote.bGetQuery(DBName, LDBConditionList, lquery, "Update")
        End If
        If (ret) Then
            Dim lvalues As New List(Of Object)
            lquery = DBTable.ReplaceParameter(lquery, "@FILECODE", Me.FileCode, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@REFCODE", Me.RefCode, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@LINENUM", Me.LineNum, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@NoteWIDTH", Me.Width, lvalues, False)
            lquery = DBTable.ReplaceParameter(lquery, "@NoteTEXT", Me.Text, lvalues, True)
            Dim lcmd As System.Data.OleDb.OleDbCommand = New OleDb.OleDbCommand(lquery, lDBConnection)
            lcmd.CommandType = System.Data.CommandType.Text
            For Each lvalue In lvalues
                lcmd.Parameters.AddWithValue("?", lvalue)
            Next
            lcmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Returns the notes with FileCode "M" and RefCode "S".
    ''' </summary>
    Public Shared Function LoadSecurityMessage() As List(Of DBNotes)
        Dim lDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("FILECODE", "=", "M", "Where")
        lDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("REFCODE", "=", "S", "and")
        lDBConditionList.Add(LdbCon)
        Return DBNotes.LoadList(lDBConditionList)
    End Function

    ''' <summary>
    ''' Returns all notes with FileCode "R", whatever their RefCode.
    ''' </summary>
    Public Shared Function LoadRemarks() As List(Of DBNotes)
        Dim lDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("FILECODE", "=", "R", "Where")
        lDBConditionList.Add(LdbCon)
        Return DBNotes.LoadList(lDBConditionList)
    End Function

    ''' <summary>
    ''' Runs a Select for the conditions and merges the returned rows into one note.
    ''' </summary>
    Public Shared Function LoadAllLines(ByRef lstDBCondition As List(Of DBCondition)) As DBNotes
        Dim DBRetClass As DBNotes = New DBNotes
        Dim DBRetClassAll As DBNotes = New DBNotes
        Dim dbRetList As New List(Of DBNotes)
        Dim LDataReader As OleDb.OleDbDataReader
        Dim lret As Boolean
        Dim dbCmd As OleDb.OleDbCommand

        Dim lquery As String = ""
        Dim lDBConnection As OleDb.OleDbConnection = DBMgr.getDBConnection.DBConnection
        lret = DBRetClass.bGetQuery(DBName, lstDBCondition, lquery, "Select")
        If lret Then
            dbCmd = New OleDb.OleDbCommand(lquery, lDBConnection)
            LDataReader = dbCmd.ExecuteReader()
            While LDataReader.Read
                DBRetClass.Text = Trim(DBRetClass.Text)
                DBRetClass = New DBNotes
                DBRetClass.Initalize(LDataReader)
                dbRetList.Add(DBRetClass)
            End While
            LDataReader.Close()
        End If
        ' With several rows, the key fields come from the first row, and the texts are trimmed and
        ' joined in reader order with no separator; e.g. "abc " and " def" give "abcdef". A single
        ' row is returned as read, untrimmed. No rows give a fresh note whose RefCode is "Empty".
        If dbRetList.Count > 0 Then
            If dbRetList.Count > 1 Then
                DBRetClassAll.FileCode = dbRetList(0).FileCode
                DBRetClassAll.LineNum = dbRetList(0).LineNum
                DBRetClassAll.RefCode = dbRetList(0).RefCode
                DBRetClassAll.Width = dbRetList(0).Width
                DBRetClassAll.Text = ""
                For Each DBLine As DBNotes In dbRetList
                    DBRetClassAll.Text = DBRetClassAll.Text & Trim(DBLine.Text)
                Next
                Return DBRetClassAll
            Else
                Return dbRetList(0)
            End If
        Else
            Return DBRetClassAll
        End If

    End Function

    ''' <summary>
    ''' Builds FileCode and RefCode conditions and returns the single note Load yields.
    ''' </summary>
    Public Shared Function Load(ByRef FileCode As String, ByRef RefCode As String) As DBNotes
        Dim lDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("FILECODE", "=", FileCode, "Where")
        lDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("REFCODE", "=", RefCode, "and")
        lDBConditionList.Add(LdbCon)
        Return DBNotes.Load(lDBConditionList)
    End Function

    ''' <summary>
    ''' Passes a fresh instance and the table name to DBTable.Load and casts the result back.
    ''' </summary>
    Public Shared Function Load(ByRef lstDBCondition As List(Of DBCondition)) As DBNotes
        Dim DBRetClass As DBNotes = New DBNotes
        Return DirectCast(DBTable.Load(lstDBCondition, DBRetClass, DBName), DBNotes)
    End Function

    ''' <summary>
    ''' Returns a new, empty note. GetNewLstDBClass likewise returns an empty list of notes.
    ''' </summary>
    Public Function GetNewDBClass() As DBNotes
        Return New DBNotes
    End Function

    Public Function GetNewLstDBClass() As List(Of DBNotes)
        Return New List(Of DBNotes)
    End Function

    ''' <summary>
    ''' List form of Load(FileCode, RefCode), returning every matching note.
    ''' </summary>
    Public Shared Function LoadList(ByRef FileCode As String, ByRef RefCode As String) As List(Of DBNotes)
        Dim lDBConditionList As New List(Of DBCondition)
        Dim LdbCon As DBCondition
        LdbCon = New DBCondition("FILECODE", "=", FileCode, "Where")
        lDBConditionList.Add(LdbCon)
        LdbCon = New DBCondition("REFCODE", "=", RefCode, "and")
        lDBConditionList.Add(LdbCon)
        Return DBNotes.LoadList(lDBConditionList)
    End Function

    ''' <summary>
    ''' DBTable.LoadList fills the list using a fresh instance and the table name, and the result is
    ''' cast to a list of notes.
    ''' </summary>
    Public Shared Function LoadList(ByVal lstDBCondition As List(Of DBCondition)) As List(Of DBNotes)
        Dim DBRetClass As DBNotes = New DBNotes
        Return DirectCast(DBTable.LoadList(lstDBCondition, DBRetClass, DBName), List(Of DBNotes))
    End Function
#End Region
End Class
