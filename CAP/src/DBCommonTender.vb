''' <summary>
''' Record class holding a tender description and the single-character EDC and Drawer values.
''' </summary>
Public Class DBCommonTender
    Inherits DBTable


#Region "Public Enum"


#End Region

    Public Property Desc As String

    Public Property EDC As Char

    Public Property Drawer As Char

End Class
