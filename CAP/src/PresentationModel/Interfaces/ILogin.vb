Namespace PresentationModel.Interfaces
Public Interface ILogin
    ReadOnly Property SalesCode As String
    ReadOnly Property Password As String

    ''' <summary>
    ''' Expired is write-only, so the view is told and never asked.
    ''' </summary>
    WriteOnly Property Expired As Boolean

    'only set true when the view's code has decluded the login valid 
    Property ValidLogin As Boolean

End Interface
End Namespace
