Namespace Model.Domain
Public Enum ItemSearchResult
    ItemFound
    ItemNotFound
End Enum

''' <summary>
''' With no explicit values, Success is 0, so an unassigned result reads as Success.
''' </summary>
Public Enum LayawayLoadResult
    Success
    Layaway_Load_Error
    Layaway_Not_Configured
    Customer_Not_Selected
End Enum
End Namespace
