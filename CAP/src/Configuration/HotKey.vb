' Holds one parsed hot key entry; HotKeyFactory.CreateHotKey fills all five properties from one
' bracket-delimited text line.
Namespace Configuration
Public Class HotKey
    Implements IKey
    Public Property Caption As String Implements IKey.Caption
    Public Property IconPath As String Implements IKey.IconPath
    Public Property ItemSL As String Implements IKey.ItemSL
    Public Property IDSelect As String
    Public Property LinkSet As String
End Class
End Namespace
