<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ExcludeDomainAutoLogin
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
        Me.Btn_AddDirect = New System.Windows.Forms.Button
        Me.txt_DomainName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Btn_Close = New System.Windows.Forms.Button
        Me.Btn_UpdateSetttings = New System.Windows.Forms.Button
        Me.Btn_RemoveExclude = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvw_Exclude = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'Btn_AddDirect
        '
        Me.Btn_AddDirect.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.Btn_AddDirect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AddDirect.ForeColor = System.Drawing.Color.Black
        Me.Btn_AddDirect.Location = New System.Drawing.Point(221, 38)
        Me.Btn_AddDirect.Name = "Btn_AddDirect"
        Me.Btn_AddDirect.Size = New System.Drawing.Size(112, 23)
        Me.Btn_AddDirect.TabIndex = 1
        Me.Btn_AddDirect.Text = "Add &Domain"
        Me.Btn_AddDirect.UseVisualStyleBackColor = False
        '
        'txt_DomainName
        '
        Me.txt_DomainName.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.txt_DomainName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DomainName.ForeColor = System.Drawing.Color.Black
        Me.txt_DomainName.Location = New System.Drawing.Point(109, 12)
        Me.txt_DomainName.Name = "txt_DomainName"
        Me.txt_DomainName.Size = New System.Drawing.Size(224, 20)
        Me.txt_DomainName.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(11, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Domain Name"
        '
        'Btn_Close
        '
        Me.Btn_Close.BackColor = System.Drawing.Color.White
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Location = New System.Drawing.Point(271, 277)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(62, 23)
        Me.Btn_Close.TabIndex = 5
        Me.Btn_Close.Text = "&Close"
        Me.Btn_Close.UseVisualStyleBackColor = False
        '
        'Btn_UpdateSetttings
        '
        Me.Btn_UpdateSetttings.BackColor = System.Drawing.Color.White
        Me.Btn_UpdateSetttings.Enabled = False
        Me.Btn_UpdateSetttings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UpdateSetttings.Location = New System.Drawing.Point(14, 277)
        Me.Btn_UpdateSetttings.Name = "Btn_UpdateSetttings"
        Me.Btn_UpdateSetttings.Size = New System.Drawing.Size(108, 23)
        Me.Btn_UpdateSetttings.TabIndex = 4
        Me.Btn_UpdateSetttings.Text = "&Update Settings"
        Me.Btn_UpdateSetttings.UseVisualStyleBackColor = False
        '
        'Btn_RemoveExclude
        '
        Me.Btn_RemoveExclude.BackColor = System.Drawing.Color.White
        Me.Btn_RemoveExclude.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_RemoveExclude.Location = New System.Drawing.Point(164, 244)
        Me.Btn_RemoveExclude.Name = "Btn_RemoveExclude"
        Me.Btn_RemoveExclude.Size = New System.Drawing.Size(169, 23)
        Me.Btn_RemoveExclude.TabIndex = 3
        Me.Btn_RemoveExclude.Text = "&Remove Selected  Domain"
        Me.Btn_RemoveExclude.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(11, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(218, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Excluded Domains for AutoLogin"
        '
        'lvw_Exclude
        '
        Me.lvw_Exclude.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvw_Exclude.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvw_Exclude.FullRowSelect = True
        Me.lvw_Exclude.Location = New System.Drawing.Point(14, 82)
        Me.lvw_Exclude.MultiSelect = False
        Me.lvw_Exclude.Name = "lvw_Exclude"
        Me.lvw_Exclude.Size = New System.Drawing.Size(319, 156)
        Me.lvw_Exclude.TabIndex = 2
        Me.lvw_Exclude.UseCompatibleStateImageBehavior = False
        Me.lvw_Exclude.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Domain"
        Me.ColumnHeader4.Width = 290
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "TokenRegID"
        Me.ColumnHeader5.Width = 0
        '
        'frm_ExcludeDomainAutoLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(348, 309)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_UpdateSetttings)
        Me.Controls.Add(Me.Btn_RemoveExclude)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lvw_Exclude)
        Me.Controls.Add(Me.Btn_AddDirect)
        Me.Controls.Add(Me.txt_DomainName)
        Me.Controls.Add(Me.Label3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frm_ExcludeDomainAutoLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exclude Domain for Auto Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_AddDirect As System.Windows.Forms.Button
    Friend WithEvents txt_DomainName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents Btn_UpdateSetttings As System.Windows.Forms.Button
    Friend WithEvents Btn_RemoveExclude As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvw_Exclude As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
End Class
