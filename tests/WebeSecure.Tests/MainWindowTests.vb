''' <summary>
''' The main window: its start, the backup its timer takes at a schedule's minute, a setting, and
''' the settings forms of its Tools menu. Each test starts from an empty Config folder.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly TokenDir As String = InsertToken()
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "mainwindow-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ConfigDir As String = Application.StartupPath & "/Config"
    ''' <summary>
    ''' This is read before any window starts, so Dispose can restore the registry value the start
    ''' overwrites.
    ''' </summary>
    Private ReadOnly ProgramPath As String = GetProgramPath()
    Private Window As frm_Web_e_Secure

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(Work, "docs"))
        File.WriteAllText(Path.Combine(Work, "docs", "a.txt"), "first")
        ' Config starts empty in each test, so the start must write every file itself.
        If Directory.Exists(ConfigDir) Then Directory.Delete(ConfigDir, True)
        Directory.CreateDirectory(ConfigDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Window IsNot Nothing Then Window.Dispose()
        ' The start records the test folder as the program path; the program's own is put back, or none where there was none.
        Dim Key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("WEB-e-SECURE")
        ' DeleteValue with False does not throw when the value is absent.
        If ProgramPath Is Nothing Then Key.DeleteValue("ApplicationPath", False) Else Key.SetValue("ApplicationPath", ProgramPath)
        RemoveToken(TokenDir)
        ' The start loaded the flags from the files; the other tests expect the module defaults.
        IsAutoBackUp = False : IsAutoBackUpZip = False
        Directory.Delete(Work, True)
    End Sub

    Private Sub Start()
        ' Each Start replaces the window. The earlier one is disposed first, so its timer stops.
        If Window IsNot Nothing Then Window.Dispose()
        Window = New frm_Web_e_Secure
        Window.Show()
    End Sub

    ''' <summary>
    ''' Runs the window's message loop, and so its timer, for a while or until the condition holds.
    ''' </summary>
    Private Shared Sub Pump(ByVal Seconds As Double, Optional ByVal Done As Func(Of Boolean) = Nothing)
        ' DoEvents runs queued messages, timer ticks included, on this thread, and Sleep(20)
        ' avoids spinning. The loop ends at the deadline or once Done returns True.
        Dim Ends As Date = Now.AddSeconds(Seconds)
        Do While Now < Ends AndAlso (Done Is Nothing OrElse Not Done())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub StartWritesTheConfigAndLoadsTheFlagsTheTrayAndTheEncryptedList()
        ' These pre-seeded files (zip off, log-out after 90) must be loaded by the start, not
        ' overwritten.
        File.WriteAllText(ConfigDir & "/IsAutoBackUpZip.xml", "<IsAutoBackUpZip>0</IsAutoBackUpZip>")
        File.WriteAllText(ConfigDir & "/LogOutTime.xml", "<LogOutTime>90</LogOutTime>")
        Dim Encrypted As String = Path.Combine(Work, "docs", "a.txt.wes")
        ' The file is added before the start so that the encrypted list shows it. Finally removes
        ' the record again.
        AddEncFile("a.txt.wes", Encrypted)
        Try
            Start()
            ' Each named file must exist after the start, even though Config was empty beforehand.
            For Each Name As String In {"Config", "PendingSchedule", "IsAutoBackUp", "IsAutoLogOut", "BackPath", "IsAutoSchWAB"}
                Assert.True(File.Exists(ConfigDir & "/" & Name & ".xml"), Name)
            Next
            Assert.False(IsAutoBackUp)
            Assert.False(IsAutoBackUpZip)
            Assert.False(Window.chk_Zip.Checked)
            ' No IsAutoSchWAB file was seeded, yet the box starts checked.
            Assert.True(Window.chk_WAB.Checked)
            Assert.Equal(90, Global_LogOutSeconds)
            Assert.Equal(90D, Window.nud_LogOutSeconds.Value)
            ' Same checks that the module field refers to the window's own tray icon, not a copy.
            Assert.Same(Window.NotifyIcon1, NotifyIconX1)
            Assert.True(NotifyIconX1.Visible)
            Assert.StartsWith("WEB-e-SECURE", NotifyIconX1.Text)
            ' The start recorded the test folder, which Dispose undoes.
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
        ' After second 50, the test waits until second 1 of the next minute, so that both starts
        ' and pumps fall within one minute.
        If Now.Second > 50 Then Threading.Thread.Sleep((61 - Now.Second) * 1000)
        Dim Clock As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
        File.WriteAllText(ConfigDir & "/Config.xml", "<Schedules><Schedule><No>1</No><Type>Daily</Type><Path>" & Path.Combine(Work, "docs") & "</Path><BackPath>" & Backups & "</BackPath><Times><TimeVal>" & Clock & "</TimeVal></Times></Schedule></Schedules>")
        ' The expected path is Backups\day-month-year\time\docs.zip, with unpadded date parts and
        ' a time such as "02:37 PM" written as "02-37-PM".
        Dim Zip As String = Backups & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & Clock.Replace(":", "-").Replace(" ", "-") & "\docs.zip"

        Start()
        ' With no IsAutoBackUp file, the flag stays off, so two seconds of ticks must create
        ' nothing.
        Pump(2)
        Assert.Empty(Directory.GetFileSystemEntries(Backups))

        File.WriteAllText(ConfigDir & "/IsAutoBackUp.xml", "<IsAutoBackUp>1</IsAutoBackUp>")
        Start()
        ' The wait is at most five seconds and ends as soon as the zip exists.
        Pump(5, Function() File.Exists(Zip))
        Assert.True(File.Exists(Zip))
        Dim Log As New Xml.XmlDocument
        Log.Load(Application.StartupPath & "/Log/AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
        Assert.Contains(Zip, Log.SelectNodes("AutoBackUpHistory/History/BackPath").Cast(Of Xml.XmlNode).Select(Function(N) N.InnerText))
    End Sub

    <Fact>
    Public Sub ASettingWritesItsFileAndSetsItsFlag()
        Start()
        ' Setting Checked runs the window's handler, which sets the flag and writes the file that
        ' LoadAutoBackUpConfig reads.
        Window.chk_AutoBackUp.Checked = True
        Assert.True(IsAutoBackUp)
        Assert.True(LoadAutoBackUpConfig())
        ' Changing Value updates Global_LogOutSeconds and the file that LoadAutoLogOutTime reads.
        Window.nud_LogOutSeconds.Value = 120
        Assert.Equal(120, Global_LogOutSeconds)
        Assert.Equal(120, LoadAutoLogOutTime())
    End Sub

    ''' <summary>
    ''' Runs the action with the named file of the system folder absent at first, and puts back what stood there before.
    ''' </summary>
    Private Shared Sub WithSystemFile(ByVal Name As String, ByVal Action As Action)
        Dim FileName As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & Name
        ' The old bytes are kept in memory. Nothing marks that the file did not exist, and Finally
        ' then deletes whatever the action wrote.
        Dim Old As Byte() = If(File.Exists(FileName), File.ReadAllBytes(FileName), Nothing)
        File.Delete(FileName)
        Try
            Action()
        Finally
            If Old Is Nothing Then File.Delete(FileName) Else File.WriteAllBytes(FileName, Old)
        End Try
    End Sub

    <Fact>
    Public Sub AnExcludedDomainWithAnAmpersandIsSavedAndReadBack()
        WithSystemFile("WINSax12.dll",
            Sub()
                Using Frm As New frm_ExcludeDomainAutoLogin
                    Frm.Show()
                    ' The "&" checks that the domain survives saving and reloading as plain text.
                    Frm.txt_DomainName.Text = "tom&jerry.example"
                    Frm.Btn_AddDirect.PerformClick()
                    ' Exactly one message box, with this text, confirms the save.
                    Assert.Equal({"Settings Updated !"}, Answering(Sub() Frm.Btn_UpdateSetttings.PerformClick()))
                    Frm.Close()
                End Using
                Using Frm As New frm_ExcludeDomainAutoLogin
                    Frm.Show()
                    ' A new form reads back what the first one saved.
                    Assert.Equal({"tom&jerry.example"}, Frm.lvw_Exclude.Items.Cast(Of ListViewItem).Select(Function(R) R.Text))
                    Frm.Close()
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub SavingRestrictionsKeepsTheBlockAllOwnerOfAnotherToken()
        WithSystemFile("WINSdx11.dll",
            Sub()
                Dim FileName As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx11.dll"
                ' The file is seeded with BlockAll owned by a different token id.
                File.WriteAllText(FileName, "<IE><BlockAll><Value>true</Value><TokenID>other-token</TokenID></BlockAll></IE>")
                Using Frm As New frm_IERestrict
                    Frm.Show()
                    ' The block checkbox is disabled because another token owns the setting.
                    Assert.False(Frm.chk_BlockInternet.Enabled)
                    Frm.txt_SiteName.Text = "Example"
                    Frm.txt_DomainName.Text = "www.example.com"
                    Frm.Btn_AddDirect.PerformClick()
                    Answering(Sub() Frm.Btn_UpdateSetttings.PerformClick())
                    Frm.Close()
                End Using
                Dim Saved As New Xml.XmlDocument
                Saved.Load(FileName)
                ' Saving a domain keeps the other token's BlockAll value and owner untouched.
                Assert.Equal("true", Saved.SelectSingleNode("IE/BlockAll/Value").InnerText)
                Assert.Equal("other-token", Saved.SelectSingleNode("IE/BlockAll/TokenID").InnerText)
                Assert.Equal("www.example.com", Saved.SelectSingleNode("IE/Domains/DomainName").InnerText)
            End Sub)
    End Sub

    <Fact>
    Public Sub HideDrivesKeepsTheLockAndTheHideBitOfADriveThatIsNotPresent()
        ' Opened afresh each time: the form's own handle on the key drops what an older one holds.
        Dim Explorer As Func(Of Microsoft.Win32.RegistryKey) = Function() Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")
        Dim Names As String() = {"NoDrives", "NoViewOnDrive"}
        ' Existing values are saved, or Nothing where they are absent, so Finally can restore or
        ' delete each one.
        Dim OldMasks As Object() = Names.Select(Function(N) Explorer().GetValue(N)).ToArray()
        WithSystemFile("WINLHdd1.dll",
            Sub()
                Dim FileName As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINLHdd1.dll"
                ' Drive D, which has no row here, hidden and locked by another token.
                Using Key As Microsoft.Win32.RegistryKey = Explorer()
                    ' In these Explorer masks each bit is a drive (A=1, B=2, C=4, D=8), so 8 marks
                    ' only drive D.
                    For Each N As String In Names : Key.SetValue(N, 8) : Next
                End Using
                ' The lock list is stored through CODEC.EncWrite, and EncRead below decodes it for
                ' checking.
                CODEC.EncWrite(FileName, "<Lock><Lock1> <DriveName>D</DriveName>" & vbCrLf & "<Locked>other-token</Locked></Lock1>" & vbCrLf & "</Lock>")
                Try
                    Using Frm As New frm_HideDrives
                        Frm.Show()
                        ' The test requires that D is not among the listed drives.
                        Assert.DoesNotContain(Frm.LST_Drives.Items.Cast(Of ListViewItem), Function(R) R.Text.StartsWith("D"))
                        ' Cancel is returned to any message box shown during the save.
                        Answering(Sub() Frm.Btn_HidePartitions.PerformClick(), DialogResult.Cancel)
                        Frm.Close()
                    End Using
                    ' Both masks are still 8, so the absent drive's hide bit survived the save.
                    Assert.Equal({8, 8}, Names.Select(Function(N) CInt(Explorer().GetValue(N, 0))))
                    Dim Locks As New Xml.XmlDocument
                    Locks.LoadXml(CODEC.EncRead(FileName))
                    ' The lock that the other token held on D is still in the saved list.
                    Assert.Equal("other-token", Locks.SelectSingleNode("Lock/Lock1[DriveName='D']/Locked").InnerText)
                Finally
                    Using Key As Microsoft.Win32.RegistryKey = Explorer()
                        For I As Integer = 0 To 1
                            ' Each value is restored, or deleted where there was none before.
                            If OldMasks(I) Is Nothing Then Key.DeleteValue(Names(I), False) Else Key.SetValue(Names(I), OldMasks(I))
                        Next
                    End Using
                End Try
            End Sub)
    End Sub
End Class
