Imports System.Globalization
Imports CAP.PresentationModel.Interfaces.Utilities

''' <summary>
''' One task's schedule in AutoScheduler.xml (format in SettingsFiles.vb). DaysofWeek is keyed by the
''' English day names (DayOfWeek.ToString()); LastRun is when CheckSchedule last found the task due.
''' </summary>
Public Class ScheduleSettings
    Implements IScheduleSettings

    Public Property TaskName As String Implements IScheduleSettings.TaskName
    Public Property StartTime As TimeSpan Implements IScheduleSettings.StartTime
    Public Property EndTime As TimeSpan Implements IScheduleSettings.EndTime
    Public Property Interval As TimeSpan Implements IScheduleSettings.Interval
    ''' <summary>
    ''' Starts empty, so a task missing from the file has no enabled days, and CheckSchedule's
    ''' TryGetValue then rejects every day.
    ''' </summary>
    Public Property DaysofWeek As New Dictionary(Of String, Boolean) Implements IScheduleSettings.DaysofWeek
    Public Property Message As String Implements IScheduleSettings.Message
    ''' <summary>
    ''' Not part of IScheduleSettings. Nothing means the task has not run yet, so CheckSchedule
    ''' skips the interval test on the first due check.
    ''' </summary>
    Public Property LastRun As Date?

    ''' <summary>The task's schedule; a task the file doesn't hold has no day enabled.</summary>
    Public Shared Function Load(ByVal taskName As String) As ScheduleSettings
        Dim result As New ScheduleSettings With {.TaskName = taskName}
        ' SettingsFiles.Load returns an empty root when the file is missing, so FindTask gives
        ' Nothing and the Message branch runs instead of throwing.
        Dim task As XElement = FindTask(SettingsFiles.Load(CAP.Constants.Constants.AutoScheduleFile, "AutoScheduler"), taskName)
        If task Is Nothing Then
            result.Message = "No schedule for " & taskName & " in " & SettingsFiles.FilePath(CAP.Constants.Constants.AutoScheduleFile)
            Return result
        End If
        ' Span throws if StartTime, EndTime or Interval is missing or unparseable, because Text
        ' returns "" and TimeSpan.Parse rejects it.
        result.StartTime = SettingsFiles.Span(task, "StartTime")
        result.EndTime = SettingsFiles.Span(task, "EndTime")
        result.Interval = SettingsFiles.Span(task, "Interval")
        If task.Element("Days") IsNot Nothing Then
            For Each day As XElement In task.Element("Days").Elements()
                ' Each child of Days becomes a key named after its element. Flag re-reads the
                ' first child with that name, so repeated day elements all take the first one's
                ' value; for example <Monday> TRUE </Monday> gives True.
                result.DaysofWeek(day.Name.LocalName) = SettingsFiles.Flag(task.Element("Days"), day.Name.LocalName)
            Next
        End If
        If SettingsFiles.Text(task, "LastRun") <> "" Then
            ' Parsed with the invariant culture so it reads back the "s" format Save writes
            ' (yyyy-MM-ddTHH:mm:ss).
            result.LastRun = Date.Parse(SettingsFiles.Text(task, "LastRun"), CultureInfo.InvariantCulture)
        End If
        Return result
    End Function

    ''' <summary>Writes this task into AutoScheduler.xml, keeping the other tasks there.</summary>
    Public Sub Save()
        Dim root As XElement = SettingsFiles.Load(CAP.Constants.Constants.AutoScheduleFile, "AutoScheduler")
        Dim old As XElement = FindTask(root, TaskName)
        ' Only the first matching task is removed. The rebuilt one is appended, so this task moves
        ' to the end and the other Task elements stay as they were.
        If old IsNot Nothing Then old.Remove()
        Dim days As New XElement("Days")
        For Each entry In DaysofWeek
            ' A Boolean content value is written as "true" or "false", which Flag reads back.
            days.Add(New XElement(entry.Key, entry.Value))
        Next
        Dim task As New XElement("Task", New XAttribute("Name", TaskName),
            New XElement("StartTime", SettingsFiles.SpanText(StartTime)),
            New XElement("EndTime", SettingsFiles.SpanText(EndTime)),
            New XElement("Interval", SettingsFiles.SpanText(Interval)), days)
        ' Left out when Nothing, so Load also leaves LastRun as Nothing.
        If LastRun.HasValue Then task.Add(New XElement("LastRun", LastRun.Value.ToString("s", CultureInfo.InvariantCulture)))
        root.Add(task)
        ' The whole file is rewritten from the root loaded above.
        root.Save(SettingsFiles.FilePath(CAP.Constants.Constants.AutoScheduleFile))
    End Sub

    Private Shared Function FindTask(ByVal root As XElement, ByVal taskName As String) As XElement
        ' Exact, case-sensitive match on the Name attribute, and the first match wins.
        Return root.Elements("Task").FirstOrDefault(Function(t) CStr(t.Attribute("Name")) = taskName)
    End Function
End Class
