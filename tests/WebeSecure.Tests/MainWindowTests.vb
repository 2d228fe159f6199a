''' <summary>
''' The main window: its start, the backup its timer takes at a schedule's minute, and a setting.
''' Each test starts from an empty Config folder.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly TokenDir As String = InsertToken()
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "mainwindow-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ConfigDir As String = Application.StartupPath & "/Config"
    Private ReadOnly ProgramPath As String = GetProgramPath()
    Private Window As frm_Web_e_Secure

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Work, "docs"))
        File.WriteAllText(Path.Combine(Work, "docs", "a.txt"), "first")
        If Directory.Exists(ConfigDir) Then Directory.Delete(ConfigDir, True)
        Directory.CreateDirectory(ConfigDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Window IsNot Nothing Then Window.Dispose()
        ' The start records the test folder as the program path; the program's own is put back, or none where there was none.
        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("WEB-e-SECURE")
        If ProgramPath Is Nothing Then Key.DeleteValue("ApplicationPath", False) Else Key.SetValue("ApplicationPath", ProgramPath)
        RemoveToken(TokenDir)
        ' The start loaded the flags from the files; the other tests expect the module defaults.
        IsAutoBackUp = False : IsAutoBackUpZip = False
        Directory.Delete(Work, True)
    End Sub

    Private Sub Start()
        If Window IsNot Nothing Then Window.Dispose()
        Window = New frm_Web_e_Secure
        Window.Show()
    End Sub

    ''' <summary>
    ''' Runs the window's message loop, and so its timer, for a while or until the condition holds.
    ''' </summary>
    Private Shared Sub Pump(ByVal Seconds As Double, Optional ByVal Done As Func(Of Boolean) = Nothing)
        Dim Ends As Date = Now.AddSeconds(Seconds)
        Do While Now < Ends AndAlso (Done Is Nothing OrElse Not Done())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub StartWritesTheConfigAndLoadsTheFlagsTheTrayAndTheEncryptedList()
        File.WriteAllText(ConfigDir & "/IsAutoBackUpZip.xml", "<IsAutoBackUpZip>0</IsAutoBackUpZip>")
        File.WriteAllText(ConfigDir & "/LogOutTime.xml", "<LogOutTime>90</LogOutTime>")
        Dim Encrypted As String = Path.Combine(Work, "docs", "a.txt.wes")
        AddEncFile("a.txt.wes", Encrypted)
        Try
            Start()
            For Each Name As String In {"Config", "PendingSchedule", "IsAutoBackUp", "IsAutoLogOut", "BackPath", "IsAutoSchWAB"}
                Assert.True(File.Exists(ConfigDir & "/" & Name & ".xml"), Name)
            Next
            Assert.False(IsAutoBackUp)
            Assert.False(IsAutoBackUpZip)
            Assert.False(Window.chk_Zip.Checked)
            Assert.True(Window.chk_WAB.Checked)
            Assert.Equal(90, Global_LogOutSeconds)
            Assert.Equal(90D, Window.nud_LogOutSeconds.Value)
            Assert.Same(Window.NotifyIcon1, NotifyIconX1)
            Assert.True(NotifyIconX1.Visible)
            Assert.StartsWith("WEB-e-SECURE", NotifyIconX1.Text)
            Assert.Equal(Application.StartupPath, GetProgramPath())
            Assert.Contains(Window.LVW_EncList.Items.Cast(Of ListViewItem)(), Function(I) I.Text = "a.txt.wes" AndAlso I.SubItems(1).Text = Encrypted)
        Finally
            RemoveEncFile("a.txt.wes", Encrypted)
        End Try
    End Sub

    <Fact>
    Public Sub TheTimerBacksUpAScheduleDueThisMinuteOnlyWhileAutoBackUpIsOn()
        Dim Backups As String = Path.Combine(Work, "backups")
        Directory.CreateDirectory(Backups)
        If Now.Second > 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        Dim Clock As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
        File.WriteAllText(ConfigDir & "/Config.xml", "<Schedules><Schedule><No>1</No><Type>Daily</Type><Path>" & Path.Combine(Work, "docs") & "</Path><BackPath>" & Backups & "</BackPath><Times><TimeVal>" & Clock & "</TimeVal></Times></Schedule></Schedules>")
        Dim Zip As String = Backups & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & Clock.Replace(":", "-").Replace(" ", "-") & "\docs.zip"

        Start()
        Pump(2)
        Assert.Empty(Directory.GetFileSystemEntries(Backups))

        File.WriteAllText(ConfigDir & "/IsAutoBackUp.xml", "<IsAutoBackUp>1</IsAutoBackUp>")
        Start()
        Pump(5, Function() File.Exists(Zip))
        Assert.True(File.Exists(Zip))
        Dim Log As New Xml.XmlDocument
        Log.Load(Application.StartupPath & "/Log/AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
        Assert.Contains(Zip, Log.SelectNodes("AutoBackUpHistory/History/BackPath").Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText))
    End Sub

    <Fact>
    Public Sub ASettingWritesItsFileAndSetsItsFlag()
        Start()
        Window.chk_AutoBackUp.Checked = True
        Assert.True(IsAutoBackUp)
        Assert.True(LoadAutoBackUpConfig())
        Window.nud_LogOutSeconds.Value = 120
        Assert.Equal(120, Global_LogOutSeconds)
        Assert.Equal(120, LoadAutoLogOutTime())
    End Sub
End Class
