' Reads a comma-separated file of item IDs and quantities and adds each line to Sale. The
' constructor parses the file and immediately calls Import, so creating a SaleImport already adds
' the items.
Imports System.IO

Namespace Model.Domain
Public Class SaleImport

    Public Property lstImportLine As List(Of ImportLine)

    Sub New(psFileName As String)
        Dim lstImports As String() = IO.File.ReadAllLines(psFileName)
        lstImportLine = New List(Of ImportLine)
        For Each sline In lstImports
            Dim line = Split(sline, ",")
            If line.Length > 0 Then
                Dim sID As String = line(0)
                Dim dQty As Decimal
                ' A missing or unparsable quantity falls back to 1. For example, "A12,2.5" gives
                ' 2.5 and "A12" gives 1.
                If line.Length < 2 OrElse Not Decimal.TryParse(line(1), dQty) Then dQty = 1
                lstImportLine.Add(New ImportLine(sID, dQty))
            End If
        Next
        ' Items are added during construction.
        Import()
    End Sub

    Sub Import()
        For Each line In lstImportLine
            Sale.AddItem(line.ID, line.Qty, False)
        Next
    End Sub

End Class

Public Class ImportLine
    Public Property ID As String
    Public Property Qty As Decimal

    Sub New(pID As String, pQty As Decimal)
        ID = pID
        Qty = pQty
    End Sub

End Class
End Namespace
