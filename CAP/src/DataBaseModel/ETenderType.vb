Namespace DataBaseModel
''' <summary>
''' Tender type codes as DBTender.Type stores them: 0 is the charge to the customer's account.
''' </summary>
Public Enum ETenderType
    CHECK_OUT = 0
End Enum
End Namespace
