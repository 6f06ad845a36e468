Namespace DomainModel
Public Class Font
    Public Property Type As String
    Public Property Size As Single
    Public Property Color As List(Of Integer)
    Public Property Emphasis As List(Of String)

    Public Sub New(sType As String, sSize As String, sColor As List(Of Integer), sEmphasis As List(Of String))
        Me.Type = sType
        ' CSng keeps the fractional part, so "10.5" gives 10.5, and non-numeric text throws.
        Me.Size = CSng(sSize)
        Me.Color = sColor
        Me.Emphasis = sEmphasis
    End Sub
    Public Sub New()

    End Sub
End Class
End Namespace
