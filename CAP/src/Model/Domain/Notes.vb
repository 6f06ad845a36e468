' Reads and writes note rows through DBNotes, where each row is keyed by a one-character file code
' and a reference code. Each loader builds a DBCondition list (REFCODE with "Where", FILECODE with
' "And", and sometimes an "ORDER BY") and passes it to DBNotes. Results come back as Notes objects
' or trimmed strings. LoadCityTaxes instead parses one kind of note text into a lookup of names
' and rates. Save and Delete copy the current fields onto a fresh DBNotes, so those fields must
' identify the stored row.
Imports CAP.Model.Domain

Namespace Model.Domain
''' <summary>
''' Holds the additional descriptive information for items
''' </summary>
Public Class Notes

    ''' <summary>
    ''' The File Code for the line
    ''' </summary>
    Public Property FileCode As Char

    ''' <summary>
    ''' Reference to the original item
    ''' </summary>
    Public Property ReferenceCode As String

    ''' <summary>
    ''' Index of the note
    ''' </summary>
    Public Property LineNumber As String

    ''' <summary>
    ''' Display width of note
    ''' </summary>
    Public Property Width As Integer

    ''' <summary>
    ''' The text of the note
    ''' </summary>
    Public Property Text As String


    ''' <summary>
    ''' Reads the notes with reference "1" and file code "a" and reads their text as tokens that
    ''' alternate between a name and a rate. For example, "CityA 0.015" on one line and "CityB 0.02"
    ''' on the next give CityA→0.015 and CityB→0.02. When a name repeats, its first rate is kept. An
    ''' odd token count or a rate that CDec cannot parse raises an exception. That shows a message
    ''' box, and the method returns the entries added so far.
    ''' </summary>
    Public Shared Function LoadCityTaxes() As Dictionary(Of String, Decimal)

        Dim Conditions As New List(Of DBCondition)
        Dim c As New DBCondition("REFCODE", "=", "1", "Where")
        Dim n As List(Of DBNotes)

        Dim cityTaxes As New Dictionary(Of String, Decimal)
        Try
            Conditions.Add(c)
            c = New DBCondition("FILECODE", "=", "a", "And")
            Conditions.Add(c)
            n = DBNotes.LoadList(Conditions)

            For Each note As DBNotes In n
                If note.FileCode = "a" Then
                    Dim rowItems() As String = note.Text.Split(ControlChars.Lf)

                    Dim rows As New List(Of String)
                    Dim lst As New List(Of String)
                    For Each row In rowItems
                        If row <> "" Then
                            rows.Add(row)
                        End If
                    Next
                    For Each row In rows
                        ' Splitting on single spaces leaves an empty entry for each extra space,
                        ' and the check below drops those entries.
                        rowItems = row.Split(Chr(32))
                        For Each item In rowItems
                            If item <> "" Then
                                lst.Add(item)

                            End If
                        Next

                    Next
                    ' The flat token list replaces the line list, so the loop below pairs tokens
                    ' even when a name and its rate sit on different lines.
                    rows = lst
                    ' The rows.Count bound is read once when the loop starts. Adding 1 to i inside
                    ' the loop skips each name's rate token, also when the name was already added.
                    For i As Integer = 0 To rows.Count - 1
                        If Not cityTaxes.ContainsKey(rows(i)) Then
                            cityTaxes.Add(rows(i), CDec(rows(i + 1)))
                        End If
                        i = i + 1
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("Error in LoadCityTaxes: " & ex.Message)
        End Try
        Return cityTaxes
    End Function

    ''' <summary>
    ''' Reads the customer's notes (file code "N", reference code the account code), joins their
    ''' lines in line order and copies the DBNotes fields into a new Notes object.
    ''' </summary>
    Shared Function LoadCustomerNotes(ByVal ARCode As String) As Notes
        Dim Conditions As New List(Of DBCondition)
        Dim c As New DBCondition("REFCODE", "=", ARCode, "Where")
        Conditions.Add(c)
        Conditions.Add(New DBCondition("FILECODE", "=", "N", "And"))
        Conditions.Add(New DBCondition("LINENUM", "", "", "ORDER BY"))
        Dim n1 As DBNotes = DBNotes.LoadAllLines(Conditions)

        With n1
            Dim n As New Notes
            n.FileCode = .FileCode
            n.ReferenceCode = .RefCode
            n.LineNumber = .LineNum
            n.Width = .Width
            n.Text = .Text
            Return n
        End With
    End Function

    Public Shared Function LoadMNotes(ByVal Num As Integer) As String
        Return LoadNotes("M", Num)
    End Function

    Public Shared Function LoadItemNotes(item As DBInventory) As Notes
        Dim Conditions As New List(Of DBCondition)
        ' The item's SL is packed with sSLPack both here and in the fallback below, so a note
        ' saved from the fallback object uses the same key that this query looks up.
        Dim c As New DBCondition("REFCODE", "=", DBInventory.sSLPack(item.SL), "Where")
        Conditions.Add(c)
        c = New DBCondition("FILECODE", "=", "i", "And")
        Conditions.Add(c)

        Dim n1 As DBNotes = DBNotes.Load(Conditions)
        Dim n As New Notes
        With n
            ' When no row exists, the method returns a blank note with file code "i", line "1" and
            ' width 80, so the caller can fill in the text and Save it as the item's note.
            If n1.InDatabaseStatus = DBTable.RecordInDatabaseStatus.RecordInDatabase Then
                .FileCode = n1.FileCode
                .LineNumber = n1.LineNum
                .ReferenceCode = n1.RefCode
                .Text = n1.Text
                .Width = n1.Width
            Else
                .FileCode = "i"
                .LineNumber = 1
                .ReferenceCode = DBInventory.sSLPack(item.SL)
                .Text = ""
                .Width = 80
            End If


        End With
        Return n
    End Function

    ''' <summary>
    ''' The numeric reference is passed straight to the REFCODE condition, and the stored text comes
    ''' back with its surrounding spaces trimmed.
    ''' </summary>
    Public Shared Function LoadNotes(ByVal val As String, ByVal Num As Integer) As String
        Dim Conditions As New List(Of DBCondition)
        Dim c As New DBCondition("REFCODE", "=", Num, "Where")
        Conditions.Add(c)
        c = New DBCondition("FILECODE", "=", val, "And")
        Conditions.Add(c)

        Dim n1 As DBNotes = DBNotes.Load(Conditions)
        Return Trim(n1.Text)
    End Function

    Public Shared Function LoadNotes(ByVal FileCode As String, ByVal RefCode As String) As String


        Dim Conditions As New List(Of DBCondition)
        Dim c As New DBCondition("REFCODE", "=", RefCode, "Where")
        Conditions.Add(c)
        c = New DBCondition("FILECODE", "=", FileCode, "And")
        Conditions.Add(c)

        Dim n1 As DBNotes = DBNotes.Load(Conditions)
        Return Trim(n1.Text)
    End Function

    Shared Function LoadLayawayNotes() As String
        ' Resolves to LoadNotes("M", 3), so layaway notes are the "M" note with reference 3.
        Return LoadMNotes(3)
    End Function

    Sub New()
        ReferenceCode = ""
        Text = ""
        ' Assigning Nothing to a Char gives the null character, so an empty note has no real file
        ' code until one is set.
        FileCode = Nothing
        Width = 0
        LineNumber = ""
    End Sub

    ''' <summary>
    ''' A note built here always starts at line "0001" with width 80.
    ''' </summary>
    Sub New(ByVal pReference As String, ByVal pText As String, ByVal pFileCode As Char)
        ReferenceCode = pReference
        Text = pText
        FileCode = pFileCode
        Width = 80
        LineNumber = "0001"
    End Sub

    ''' <summary>
    ''' Only the five fields copied here reach the database, so any property changes must be made
    ''' before calling Save.
    ''' </summary>
    Sub Save()
        With New DBNotes
            .FileCode = Me.FileCode
            .LineNum = Me.LineNumber
            .RefCode = Me.ReferenceCode
            .Text = Me.Text
            .Width = Me.Width
            .Save()
        End With
    End Sub

    ''' <summary>
    ''' Remove acts on a new DBNotes built from these fields, so the file code, line number and
    ''' reference must match the stored row for the right row to be affected.
    ''' </summary>
    Sub Delete()
        With New DBNotes
            .FileCode = Me.FileCode
            .LineNum = Me.LineNumber
            .RefCode = Me.ReferenceCode
            .Text = Me.Text
            .Width = Me.Width
            .Remove()
        End With
    End Sub

End Class
End Namespace
