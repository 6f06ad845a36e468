' Write-only text setters that fill the report form's title and its captions for station, sales
' code, time range and print.
Namespace PresentationModel.Interfaces
Public Interface ICashDrawerReportLoad
    WriteOnly Property Title As String
    WriteOnly Property Station As String
    WriteOnly Property SalesCode As String
    WriteOnly Property AllDay As String
    WriteOnly Property SelectTime As String
    WriteOnly Property Start As String
    WriteOnly Property EndT As String
    WriteOnly Property Print As String
End Interface
End Namespace
