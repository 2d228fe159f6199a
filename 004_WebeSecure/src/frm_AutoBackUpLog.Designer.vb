<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_AutoBackUpLog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LVW_Log As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents ConMnu_ShowDetails As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnu_BackupConFolder As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnu_SourceConFolder As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnu_DelLogEntry As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnu_DelFileFolder As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ConMnu_DelAllLogEntry As System.Windows.Forms.MenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Cmb_Month As System.Windows.Forms.ComboBox
    Friend WithEvents Cmb_Year As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Btn_Refresh As System.Windows.Forms.Button
    Friend WithEvents Lbl_Caption As System.Windows.Forms.Label
    Friend WithEvents Lbl_Criteria As System.Windows.Forms.Label
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_AutoBackUpLog))
        Me.LVW_Log = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ConMnu_ShowDetails = New System.Windows.Forms.MenuItem
        Me.ConMnu_BackupConFolder = New System.Windows.Forms.MenuItem
        Me.ConMnu_SourceConFolder = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.ConMnu_DelLogEntry = New System.Windows.Forms.MenuItem
        Me.ConMnu_DelAllLogEntry = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.ConMnu_DelFileFolder = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Btn_Close = New System.Windows.Forms.Button
        Me.Lbl_Caption = New System.Windows.Forms.Label
        Me.Cmb_Month = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Cmb_Year = New System.Windows.Forms.ComboBox
        Me.Btn_Refresh = New System.Windows.Forms.Button
        Me.Lbl_Criteria = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LVW_Log
        '
        Me.LVW_Log.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LVW_Log.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.LVW_Log.ContextMenu = Me.ContextMenu1
        Me.LVW_Log.FullRowSelect = True
        Me.LVW_Log.Location = New System.Drawing.Point(0, 73)
        Me.LVW_Log.MultiSelect = False
        Me.LVW_Log.Name = "LVW_Log"
        Me.LVW_Log.Size = New System.Drawing.Size(792, 432)
        Me.LVW_Log.SmallImageList = Me.ImageList1
        Me.LVW_Log.TabIndex = 3
        Me.LVW_Log.UseCompatibleStateImageBehavior = False
        Me.LVW_Log.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "SN."
        Me.ColumnHeader1.Width = 50
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "BackUp Path"
        Me.ColumnHeader2.Width = 175
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Original Source"
        Me.ColumnHeader3.Width = 165
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Folder / File"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 70
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Date"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader6.Width = 85
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Time"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader7.Width = 85
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Status"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader8.Width = 65
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Size"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader9.Width = 70
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ConMnu_ShowDetails, Me.ConMnu_BackupConFolder, Me.ConMnu_SourceConFolder, Me.MenuItem5, Me.ConMnu_DelLogEntry, Me.ConMnu_DelAllLogEntry, Me.MenuItem1, Me.ConMnu_DelFileFolder})
        '
        'ConMnu_ShowDetails
        '
        Me.ConMnu_ShowDetails.Index = 0
        Me.ConMnu_ShowDetails.Text = "Show Details"
        '
        'ConMnu_BackupConFolder
        '
        Me.ConMnu_BackupConFolder.Index = 1
        Me.ConMnu_BackupConFolder.Text = "Open BackUp Containing Folder"
        '
        'ConMnu_SourceConFolder
        '
        Me.ConMnu_SourceConFolder.Index = 2
        Me.ConMnu_SourceConFolder.Text = "Open Source Folder"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "-"
        '
        'ConMnu_DelLogEntry
        '
        Me.ConMnu_DelLogEntry.Index = 4
        Me.ConMnu_DelLogEntry.Text = "Delete Selected Log Entry (Status - Removed)"
        '
        'ConMnu_DelAllLogEntry
        '
        Me.ConMnu_DelAllLogEntry.Index = 5
        Me.ConMnu_DelAllLogEntry.Text = "Delete All Log Entry (Status - Removed)"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 6
        Me.MenuItem1.Text = "-"
        '
        'ConMnu_DelFileFolder
        '
        Me.ConMnu_DelFileFolder.Index = 7
        Me.ConMnu_DelFileFolder.Text = "Delete BackUp File / Folder"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        '
        'Btn_Close
        '
        Me.Btn_Close.BackColor = System.Drawing.Color.White
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Close.ForeColor = System.Drawing.Color.SteelBlue
        Me.Btn_Close.Location = New System.Drawing.Point(680, 525)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(96, 23)
        Me.Btn_Close.TabIndex = 4
        Me.Btn_Close.Text = "&Close"
        Me.Btn_Close.UseVisualStyleBackColor = False
        '
        'Lbl_Caption
        '
        Me.Lbl_Caption.AutoSize = True
        Me.Lbl_Caption.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_Caption.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Caption.ForeColor = System.Drawing.Color.White
        Me.Lbl_Caption.Location = New System.Drawing.Point(32, 16)
        Me.Lbl_Caption.Name = "Lbl_Caption"
        Me.Lbl_Caption.Size = New System.Drawing.Size(255, 16)
        Me.Lbl_Caption.TabIndex = 2
        Me.Lbl_Caption.Text = "Auto BackUp Log File of the Month"
        '
        'Cmb_Month
        '
        Me.Cmb_Month.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Month.Items.AddRange(New Object() {"01 - January", "02 - February", "03 - March", "04 - April", "05 - May", "06 - June", "07 - July", "08 - August", "09 - September", "10 - October", "11 - November", "12 - December"})
        Me.Cmb_Month.Location = New System.Drawing.Point(289, 16)
        Me.Cmb_Month.Name = "Cmb_Month"
        Me.Cmb_Month.Size = New System.Drawing.Size(160, 21)
        Me.Cmb_Month.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(465, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "and Year"
        '
        'Cmb_Year
        '
        Me.Cmb_Year.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Year.Items.AddRange(New Object() {"2007", "2008"})
        Me.Cmb_Year.Location = New System.Drawing.Point(544, 16)
        Me.Cmb_Year.Name = "Cmb_Year"
        Me.Cmb_Year.Size = New System.Drawing.Size(120, 21)
        Me.Cmb_Year.TabIndex = 1
        '
        'Btn_Refresh
        '
        Me.Btn_Refresh.BackColor = System.Drawing.Color.White
        Me.Btn_Refresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Refresh.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Refresh.ForeColor = System.Drawing.Color.SteelBlue
        Me.Btn_Refresh.Location = New System.Drawing.Point(704, 16)
        Me.Btn_Refresh.Name = "Btn_Refresh"
        Me.Btn_Refresh.Size = New System.Drawing.Size(80, 23)
        Me.Btn_Refresh.TabIndex = 2
        Me.Btn_Refresh.Text = "&Refresh"
        Me.Btn_Refresh.UseVisualStyleBackColor = False
        '
        'Lbl_Criteria
        '
        Me.Lbl_Criteria.AutoSize = True
        Me.Lbl_Criteria.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_Criteria.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Criteria.ForeColor = System.Drawing.Color.White
        Me.Lbl_Criteria.Location = New System.Drawing.Point(37, 48)
        Me.Lbl_Criteria.Name = "Lbl_Criteria"
        Me.Lbl_Criteria.Size = New System.Drawing.Size(0, 16)
        Me.Lbl_Criteria.TabIndex = 7
        '
        'frm_AutoBackUpLog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.Lbl_Criteria)
        Me.Controls.Add(Me.Btn_Refresh)
        Me.Controls.Add(Me.Cmb_Year)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Cmb_Month)
        Me.Controls.Add(Me.Lbl_Caption)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.LVW_Log)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_AutoBackUpLog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AutoBackUp Log"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
