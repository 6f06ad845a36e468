''' <summary>
''' Used when updating with a DB.
''' </summary>
Public Class SQLElement
    Public Property Field As String
    Public Property Value As String
End Class
