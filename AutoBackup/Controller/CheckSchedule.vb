''' <summary>
''' Asked by the tray program once a minute whether a task is due.
''' </summary>
Public Class CheckSchedule
    ''' <summary>
    ''' True when today is enabled in the task's schedule, now lies between StartTime and EndTime and
    ''' Interval has passed since the last run; the run is then recorded in AutoScheduler.xml.
    ''' </summary>
    Public Shared Function CheckSchedule(ByVal taskName As String) As Boolean
        Dim schedule As ScheduleSettings = ScheduleSettings.Load(taskName)
        Dim current As Date = Date.Now
        Dim dayEnabled As Boolean
        If Not schedule.DaysofWeek.TryGetValue(current.DayOfWeek.ToString(), dayEnabled) OrElse Not dayEnabled Then Return False
        If current.TimeOfDay < schedule.StartTime OrElse current.TimeOfDay > schedule.EndTime Then Return False
        If schedule.LastRun.HasValue AndAlso current - schedule.LastRun.Value < schedule.Interval Then Return False
        schedule.LastRun = current
        schedule.Save()
        Return True
    End Function
End Class
