' Holds the server, user name, password and data path for report uploading in one shared instance
' that Instance creates on first access. Nothing here fills the properties, so they stay Nothing
' until callers set them, and values set by one caller are seen by every other.
Namespace Configuration
Public Class ReportsUploaderConfiguration
    Private Const msRegistryApp As String = "CAP Settings"
    Private Const msRegistrySection As String = ""

    Public Property Server() As String
    Public Property UserName() As String
    Public Property Password() As String

    Public Property Datapath() As String



    Private Shared mReportsUploaderConfiguration As ReportsUploaderConfiguration
    
    Private Sub New()
        
    End Sub
    Public Shared ReadOnly Property Instance() As ReportsUploaderConfiguration
        Get
            If mReportsUploaderConfiguration Is Nothing Then
                mReportsUploaderConfiguration = New ReportsUploaderConfiguration
            End If

            Return mReportsUploaderConfiguration
        End Get
    End Property
    Public Sub Save()
        
    End Sub


End Class
End Namespace
