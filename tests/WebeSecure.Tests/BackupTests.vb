''' <summary>
''' Backups as the scheduler takes them, the over-age and over-size rules, and the log viewer.
''' </summary>
Public Class BackupTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder, and Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "backup-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Source As String = Path.Combine(Work, "src")
    ''' <summary>
    ''' The path is computed once, when the instance is built. The constructor and History both use
    ''' this same monthly file.
    ''' </summary>
    Private ReadOnly LogFile As String = Application.StartupPath & "/Log/AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml"
    Private ReadOnly ConfigDir As String = Application.StartupPath & "/Config"

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Source, "sub"))
        File.WriteAllText(Path.Combine(Source, "a.txt"), "first")
        File.WriteAllText(Path.Combine(Source, "sub", "b.txt"), "second")
        SecureLOG.InitLog()
        ' The month's log is deleted after InitLog, so History only sees the backups taken in this
        ' test.
        File.Delete(LogFile)
        ' The module's tray icons get new instances. NotifyIconX1 is the one handed to DoBackUp
        ' below.
        NotifyIconX1 = New NotifyIcon
        NotifyIconBusy = New NotifyIcon
        NotifyIconNormal = New NotifyIcon
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' These flags are module state that every test shares, so they are reset to off after each
        ' test.
        IsAutoBackUpZip = False
        IsBackupAge = False
        IsBackupSize = False
        If Directory.Exists(ConfigDir) Then Directory.Delete(ConfigDir, True)
        Directory.Delete(Work, True)
    End Sub

    Private Function History() As List(Of String)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(LogFile)
        ' This returns every recorded destination. Callers use Contains, so the order and any
        ' other entries don't matter.
        Return Doc.SelectNodes("AutoBackUpHistory/History/BackPath").Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText).ToList()
    End Function

    Private Shared Function ZipEntries(ByVal ZipPath As String) As List(Of String)
        Using Zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(ZipPath)
            ' Only file entries are kept: "sub/b.txt" is listed, while a directory entry such as
            ' "sub/" would be dropped.
            Return Zip.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry).Where(Function(E) E.IsFile).Select(Function(E) E.Name).ToList()
        End Using
    End Function

    <Fact>
    Public Sub TakeBackUpCopiesOrZipsAndLogsTheBackup()
        IsAutoBackUpZip = False
        ' With zipping off, the source tree is copied to the destination unchanged.
        TakeBackUp(Source, Path.Combine(Work, "copy"))
        Assert.Equal("second", File.ReadAllText(Path.Combine(Work, "copy", "sub", "b.txt")))
        Assert.Contains(Path.Combine(Work, "copy"), History())

        IsAutoBackUpZip = True
        ' With zipping on, the destination gains a .zip suffix: Work\zipped becomes
        ' Work\zipped.zip, and that path is what the log records.
        TakeBackUp(Source, Path.Combine(Work, "zipped"))
        Assert.Equal({"a.txt", "sub/b.txt"}, ZipEntries(Path.Combine(Work, "zipped.zip")).OrderBy(Function(N) N))
        Assert.Contains(Path.Combine(Work, "zipped.zip"), History())

        ' A single file as the source, with True as the third argument, produces a zip that holds
        ' only that file.
        TakeBackUp(Path.Combine(Source, "a.txt"), Path.Combine(Work, "one"), True)
        Assert.Equal({"a.txt"}, ZipEntries(Path.Combine(Work, "one.zip")))
        Assert.Contains(Path.Combine(Work, "one.zip"), History())
    End Sub

    <Fact>
    Public Sub TheAlertCountsBackupsOverTheAgeAndSizeLimits()
        Dim Copy As String = Path.Combine(Work, "copy"), Zipped As String = Path.Combine(Work, "zipped.zip")
        TakeBackUp(Source, Copy)
        IsAutoBackUpZip = True
        TakeBackUp(Source, Path.Combine(Work, "zipped"))
        Global_BackupAge = 5
        Global_BackupFolderSize = 1
        ' New Byte(1048576) gives an upper bound, not a length, so it holds 1048577 bytes. That
        ' makes the copy folder over size at a limit of 1, but not at a limit of 2.
        File.WriteAllBytes(Path.Combine(Copy, "big.bin"), New Byte(1048576) {})
        Dim Old As Date = Now.AddDays(-10)
        ' Both the creation time and the write time are set ten days back, which is past an age
        ' limit of 5 but within 15.
        Directory.SetCreationTime(Copy, Old) : Directory.SetLastWriteTime(Copy, Old)
        File.SetCreationTime(Zipped, Old) : File.SetLastWriteTime(Zipped, Old)

        ' With both checks off, the counts stay at zero even though the items are backdated and
        ' large.
        Assert.Equal(" 0/ 0", GetLogAlertString())
        IsBackupAge = True
        IsBackupSize = True
        ' Two backups are over age (the folder and the zip), and one is over size, because only
        ' the copy holds big.bin.
        Assert.Equal(" 2/ 1", GetLogAlertString())
        Global_BackupAge = 15
        Global_BackupFolderSize = 2
        Assert.Equal(" 0/ 0", GetLogAlertString())
    End Sub

    ''' <summary>
    ''' Starts an empty Config folder whose Config.xml holds a Daily schedule of each path, at one time.
    ''' </summary>
    Private Sub WriteSchedules(ByVal Backups As String, ByVal Clock As String, ByVal ParamArray Paths() As String)
        If Directory.Exists(ConfigDir) Then Directory.Delete(ConfigDir, True)
        Directory.CreateDirectory(ConfigDir)
        ' Select's second lambda parameter is the zero-based index, so No runs 1, 2, and so on.
        ' Escape turns "&" into "&amp;" so that paths keep the XML valid. Backups and Clock are
        ' inserted unescaped.
        File.WriteAllText(ConfigDir & "/Config.xml", "<Schedules>" & String.Concat(Paths.Select(Function(P, N) "<Schedule><No>" & N + 1 & "</No><Type>Daily</Type><Path>" & System.Security.SecurityElement.Escape(P) & "</Path><BackPath>" & Backups & "</BackPath><Times><TimeVal>" & Clock & "</TimeVal></Times></Schedule>")) & "</Schedules>")
    End Sub

    <Fact>
    Public Sub AQueuedScheduleWhoseMinuteHasPassedIsCaughtUp()
        Dim Backups As String = Path.Combine(Work, "backups")
        Directory.CreateDirectory(Backups)
        ' At exactly 00:00, the schedule's minute would equal the midnight queue start. Sleeping
        ' (61 − seconds) seconds lands at second 1 of the next minute.
        If Now.Hour = 0 AndAlso Now.Minute = 0 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        ' The schedule time is the current minute in invariant 12-hour form, such as "02:37 PM",
        ' so its minute has already arrived by the time of the check.
        WriteSchedules(Backups, Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture), Source)
        ' A culture whose short date is month-first.
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Try
            ' Queued as at a start at midnight, before the schedule's minute.
            lbl_Clock_Text = "12:00 AM"
            Assert.Equal(1, CheckPendingSchedule())
            ' The queued entry is taken because its minute has already passed in real time.
            TakePendingBackup()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
        Assert.Equal("second", File.ReadAllText(Directory.GetFiles(Backups, "b.txt", SearchOption.AllDirectories).Single()))
        Assert.StartsWith(Backups, History().Single())
    End Sub

    ''' <summary>
    ''' The entries of PendingSchedule.xml, as "OnTime" texts.
    ''' </summary>
    Private Function Queued() As List(Of String)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(ConfigDir & "/PendingSchedule.xml")
        Return Doc.SelectNodes("Schedules/Schedule/OnTime").Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText).ToList()
    End Function

    <Fact>
    Public Sub QueuedTimesLaterTodayStayQueuedUntilTheirMinute()
        Dim Backups As String = Path.Combine(Work, "backups")
        Directory.CreateDirectory(Backups)
        ' After 23:56, the 11:58 PM and 11:59 PM times are near or past. At 23:57, for example,
        ' the test sleeps (60 − 57) × 60000 ms, about three minutes, which runs into the next day.
        If Now.Hour = 23 AndAlso Now.Minute >= 56 Then Threading.Thread.Sleep((60 - Now.Minute) * 60000)
        WriteSchedules(Backups, "11:58 PM", Source)
        ' A second TimeVal is added to the same schedule, so two times are queued.
        File.WriteAllText(ConfigDir & "/Config.xml", File.ReadAllText(ConfigDir & "/Config.xml").Replace("</TimeVal>", "</TimeVal><TimeVal>11:59 PM</TimeVal>"))
        lbl_Clock_Text = "12:00 AM"
        Assert.Equal(2, CheckPendingSchedule())
        TakePendingBackup()
        ' Both times stay queued, in order, and TakePendingBackup created nothing in Backups.
        Assert.Equal({"11:58 PM", "11:59 PM"}, Queued())
        Assert.Empty(Directory.GetFileSystemEntries(Backups))
    End Sub

    <Fact>
    Public Sub AMonthlyScheduleWithoutOnDayLeavesTheNextScheduleToRun()
        Dim Backups As String = Path.Combine(Work, "backups")
        Directory.CreateDirectory(Backups)
        WriteSchedules(Backups, "09:00 AM", Source, Source)
        ' The first Replace makes both schedules Monthly. The second makes schedule 2 Daily again,
        ' leaving schedule 1 Monthly with no OnDay element.
        File.WriteAllText(ConfigDir & "/Config.xml", File.ReadAllText(ConfigDir & "/Config.xml").Replace("<Type>Daily</Type>", "<Type>Monthly</Type>").Replace("<No>2</No><Type>Monthly</Type>", "<No>2</No><Type>Daily</Type>"))
        lbl_Clock_Text = "12:00 AM"
        ' Only the Daily schedule is counted.
        Assert.Equal(1, CheckPendingSchedule())
        lbl_Clock_Text = "09:00 AM"
        ' DoBackUp shows no message box for the incomplete Monthly entry, and the Daily one still
        ' backs up.
        Assert.Empty(Answering(Sub() DoBackUp(NotifyIconX1)))
        Assert.Equal("second", File.ReadAllText(Directory.GetFiles(Backups, "b.txt", SearchOption.AllDirectories).Single()))
    End Sub

    <Fact>
    Public Sub AFolderNamedTomAndJerryIsBackedUpAtItsMinuteAndFromTheQueue()
        ' The ampersand in the folder name goes through both the XML escaping in WriteSchedules
        ' and the backup path handling.
        Dim Folder As String = Path.Combine(Work, "Tom & Jerry"), AtMinute As String = Path.Combine(Work, "at"), FromQueue As String = Path.Combine(Work, "queued")
        Directory.CreateDirectory(Folder) : Directory.CreateDirectory(AtMinute) : Directory.CreateDirectory(FromQueue)
        File.WriteAllText(Path.Combine(Folder, "c.txt"), "third")
        WriteSchedules(AtMinute, "09:00 AM", Folder)
        lbl_Clock_Text = "09:00 AM"
        DoBackUp(NotifyIconX1)
        Assert.Equal("third", File.ReadAllText(Directory.GetFiles(AtMinute, "c.txt", SearchOption.AllDirectories).Single()))

        If Now.Hour = 0 AndAlso Now.Minute = 0 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        WriteSchedules(FromQueue, Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture), Folder)
        lbl_Clock_Text = "12:00 AM"
        Assert.Equal(1, CheckPendingSchedule())
        TakePendingBackup()
        Assert.Equal("third", File.ReadAllText(Directory.GetFiles(FromQueue, "c.txt", SearchOption.AllDirectories).Single()))
    End Sub

    <Fact>
    Public Sub DeletedPathsListsAMissingFolderAndNotAnExistingFile()
        ' Three paths are scheduled: an existing file, a folder that was never created, and an
        ' existing folder. Only the missing folder is expected in the list.
        WriteSchedules(Work, "09:00 AM", Path.Combine(Source, "a.txt"), Path.Combine(Work, "gone"), Source)
        Dim Frm As New Frm_DeletedPath
        Frm.Show()
        Try
            Assert.Equal({Path.Combine(Work, "gone")}, Frm.LVW_PathList.Items.Cast(Of ListViewItem).Select(Function(R) R.Text))
        Finally
            Frm.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheLogViewerListsThisMonthsHistory()
        TakeBackUp(Source, Path.Combine(Work, "listed"))
        Dim Frm As New frm_AutoBackUpLog
        Frm.OpenFor("Normal")
        Frm.Show()
        Try
            ' The subitem columns read as follows: 1 is the backup path, 2 is the source, 3 is the
            ' kind, and 6 is the presence.
            Dim Row As ListViewItem = Frm.LVW_Log.Items.Cast(Of ListViewItem).Single(Function(R) R.SubItems(1).Text = Path.Combine(Work, "listed"))
            Assert.Equal(Source, Row.SubItems(2).Text)
            Assert.Equal("Folder", Row.SubItems(3).Text)
            Assert.Equal("Present", Row.SubItems(6).Text)
        Finally
            Frm.Close()
        End Try
    End Sub
End Class
