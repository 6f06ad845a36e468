Imports PdfSharp.Fonts

Namespace Model.Domain
    ''' <summary>
    ''' PDFsharp 6's core build finds no fonts on Linux by itself. This serves the machine's own
    ''' fonts: fontconfig's fc-match names the TrueType file that best matches the family and
    ''' style, and that file's path is the face name PDFsharp hands back to GetFont.
    ''' </summary>
    Public Class MachineFontResolver
        Implements IFontResolver

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim pattern As String = familyName & ":fontformat=TrueType" & If(bold, ":bold", "") & If(italic, ":italic", "")
            Using fcMatch As Process = Process.Start(New ProcessStartInfo("fc-match", "-f %{file} """ & pattern & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                Return New FontResolverInfo(fcMatch.StandardOutput.ReadToEnd())
            End Using
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return IO.File.ReadAllBytes(faceName)
        End Function
    End Class
End Namespace
