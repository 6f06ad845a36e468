Namespace DomainModel
Public Class Font
    Public Property Type As String
    Public Property Size As Single
    Public Property Color As List(Of Integer)
    Public Property Emphasis As List(Of String)

    Public Sub New(sType As String, sSize As String, sColor As List(Of Integer), sEmphasis As List(Of String))
        Me.Type = sType
        ' CShort rounds half to even, so "10.5" gives 10 and "11.5" gives 12, and non-numeric text
        ' throws.
        Me.Size = CShort(sSize)
        Me.Color = sColor
        Me.Emphasis = sEmphasis
    End Sub
    Public Sub New()

    End Sub
End Class
End Namespace
