''' <summary>
''' Backups as the scheduler takes them, the over-age and over-size rules, and the log viewer.
''' </summary>
Public Class BackupTests
    Implements IDisposable

    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "backup-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Source As String = Path.Combine(Work, "src")
    Private ReadOnly LogFile As String = Application.StartupPath & "/Log/AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml"

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Source, "sub"))
        File.WriteAllText(Path.Combine(Source, "a.txt"), "first")
        File.WriteAllText(Path.Combine(Source, "sub", "b.txt"), "second")
        SecureLOG.InitLog()
        File.Delete(LogFile)
        NotifyIconX1 = New NotifyIcon
        NotifyIconBusy = New NotifyIcon
        NotifyIconNormal = New NotifyIcon
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IsAutoBackUpZip = False
        IsBackupAge = False
        IsBackupSize = False
        Directory.Delete(Work, True)
    End Sub

    Private Function History() As List(Of String)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(LogFile)
        Return Doc.SelectNodes("AutoBackUpHistory/History/BackPath").Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText).ToList()
    End Function

    Private Shared Function ZipEntries(ByVal ZipPath As String) As List(Of String)
        Using Zip As New ICSharpCode.SharpZipLib.Zip.ZipFile(ZipPath)
            Return Zip.Cast(Of ICSharpCode.SharpZipLib.Zip.ZipEntry).Where(Function(E) E.IsFile).Select(Function(E) E.Name).ToList()
        End Using
    End Function

    <Fact>
    Public Sub TakeBackUpCopiesOrZipsAndLogsTheBackup()
        IsAutoBackUpZip = False
        TakeBackUp(Source, Path.Combine(Work, "copy"))
        Assert.Equal("second", File.ReadAllText(Path.Combine(Work, "copy", "sub", "b.txt")))
        Assert.Contains(Path.Combine(Work, "copy"), History())

        IsAutoBackUpZip = True
        TakeBackUp(Source, Path.Combine(Work, "zipped"))
        Assert.Equal({"a.txt", "sub/b.txt"}, ZipEntries(Path.Combine(Work, "zipped.zip")).OrderBy(Function(N) N))
        Assert.Contains(Path.Combine(Work, "zipped.zip"), History())

        TakeBackUp(Path.Combine(Source, "a.txt"), Path.Combine(Work, "one"), True)
        Assert.Equal({"a.txt"}, ZipEntries(Path.Combine(Work, "one.zip")))
        Assert.Contains(Path.Combine(Work, "one.zip"), History())
    End Sub

    <Fact>
    Public Sub OverAgeAndOverSizeFollowTheirFiltersAndLimits()
        Dim OldFile As String = Path.Combine(Source, "a.txt")
        Dim Old As Date = Now.AddDays(-10)
        File.SetCreationTime(OldFile, Old) : File.SetLastWriteTime(OldFile, Old)
        Directory.SetCreationTime(Source, Old) : Directory.SetLastWriteTime(Source, Old)
        Global_BackupAge = 5
        Global_BackupFolderSize = 1

        Assert.False(IsBackupFolderOverAged(Source))
        Assert.False(IsBackupFileOverAged(OldFile))
        IsBackupAge = True
        Assert.True(IsBackupFolderOverAged(Source))
        Assert.True(IsBackupFileOverAged(OldFile))
        Assert.False(IsBackupFolderOverAged(Path.Combine(Source, "sub")))
        Global_BackupAge = 15
        Assert.False(IsBackupFileOverAged(OldFile))

        File.WriteAllBytes(Path.Combine(Source, "big.bin"), New Byte(1048576) {})
        Assert.False(IsBackupFolderOverSized(Source))
        IsBackupSize = True
        Assert.True(IsBackupFolderOverSized(Source))
        Assert.True(IsBackupFileOverSized(Path.Combine(Source, "big.bin")))
        Assert.False(IsBackupFolderOverSized(Path.Combine(Source, "sub")))
        Assert.False(IsBackupFileOverSized(OldFile))
    End Sub

    <Fact>
    Public Sub TheLogViewerListsThisMonthsHistory()
        TakeBackUp(Source, Path.Combine(Work, "listed"))
        Dim Frm As New frm_AutoBackUpLog
        Frm.OpenFor("Normal")
        Frm.Show()
        Try
            Dim Row As ListViewItem = Frm.LVW_Log.Items.Cast(Of ListViewItem).Single(Function(R) R.SubItems(1).Text = Path.Combine(Work, "listed"))
            Assert.Equal(Source, Row.SubItems(2).Text)
            Assert.Equal("Folder", Row.SubItems(3).Text)
            Assert.Equal("Present", Row.SubItems(6).Text)
        Finally
            Frm.Close()
        End Try
    End Sub
End Class
