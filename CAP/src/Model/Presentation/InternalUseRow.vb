' Builds code and label pairs from the intuse.cap text file in the configured data path, one pair
' per line. A missing file gives an empty list.
Namespace Model.Presentation
Public Class InternalUseRow
    Public Property Code As String
    Public Property Label As String

    Public Sub New(ByVal pCode As String, ByVal pLabel As String)
        Code = pCode
        Label = pLabel
    End Sub
    Public Shared Function GetInternalUses() As List(Of InternalUseRow)
        Dim list As List(Of InternalUseRow) = New List(Of InternalUseRow)

        Dim filepath As String = CAP.Configuration.DatabaseSettings.GetDatabaseSetting.DataPath + "\" + "intuse.cap"
        If System.IO.File.Exists(filepath) Then
            Dim datafile As String()
            datafile = IO.File.ReadAllLines(filepath)

            For Each line In datafile
                ' For a line "A]B[C]D", splitting on "]" gives A, B[C and D, so the label is D and
                ' the code is B. Each line needs at least two "]" or the indexing throws.
                Dim splitline() = Split(line, "]")

                Dim parta As String = splitline(2)

                Dim partc() = Split(splitline(1), "[")
                Dim partb As String = partc(0)

                list.Add(New InternalUseRow(partb, parta))

            Next
        End If


        Return list
    End Function

End Class
End Namespace
