Imports System.IO

Namespace DomainModel.Buttons
Public Class ButtonBG
    Private Property BGImage As String
    ''' <summary>
    ''' Verifies the location and sets the BGImage if the image exists
    ''' </summary>
    Public Property BGImageLocation As String
        Get
            Return BGImage
        End Get
        Set(value As String)
            ' File.Exists returns False instead of throwing for Nothing, empty or inaccessible
            ' paths, so a missing image makes the getter return Nothing.
            If File.Exists(value) Then
                BGImage = value
            Else
                BGImage = Nothing
            End If
        End Set
    End Property

    Private Property BGHover As String
    ''' <summary>
    ''' Verifies the location and sets the BGHover if the image exists
    ''' </summary>
    Public Property BGHoverLoaction As String
        Get
            Return BGHover
        End Get
        Set(value As String)
            ' The same rule as BGImageLocation applies.
            If File.Exists(value) Then
                BGHover = value
            Else
                BGHover = Nothing
            End If


        End Set
    End Property

    Private Property BGClick As String
    ''' <summary>
    ''' Verifies the location and sets the BGClick if the image exists
    ''' </summary>
    Public Property BGClickLocation As String
        Get
            Return BGClick
        End Get
        Set(value As String)
            If File.Exists(value) Then
                BGClick = value
            Else
                BGClick = Nothing
            End If
        End Set
    End Property


    Public Sub New(BG As String, Hover As String, Click As String)
        ' Each setter runs independently, so one missing file clears only its own path.
        Try
            Me.BGImageLocation = BG
            Me.BGHoverLoaction = Hover
            Me.BGClickLocation = Click
        Catch ex As Exception
            MsgBox("Error in ButtonBG new" + ex.Message + vbCrLf + BG)
        End Try
    End Sub

    ''' <summary>
    ''' All three paths stay Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
End Namespace
