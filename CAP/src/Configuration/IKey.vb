Namespace Configuration
''' <summary>
''' Each member is a read-write string property that implementers must supply.
''' </summary>
Public Interface IKey
    Property Caption As String
    Property IconPath As String
    Property ItemSL As String
End Interface

Public Enum HotKeyDirection
    First
    Last
    NextSet
    Previous
End Enum
End Namespace
