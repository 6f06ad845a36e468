' Holds a button's font, caption text and optional image path. The image path is kept only when a
' file exists there and is otherwise stored as Nothing, so ImageLocation yields either an existing
' file or Nothing.
Imports CAP.Model.Domain
Imports CAP.Utilities.Utilities

Namespace Model.Domain
Public Class ButtonCaption
    Public Property FontProperties() As DomainModel.Font
    Public Property Caption() As String
    Private Property Image() As String
    Public Property ImageLocation() As String
        Get
            Return Me.Image
        End Get
        Set(ByVal value As String)
            If IO.File.Exists(value) Then
                Me.Image = value
            Else
                Me.Image = Nothing
            End If
        End Set
    End Property

    Public Sub New(ByVal FontValue As DomainModel.Font, _
                   ByVal CaptionValue As String, _
                   ByVal ImageValue As String)
        ' An exception is shown in a message box together with the caption, and the object keeps
        ' whatever was assigned before it.
        Try
            Me.FontProperties = FontValue
            Me.Caption = CaptionValue
            Me.ImageLocation = ImageValue
        Catch ex As Exception
            MsgBox("Error in ButtonCaption new" & ex.Message & vbNewLine & CaptionValue)
        End Try
    End Sub
    Public Sub New()
    End Sub
End Class
End Namespace
