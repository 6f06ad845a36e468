Namespace Model.Domain
''' <summary>
''' Outcome of an unzip; Success is its only defined value.
''' </summary>
Public Enum UnzipResponse
    Success
End Enum
End Namespace
