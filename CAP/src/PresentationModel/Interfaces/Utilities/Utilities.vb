' Settings contracts for utility screens: database connection details, FTP transfer settings, and
' a scheduled task with start, end, interval and per-day flags. The FTP and schedule views also
' take a write-only Message for feedback.
Imports CAP.Configuration

Namespace PresentationModel.Interfaces.Utilities
    Public Interface IDatabaseSettings
        Property Server() As String
        Property DBName() As String
        Property Datapath() As String
        Property Station() As Integer
        Property UserName() As String
        Property Password() As String
        Property MessageToUser() As String
    End Interface

    Public Interface IFTPSettings
        Property Server() As String
        Property UserName() As String
        Property Password() As String
        Property Port() As Integer
        Property Directory() As String
        Property Protocol() As String

        WriteOnly Property Message() As String
    End Interface

    Public Interface IScheduleSettings
        Property TaskName() As String
        Property StartTime() As TimeSpan
        Property EndTime() As TimeSpan
        Property Interval() As TimeSpan
        ''' <summary>
        ''' Keyed by a string with a Boolean per key; the key format is set by whoever fills the
        ''' dictionary.
        ''' </summary>
        Property DaysofWeek() As Dictionary(Of String, Boolean)

        WriteOnly Property Message() As String
    End Interface
End Namespace
