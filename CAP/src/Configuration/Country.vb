' Reads one country's price display, rounding and drawer settings from the COUNTRY.SET text file
' in the data folder, choosing the country whose number matches the Country ID in Common. The
' constructor reads the file a line at a time and hands each line, with the reader, to GetValues.
' Inside the matching [Country] section, GetValues pulls further lines from the same reader. It
' returns True when that section ends, which stops the constructor. With no file or no matching
' section, the values keep their defaults.
Namespace Configuration
Public Class Country
    Private Property pName As String
    Public ReadOnly Property Name As String
        Get
            Return pName
        End Get
    End Property
    Private Property pID As Integer
    Public ReadOnly Property ID As Integer
        Get
            Return pID
        End Get
    End Property
    Private Property pTaxInPrice As Boolean
    Public ReadOnly Property TaxInPrice As Boolean
        Get
            Return pTaxInPrice
        End Get
    End Property
    Private Property pRound As Boolean
    Public ReadOnly Property Round As Boolean
        Get
            Return pRound
        End Get
    End Property
    Private Property pRoundTo As Integer
    Public ReadOnly Property RoundTo As Integer
        Get
            Return pRoundTo
        End Get
    End Property
    Private Property pDrawerCount As String
    Public ReadOnly Property DrawerCount As String
        Get
            Return pDrawerCount
        End Get
    End Property
    Private Property Found As Boolean
    Public Sub New()
        Try
            ' Calling Instance here loads Common first if nothing has done so yet.
            pID = Common.Instance().Country
            Dim dbLoc As String = Global.CAP.Configuration.DatabaseSettings.GetDatabaseSetting.DataPath & "\COUNTRY.SET"

            ' A missing file is not an error: every property keeps its default value.
            If System.IO.File.Exists(dbLoc) Then
                Dim sr As System.IO.StreamReader
                sr = System.IO.File.OpenText(dbLoc)
                Try
                    Found = False
                    Dim line As String
                    Do
                        line = sr.ReadLine
                        If Not line Is Nothing Then
                            If GetValues(line, sr) Then
                                Exit Do
                            End If
                        End If
                    Loop While Not line Is Nothing
                Finally
                    ' Closes the reader however the loop ends.
                    sr.Close()
                End Try
            End If
        Catch ex As Exception
            MsgBox("Error in Country New: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The reader is passed by reference, so lines read here are consumed and never reach the
    ''' constructor's loop. Returns False for other lines and on any error, which is shown before
    ''' parsing moves on.
    ''' </summary>
    Private Function GetValues(line As String, ByRef sr As System.IO.StreamReader) As Boolean
        Try
            Dim Found As Boolean = False
            If Not Trim(line) = "" Then
                ' A name line for the matching country only counts if it comes before that
                ' country's section ends, because the constructor stops there.
                If line.StartsWith("[CountryNumber]") Then
                    line = line.Substring(15)
                    Dim comp As New List(Of String)
                    Dim tmp() As String = line.Split(New String() {"["}, StringSplitOptions.None)
                    For Each s As String In tmp
                        If Not s Is "" Then
                            comp.Add(s)
                        End If
                    Next
                    If comp.Count > 1 Then
                        ' ID is an Integer, so the string piece is converted to a number for the
                        ' comparison. A non-numeric piece throws and lands in the Catch below.
                        If comp(0) = ID Then
                            tmp = line.Split(New String() {"]"}, StringSplitOptions.None)
                            comp.Clear()
                            For Each s As String In tmp
                                If Not s Is "" Then
                                    comp.Add(s)
                                End If
                            Next
                            If comp.Count > 1 Then
                                pName = comp(1)
                            End If
                        End If
                    End If
                ElseIf line.StartsWith("[Country]") Then
                    line = line.Substring(9)
                    ' CInt throws on a non-numeric header; the Catch below shows it and the line
                    ' is skipped.
                    If CInt(line) = ID Then
                        While Not Found
                            line = sr.ReadLine
                            If line Is Nothing Then
                                Exit While
                            End If
                            If line.StartsWith("[Include Tax in Displayed Price]") Then
                                line = line.Substring(32)
                                ' Any value other than an exact "N" counts as yes, while Round
                                ' below needs an exact "Y".
                                If line = "N" Then
                                    pTaxInPrice = False
                                Else
                                    pTaxInPrice = True
                                End If
                            ElseIf line.StartsWith("[Round]") Then
                                line = line.Substring(7)
                                If line = "Y" Then
                                    pRound = True
                                Else
                                    pRound = False
                                End If
                            ElseIf line.StartsWith("[Round To]") Then
                                line = line.Substring(10)
                                ' Uses implicit conversion: "[Round To]5" leaves "5" and sets
                                ' RoundTo to 5.
                                pRoundTo = line
                            ElseIf line.StartsWith("[DrawerCount]") Then
                                line = line.Substring(13)
                                pDrawerCount = line
                            ElseIf line.StartsWith("[Country]") Then
                                ' The next country's header ends the section and is consumed. At
                                ' end of file Found stays False, and the constructor's loop then
                                ' ends on the Nothing line.
                                Found = True
                            End If
                        End While
                    End If
                End If
            End If
            Return Found
        Catch ex As Exception
            MsgBox("Error in Country File: " & ex.Message)
            Return False
        End Try
    End Function
End Class
End Namespace
