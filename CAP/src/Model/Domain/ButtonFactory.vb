' Flattens a ButtonBG and a ButtonCaption into one object holding the three background image paths
' plus font, caption and image.
Namespace Model.Domain
Public Class ButtonFactory

    Public Property BG() As String
    Public Property HoverBG() As String
    Public Property ClickBG() As String

    Public Property FontProperties() As DomainModel.Font
    Public Property Caption() As String
    Public Property Image() As String

    Public Sub New(Background As DomainModel.Buttons.ButtonBG, _
                   ButtonCaption As ButtonCaption)
        ' A failure, such as a Nothing argument raising NullReferenceException, is shown in a
        ' message box; properties set before it keep their values.
        Try
            Me.BG = Background.BGImageLocation
            Me.HoverBG = Background.BGHoverLoaction
            Me.ClickBG = Background.BGClickLocation
            Me.FontProperties = ButtonCaption.FontProperties
            Me.Caption = ButtonCaption.Caption
            Me.Image = ButtonCaption.ImageLocation
        Catch ex As Exception
            MsgBox("Error in ButtonFactory new" & ex.Message & vbNewLine & ButtonCaption.Caption)
        End Try
    End Sub
End Class
End Namespace
