' Simple hot key grouping types; a HotKeySet points at the container's HK tree.
Namespace Configuration
    Public Class HotKeyGroup
        Public Property Caption As String
        Public Property Color As String
        Public Property lstHotKey As New List(Of Configuration.HotKey)
    End Class
    Public Class HotKeySet
        Public Property lstHotKeyGroup As Configuration.HK
        Sub New()
            ' Captures the HK current at construction.
            lstHotKeyGroup = KeyContainer.Instance().HotKeys
        End Sub


    End Class
End Namespace
