' Shared string constants for the settings app name, the schedule, backup, registration and
' names-added files, an interface label and EDC.
Namespace Constants
Public Class Constants
    Public Const AppName As String = "CAP Settings"
    Public Const AutoScheduleFile As String = "AutoScheduler.xml"
    Public Const AutoBackupFile As String = "AutoBackup.xml"
    Public Const GoSoftInterface As String = "GoSoft Interface"
    Public Const RegistrationFile As String = "usajili.xml"
    Public Const NamesAddedFile As String = "NamesAdded.txt"

    Public Const EDC As String = "EDC"

End Class
End Namespace
