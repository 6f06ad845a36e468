Imports Xunit
Imports AutoBackupController

''' <summary>
''' Tests the automatic backup's schedule check and its configuration dialog against the environment
''' TestEnvironment.Ready prepares. Schedules are saved under the task name "AutoBackup" through
''' SaveSchedule. CheckSchedule.CheckSchedule is then expected to report the task due once per
''' interval, and never on a disabled day or outside the start-to-end window. The dialog test fills
''' frmConfiguration's controls and saves them. It then reads them back through LoadBackupSettings,
''' LoadFTPSettings and ScheduleSettings.Load, so every value must survive the round trip.
''' </summary>
Public Class AutoBackupTests
    Public Sub New()
        TestEnvironment.Ready()
    End Sub

    ''' <summary>
    ''' Enables every day of the week except today's when enabledToday is False, with a fixed
    ''' one-hour interval. For example, run on a Tuesday with False, only "Tuesday" is unchecked. It
    ''' returns the saved instance so a test can change it further.
    ''' </summary>
    Private Shared Function SaveSchedule(ByVal enabledToday As Boolean, ByVal startTime As TimeSpan, ByVal endTime As TimeSpan) As ScheduleSettings
        Dim schedule As New ScheduleSettings With {.TaskName = "AutoBackup", .StartTime = startTime, .EndTime = endTime, .Interval = TimeSpan.FromHours(1)}
        For Each name As String In [Enum].GetNames(GetType(DayOfWeek))
            schedule.DaysofWeek(name) = enabledToday OrElse name <> Date.Now.DayOfWeek.ToString()
        Next
        schedule.Save()
        Return schedule
    End Function

    <Fact>
    Public Sub ScheduleIsDueOncePerInterval()
        ' A window from 0:00 to 24:00 means the time of day never rules the task out, so only the
        ' interval decides. The first check is due and the one straight after is expected not to
        ' be.
        Dim schedule = SaveSchedule(True, TimeSpan.Zero, TimeSpan.FromDays(1))
        Assert.True(CheckSchedule.CheckSchedule("AutoBackup"))
        Assert.False(CheckSchedule.CheckSchedule("AutoBackup"))
        schedule = ScheduleSettings.Load("AutoBackup")
        ' Moving the last run two hours back is more than the one-hour interval, which makes the
        ' task due again.
        schedule.LastRun = Date.Now.AddHours(-2)
        schedule.Save()
        Assert.True(CheckSchedule.CheckSchedule("AutoBackup"))
        Assert.False(CheckSchedule.CheckSchedule("Another task"))
    End Sub

    <Fact>
    Public Sub ScheduleIsNotDueOnADisabledDayOrOutsideItsWindow()
        SaveSchedule(False, TimeSpan.Zero, TimeSpan.FromDays(1))
        Assert.False(CheckSchedule.CheckSchedule("AutoBackup"))
        ' These two windows are an hour ahead of now and end an hour before now, so today is
        ' enabled but the current time falls outside both.
        Dim later As TimeSpan = Date.Now.TimeOfDay.Add(TimeSpan.FromHours(1))
        SaveSchedule(True, later, later.Add(TimeSpan.FromMinutes(1)))
        Assert.False(CheckSchedule.CheckSchedule("AutoBackup"))
        Dim earlier As TimeSpan = Date.Now.TimeOfDay.Subtract(TimeSpan.FromHours(1))
        SaveSchedule(True, earlier.Subtract(TimeSpan.FromMinutes(1)), earlier)
        Assert.False(CheckSchedule.CheckSchedule("AutoBackup"))
    End Sub

    <Fact>
    Public Sub ConfigurationDialogSavesWhatTheTimerLoads()
        Using dialog As New AutoBackup.frmConfiguration()
            dialog.txtServer.Text = "localhost" : dialog.numPort.Value = 2121 : dialog.txtDirectory.Text = "/pos/"
            dialog.cboProtocol.SelectedItem = "SFTP" : dialog.txtUserName.Text = "pos" : dialog.txtPassword.Text = "secret"
            dialog.txtFolders.Lines = {"/data/a", "/data/b"} : dialog.chkZip.Checked = True : dialog.chkOffsite.Checked = True
            dialog.txtOnSiteDirectory.Text = "/backup" : dialog.txtStartTime.Text = "01:30" : dialog.txtEndTime.Text = "05:00"
            ' The text "1.00:00" is expected to load back as an Interval of one day.
            dialog.txtInterval.Text = "1.00:00"
            dialog.chkDays("Monday").Checked = True
            Assert.True(dialog.Save())
        End Using

        Dim backup As New AutoBackup.BackupSettings
        Dim iBackup As CAP.PresentationModel.Interfaces.Backup.IBackup = backup
        ' The loaders fill the object they are handed. Assert.Same checks that the variable still
        ' refers to that same object afterwards.
        Dim loadBackup As New LoadBackupSettings(iBackup)
        Assert.Same(backup, iBackup)
        Assert.Equal({"/data/a", "/data/b"}, backup.lstFiles)
        Assert.True(backup.Zip AndAlso backup.Offsite AndAlso Not backup.Onsite)
        Assert.Equal("/backup", backup.OnSiteDirectory)

        Dim ftp As New AutoBackup.MockFTPSettings
        Dim iFtp As CAP.PresentationModel.Interfaces.Utilities.IFTPSettings = ftp
        Dim isFtp As Boolean = True
        ' isFtp starts True and is expected to come back False, because the saved protocol is
        ' SFTP.
        Dim loadFtp As New LoadFTPSettings(iFtp, isFtp)
        Assert.Same(ftp, iFtp)
        Assert.Equal({"localhost", "pos", "secret", "/pos/", "SFTP"}, {ftp.Server, ftp.UserName, ftp.Password, ftp.Directory, ftp.Protocol})
        Assert.Equal(2121, ftp.Port)
        Assert.False(isFtp)

        Dim schedule = ScheduleSettings.Load("AutoBackup")
        Assert.Equal(New TimeSpan(1, 30, 0), schedule.StartTime)
        Assert.Equal(TimeSpan.FromDays(1), schedule.Interval)
        Assert.True(schedule.DaysofWeek("Monday"))
        Assert.False(schedule.DaysofWeek("Sunday"))
    End Sub
End Class
