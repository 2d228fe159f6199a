<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Web_e_Secure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Web_e_Secure))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnu_File = New System.Windows.Forms.MenuItem
        Me.mnu_Login = New System.Windows.Forms.MenuItem
        Me.mnu_RegisterToken = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnu_Exit = New System.Windows.Forms.MenuItem
        Me.mnu_Log = New System.Windows.Forms.MenuItem
        Me.mnu_BackUpLog = New System.Windows.Forms.MenuItem
        Me.mnu_OverAgedBackUp = New System.Windows.Forms.MenuItem
        Me.mnu_OverSizedBackUp = New System.Windows.Forms.MenuItem
        Me.mnu_LoginLog = New System.Windows.Forms.MenuItem
        Me.mnu_DeletedPath = New System.Windows.Forms.MenuItem
        Me.mnu_Tools = New System.Windows.Forms.MenuItem
        Me.mnu_IERestrict = New System.Windows.Forms.MenuItem
        Me.mnu_ExcludeDomain = New System.Windows.Forms.MenuItem
        Me.mnu_HideDrives = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnu_RegisterToolbar = New System.Windows.Forms.MenuItem
        Me.mnu_LiveUpdate = New System.Windows.Forms.MenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbl_Token = New System.Windows.Forms.Label
        Me.lbl_Clock = New System.Windows.Forms.Label
        Me.LVW_EncList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.grp_Settings = New System.Windows.Forms.GroupBox
        Me.chk_AutoBackUp = New System.Windows.Forms.CheckBox
        Me.chk_Zip = New System.Windows.Forms.CheckBox
        Me.chk_AutoLogOut = New System.Windows.Forms.CheckBox
        Me.nud_LogOutSeconds = New System.Windows.Forms.NumericUpDown
        Me.chk_WAB = New System.Windows.Forms.CheckBox
        Me.chk_OutExp = New System.Windows.Forms.CheckBox
        Me.chk_MSOut = New System.Windows.Forms.CheckBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifyIcon2 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.NotifyIcon3 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.grp_Settings.SuspendLayout()
        CType(Me.nud_LogOutSeconds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_File, Me.mnu_Log, Me.mnu_Tools})
        '
        'mnu_File
        '
        Me.mnu_File.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_Login, Me.mnu_RegisterToken, Me.MenuItem1, Me.mnu_Exit})
        Me.mnu_File.Text = "&File"
        Me.mnu_Login.Text = "&Login"
        Me.mnu_RegisterToken.Text = "&Register E-Token"
        Me.MenuItem1.Text = "-"
        Me.mnu_Exit.Text = "E&xit"
        '
        'mnu_Log
        '
        Me.mnu_Log.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_BackUpLog, Me.mnu_OverAgedBackUp, Me.mnu_OverSizedBackUp, Me.mnu_LoginLog, Me.mnu_DeletedPath})
        Me.mnu_Log.Text = "&Log"
        Me.mnu_BackUpLog.Text = "&BackUp Log"
        Me.mnu_OverAgedBackUp.Text = "Over &Aged BackUp"
        Me.mnu_OverSizedBackUp.Text = "Over &Sized BackUp"
        Me.mnu_LoginLog.Text = "&Login Log"
        Me.mnu_DeletedPath.Text = "&Deleted Paths"
        '
        'mnu_Tools
        '
        Me.mnu_Tools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_IERestrict, Me.mnu_ExcludeDomain, Me.mnu_HideDrives, Me.MenuItem2, Me.mnu_RegisterToolbar, Me.mnu_LiveUpdate})
        Me.mnu_Tools.Text = "&Tools"
        Me.mnu_IERestrict.Text = "&Internet Restrictions"
        Me.mnu_ExcludeDomain.Text = "&Excluded Domains"
        Me.mnu_HideDrives.Text = "&Hide Drives"
        Me.MenuItem2.Text = "-"
        Me.mnu_RegisterToolbar.Text = "Register &Toolbar"
        Me.mnu_LiveUpdate.Text = "Live &Update"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(6, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Encrypted Files and Folders"
        '
        'lbl_Token
        '
        Me.lbl_Token.AutoSize = True
        Me.lbl_Token.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Token.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Token.ForeColor = System.Drawing.Color.White
        Me.lbl_Token.Location = New System.Drawing.Point(260, 10)
        Me.lbl_Token.Name = "lbl_Token"
        '
        'lbl_Clock
        '
        Me.lbl_Clock.AutoSize = True
        Me.lbl_Clock.BackColor = System.Drawing.Color.Transparent
        Me.lbl_Clock.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Clock.ForeColor = System.Drawing.Color.White
        Me.lbl_Clock.Location = New System.Drawing.Point(470, 10)
        Me.lbl_Clock.Name = "lbl_Clock"
        '
        'LVW_EncList
        '
        Me.LVW_EncList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LVW_EncList.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVW_EncList.FullRowSelect = True
        Me.LVW_EncList.Location = New System.Drawing.Point(6, 30)
        Me.LVW_EncList.Name = "LVW_EncList"
        Me.LVW_EncList.Size = New System.Drawing.Size(548, 200)
        Me.LVW_EncList.TabIndex = 0
        Me.LVW_EncList.UseCompatibleStateImageBehavior = False
        Me.LVW_EncList.View = System.Windows.Forms.View.Details
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 150
        Me.ColumnHeader2.Text = "Path"
        Me.ColumnHeader2.Width = 310
        Me.ColumnHeader3.Text = "Type"
        Me.ColumnHeader3.Width = 60
        '
        'grp_Settings
        '
        Me.grp_Settings.BackColor = System.Drawing.Color.Transparent
        Me.grp_Settings.Controls.Add(Me.chk_AutoBackUp)
        Me.grp_Settings.Controls.Add(Me.chk_Zip)
        Me.grp_Settings.Controls.Add(Me.chk_AutoLogOut)
        Me.grp_Settings.Controls.Add(Me.nud_LogOutSeconds)
        Me.grp_Settings.Controls.Add(Me.chk_WAB)
        Me.grp_Settings.Controls.Add(Me.chk_OutExp)
        Me.grp_Settings.Controls.Add(Me.chk_MSOut)
        Me.grp_Settings.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_Settings.ForeColor = System.Drawing.Color.White
        Me.grp_Settings.Location = New System.Drawing.Point(6, 238)
        Me.grp_Settings.Name = "grp_Settings"
        Me.grp_Settings.Size = New System.Drawing.Size(548, 100)
        Me.grp_Settings.TabIndex = 1
        Me.grp_Settings.TabStop = False
        Me.grp_Settings.Text = "Settings"
        '
        'chk_AutoBackUp
        '
        Me.chk_AutoBackUp.AutoSize = True
        Me.chk_AutoBackUp.Location = New System.Drawing.Point(12, 20)
        Me.chk_AutoBackUp.Name = "chk_AutoBackUp"
        Me.chk_AutoBackUp.TabIndex = 0
        Me.chk_AutoBackUp.Text = "Auto BackUp of Schedules"
        '
        'chk_Zip
        '
        Me.chk_Zip.AutoSize = True
        Me.chk_Zip.Location = New System.Drawing.Point(12, 44)
        Me.chk_Zip.Name = "chk_Zip"
        Me.chk_Zip.TabIndex = 1
        Me.chk_Zip.Text = "Zip the BackUp"
        '
        'chk_AutoLogOut
        '
        Me.chk_AutoLogOut.AutoSize = True
        Me.chk_AutoLogOut.Location = New System.Drawing.Point(12, 68)
        Me.chk_AutoLogOut.Name = "chk_AutoLogOut"
        Me.chk_AutoLogOut.TabIndex = 2
        Me.chk_AutoLogOut.Text = "Auto Log Out after (Seconds)"
        '
        'nud_LogOutSeconds
        '
        Me.nud_LogOutSeconds.ForeColor = System.Drawing.Color.Black
        Me.nud_LogOutSeconds.Location = New System.Drawing.Point(226, 66)
        Me.nud_LogOutSeconds.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nud_LogOutSeconds.Minimum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.nud_LogOutSeconds.Name = "nud_LogOutSeconds"
        Me.nud_LogOutSeconds.Size = New System.Drawing.Size(70, 21)
        Me.nud_LogOutSeconds.TabIndex = 3
        Me.nud_LogOutSeconds.Value = New Decimal(New Integer() {31, 0, 0, 0})
        '
        'chk_WAB
        '
        Me.chk_WAB.AutoSize = True
        Me.chk_WAB.Location = New System.Drawing.Point(300, 20)
        Me.chk_WAB.Name = "chk_WAB"
        Me.chk_WAB.TabIndex = 4
        Me.chk_WAB.Text = "Friday Address Book BackUp"
        '
        'chk_OutExp
        '
        Me.chk_OutExp.AutoSize = True
        Me.chk_OutExp.Location = New System.Drawing.Point(300, 44)
        Me.chk_OutExp.Name = "chk_OutExp"
        Me.chk_OutExp.TabIndex = 5
        Me.chk_OutExp.Text = "Friday Outlook Express BackUp"
        '
        'chk_MSOut
        '
        Me.chk_MSOut.AutoSize = True
        Me.chk_MSOut.Location = New System.Drawing.Point(300, 68)
        Me.chk_MSOut.Name = "chk_MSOut"
        Me.chk_MSOut.TabIndex = 6
        Me.chk_MSOut.Text = "Friday Outlook BackUp"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "WEB-e-SECURE"
        Me.NotifyIcon1.Visible = True
        '
        'NotifyIcon2
        '
        Me.NotifyIcon2.Icon = CType(resources.GetObject("NotifyIcon2.Icon"), System.Drawing.Icon)
        '
        'NotifyIcon3
        '
        Me.NotifyIcon3.Icon = CType(resources.GetObject("NotifyIcon3.Icon"), System.Drawing.Icon)
        '
        'frm_Web_e_Secure
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(560, 346)
        Me.Controls.Add(Me.grp_Settings)
        Me.Controls.Add(Me.LVW_EncList)
        Me.Controls.Add(Me.lbl_Clock)
        Me.Controls.Add(Me.lbl_Token)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "frm_Web_e_Secure"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WEB-e-SECURE"
        Me.grp_Settings.ResumeLayout(False)
        Me.grp_Settings.PerformLayout()
        CType(Me.nud_LogOutSeconds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnu_File As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Login As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_RegisterToken As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Log As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_BackUpLog As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_OverAgedBackUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_OverSizedBackUp As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_LoginLog As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_DeletedPath As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_Tools As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_IERestrict As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_ExcludeDomain As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_HideDrives As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_RegisterToolbar As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_LiveUpdate As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_Token As System.Windows.Forms.Label
    Friend WithEvents lbl_Clock As System.Windows.Forms.Label
    Friend WithEvents LVW_EncList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents grp_Settings As System.Windows.Forms.GroupBox
    Friend WithEvents chk_AutoBackUp As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Zip As System.Windows.Forms.CheckBox
    Friend WithEvents chk_AutoLogOut As System.Windows.Forms.CheckBox
    Friend WithEvents nud_LogOutSeconds As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_WAB As System.Windows.Forms.CheckBox
    Friend WithEvents chk_OutExp As System.Windows.Forms.CheckBox
    Friend WithEvents chk_MSOut As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents NotifyIcon2 As System.Windows.Forms.NotifyIcon
    Friend WithEvents NotifyIcon3 As System.Windows.Forms.NotifyIcon
End Class
