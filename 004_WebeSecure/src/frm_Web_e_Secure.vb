''' <summary>
''' The main window that Sub Main runs. Load prepares the config files and reads the flags and
''' limits, registers the shell verbs and queues today's remaining schedules. Timer1 keeps the clock
''' text that the backup modules compare with each schedule, runs the backup jobs once in each new
''' minute, reloads the list after a shell verb, follows the token and logs out when the set time
''' is over. Closing the window only hides it to the tray; Exit ends the program.
''' </summary>
Public Class frm_Web_e_Secure
    ''' <summary>
    ''' The clock text of the last minute whose jobs ran; empty until the first tick, so the jobs
    ''' also run in the minute the program starts.
    ''' </summary>
    Private LastMinute As String = ""
    ''' <summary>
    ''' Stays False while Load fills the settings, so filling them writes nothing back.
    ''' </summary>
    Private SettingsLoaded As Boolean = False

    Private Sub frm_Web_e_Secure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The running version, which the tray text, LoadReg and the update check read.
        Glb_Pub_RevNo = My.Application.Info.Version.Major
        Glb_Pub_TokenNo = My.Application.Info.Version.Minor
        NotifyIconX1 = NotifyIcon1
        NotifyIconNormal = NotifyIcon2
        NotifyIconBusy = NotifyIcon3
        NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
        CheckConfig()
        LoadBackUpPath()
        GetUserList()
        IsAutoBackUp = LoadAutoBackUpConfig()
        IsAutoBackUpZip = LoadAutoBackUpConfigZip()
        IsAutoSchWAB = LoadAutoSchWAB()
        IsAutoSchOutExp = LoadAutoSchOutExp()
        IsAutoSchMSOut = LoadAutoSchMSOut()
        IsAutoLogOut = LoadAutoLogOutConfig()
        Global_LogOutSeconds = LoadAutoLogOutTime()
        IsBackupSize = LoadBackupFolderCheck()
        IsBackupAge = LoadBackupAgeCheck()
        LoadBackFolderSize()
        LoadBackAge()
        LoadReg()
        CreateLoginKey()
        ' CheckPendingSchedule queues only the times later than the clock text, so it is set first.
        lbl_Clock_Text = ClockText()
        CheckPendingSchedule()

        chk_AutoBackUp.Checked = IsAutoBackUp
        chk_Zip.Checked = IsAutoBackUpZip
        chk_WAB.Checked = IsAutoSchWAB
        chk_OutExp.Checked = IsAutoSchOutExp
        chk_MSOut.Checked = IsAutoSchMSOut
        chk_AutoLogOut.Checked = IsAutoLogOut
        nud_LogOutSeconds.Value = Math.Min(Math.Max(Global_LogOutSeconds, nud_LogOutSeconds.Minimum), nud_LogOutSeconds.Maximum)
        SettingsLoaded = True

        LoadEncList()
        DrawFormBackGround(Me, Color.SteelBlue, Color.Gray, 0)
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' The "hh:mm AM/PM" form of the schedules' Times/TimeVal entries, for example "09:30 PM".
    ''' </summary>
    Private Function ClockText() As String
        Return Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Lists the ItemFile and Item records of Meta\Data.xml, files first.
    ''' </summary>
    Private Sub LoadEncList()
        LVW_EncList.Items.Clear()
        If Not IO.File.Exists(Application.StartupPath & "\Meta\Data.xml") Then Exit Sub
        Dim XD As New Xml.XmlDocument
        XD.Load(Application.StartupPath & "\Meta\Data.xml")
        For Each N As Xml.XmlNode In XD.SelectNodes("Enc/ItemFile")
            LVW_EncList.Items.Add(N.SelectSingleNode("File").InnerText).SubItems.AddRange(New String() {N.SelectSingleNode("Path").InnerText, "File"})
        Next
        For Each N As Xml.XmlNode In XD.SelectNodes("Enc/Item")
            LVW_EncList.Items.Add(N.SelectSingleNode("Folder").InnerText).SubItems.AddRange(New String() {N.SelectSingleNode("Path").InnerText, "Folder"})
        Next
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        lbl_Clock_Text = ClockText()
        lbl_Clock.Text = lbl_Clock_Text
        ' The backups call DoEvents, so a tick can arrive while one of them is still running; the
        ' busy flags keep it from starting the jobs again.
        If lbl_Clock_Text <> LastMinute And Not (BackUpInProgress Or TakingPendingBackup Or DoOutlookBackupFlag) Then
            LastMinute = lbl_Clock_Text
            If IsAutoBackUp Then
                DoBackUp(NotifyIconX1)
                TakePendingBackup()
            End If
            DoOutlookBackUp()
            CheckLogAlertString()
        End If
        If CheckRefresh() Then LoadEncList()
        lbl_Token.Text = IIf(CheckToken(), "E-Token found", "E-Token not found")
        If IsAutoLogOut And LoginOK Then
            Global_IdleSeconds = Global_IdleSeconds + 1
            If Global_IdleSeconds >= Global_LogOutSeconds Then LogOut()
        Else
            Global_IdleSeconds = 0
        End If
    End Sub

    Private Sub LogOut()
        ET.Logout(Slot_No)
        DeleteLoginKey()
        LoginOK = False
        TokenPassword = ""
        LoginRequestDone = False
        Global_IdleSeconds = 0
    End Sub

    ''' <summary>
    ''' Any setting writes all of them through their module writers and sets their flags.
    ''' </summary>
    Private Sub Settings_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_AutoBackUp.CheckedChanged, chk_Zip.CheckedChanged, chk_WAB.CheckedChanged, chk_OutExp.CheckedChanged, chk_MSOut.CheckedChanged, chk_AutoLogOut.CheckedChanged, nud_LogOutSeconds.ValueChanged
        If Not SettingsLoaded Then Exit Sub
        IsAutoBackUp = chk_AutoBackUp.Checked : EnableAutoBackUp(IsAutoBackUp)
        IsAutoBackUpZip = chk_Zip.Checked : EnableAutoBackUpZip(IsAutoBackUpZip)
        IsAutoSchWAB = chk_WAB.Checked : EnableAutoSchWAB(IsAutoSchWAB)
        IsAutoSchOutExp = chk_OutExp.Checked : EnableAutoSchOutExp(IsAutoSchOutExp)
        IsAutoSchMSOut = chk_MSOut.Checked : EnableAutoSchMSOut(IsAutoSchMSOut)
        IsAutoLogOut = chk_AutoLogOut.Checked : EnableAutoLogOut(IsAutoLogOut)
        SaveLogOutTime(nud_LogOutSeconds.Value)
    End Sub

    Private Sub NotifyIcon1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon1.DoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    Private Sub frm_Web_e_Secure_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not AdminClose Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub mnu_Login_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Login.Click
        If CheckToken() Then
            FormVisible = True
            If IsRegisteredToken() Then
                LoginOK = True
            Else
                MsgBox("Security E-Token is not Registered!", MsgBoxStyle.Exclamation, "Please Register Your E-Token !")
            End If
        Else
            MsgBox("Security E-Token not found in USB port," & vbNewLine & "Please insert the E-Token!", MsgBoxStyle.Exclamation, "Security E-Token Not Found !")
        End If
    End Sub

    Private Sub mnu_RegisterToken_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_RegisterToken.Click
        Dim Frm As New frm_Register1
        Frm.ShowDialog()
        Frm.Dispose()
    End Sub

    Private Sub mnu_BackUpLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_BackUpLog.Click
        ShowNormalBackUpLog()
    End Sub

    Private Sub mnu_OverAgedBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_OverAgedBackUp.Click
        ShowOverAgedBackUpLog()
    End Sub

    Private Sub mnu_OverSizedBackUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_OverSizedBackUp.Click
        ShowOverSizedBackUpLog()
    End Sub

    Private Sub mnu_LoginLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_LoginLog.Click
        mdl_frm_LogForLogin = New frm_LogForLogin
        mdl_frm_LogForLogin.ShowDialog()
    End Sub

    Private Sub mnu_DeletedPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_DeletedPath.Click
        mdl_Frm_DeletedPath = New Frm_DeletedPath
        mdl_Frm_DeletedPath.ShowDialog()
    End Sub

    Private Sub mnu_IERestrict_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_IERestrict.Click
        mdl_frm_IERestrict = New frm_IERestrict
        mdl_frm_IERestrict.ShowDialog()
    End Sub

    Private Sub mnu_ExcludeDomain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_ExcludeDomain.Click
        mdl_frm_ExcludeDomainAutoLogin = New frm_ExcludeDomainAutoLogin
        mdl_frm_ExcludeDomainAutoLogin.ShowDialog()
    End Sub

    Private Sub mnu_HideDrives_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_HideDrives.Click
        Dim Frm As New frm_HideDrives
        Frm.ShowDialog()
    End Sub

    Private Sub mnu_RegisterToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_RegisterToolbar.Click
        RegisterCOM()
    End Sub

    ''' <summary>
    ''' The updater installs over the program's files and starts it again when it is done, so the
    ''' program ends once the updater is started.
    ''' </summary>
    Private Sub mnu_LiveUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_LiveUpdate.Click
        If IfCurrentVersionIsOld() Then
            Shell("""" & IO.Path.Combine(Application.StartupPath, "WEBeSECURELiveUpdate.exe") & """", AppWinStyle.NormalFocus, False)
            mnu_Exit.PerformClick()
        Else
            MsgBox("WEB-e-SECURE is up to date !", MsgBoxStyle.Information, "Live Update")
        End If
    End Sub

    Private Sub mnu_Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_Exit.Click
        AdminClose = True
        Me.Close()
    End Sub
End Class
