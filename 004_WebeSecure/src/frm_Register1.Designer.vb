<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Register1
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents txt_CdKey1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_CdKey2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_CdKey3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_RegKey As System.Windows.Forms.TextBox
    Friend WithEvents txt_ActKey3 As System.Windows.Forms.TextBox
    Friend WithEvents txt_ActKey2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_ActKey1 As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btn_Generate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Register1))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.txt_CdKey1 = New System.Windows.Forms.TextBox
        Me.txt_CdKey2 = New System.Windows.Forms.TextBox
        Me.txt_CdKey3 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txt_RegKey = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.txt_ActKey3 = New System.Windows.Forms.TextBox
        Me.txt_ActKey2 = New System.Windows.Forms.TextBox
        Me.txt_ActKey1 = New System.Windows.Forms.TextBox
        Me.btn_Generate = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(16, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 312
        Me.Label2.Tag = "NoTheme"
        Me.Label2.Text = "Registration Id"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(16, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 13)
        Me.Label1.TabIndex = 311
        Me.Label1.Tag = "NoTheme"
        Me.Label1.Text = "CdKey"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Red
        Me.Label24.Location = New System.Drawing.Point(120, 144)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(17, 16)
        Me.Label24.TabIndex = 315
        Me.Label24.Tag = "NoTheme"
        Me.Label24.Text = "*"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.ForeColor = System.Drawing.Color.Red
        Me.Label23.Location = New System.Drawing.Point(120, 80)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(17, 16)
        Me.Label23.TabIndex = 314
        Me.Label23.Tag = "NoTheme"
        Me.Label23.Text = "*"
        '
        'txt_CdKey1
        '
        Me.txt_CdKey1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_CdKey1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CdKey1.Location = New System.Drawing.Point(192, 80)
        Me.txt_CdKey1.MaxLength = 5
        Me.txt_CdKey1.Name = "txt_CdKey1"
        Me.txt_CdKey1.Size = New System.Drawing.Size(79, 23)
        Me.txt_CdKey1.TabIndex = 0
        Me.txt_CdKey1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_CdKey2
        '
        Me.txt_CdKey2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_CdKey2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CdKey2.Location = New System.Drawing.Point(288, 80)
        Me.txt_CdKey2.MaxLength = 5
        Me.txt_CdKey2.Name = "txt_CdKey2"
        Me.txt_CdKey2.Size = New System.Drawing.Size(79, 23)
        Me.txt_CdKey2.TabIndex = 1
        Me.txt_CdKey2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_CdKey3
        '
        Me.txt_CdKey3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_CdKey3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_CdKey3.Location = New System.Drawing.Point(384, 80)
        Me.txt_CdKey3.MaxLength = 5
        Me.txt_CdKey3.Name = "txt_CdKey3"
        Me.txt_CdKey3.Size = New System.Drawing.Size(79, 23)
        Me.txt_CdKey3.TabIndex = 2
        Me.txt_CdKey3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Location = New System.Drawing.Point(16, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(101, 13)
        Me.Label4.TabIndex = 319
        Me.Label4.Tag = "NoTheme"
        Me.Label4.Text = "Activation Key"
        '
        'txt_RegKey
        '
        Me.txt_RegKey.BackColor = System.Drawing.Color.White
        Me.txt_RegKey.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_RegKey.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_RegKey.Location = New System.Drawing.Point(192, 112)
        Me.txt_RegKey.Name = "txt_RegKey"
        Me.txt_RegKey.ReadOnly = True
        Me.txt_RegKey.Size = New System.Drawing.Size(272, 21)
        Me.txt_RegKey.TabIndex = 7
        Me.txt_RegKey.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Location = New System.Drawing.Point(275, 88)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(8, 3)
        Me.Panel1.TabIndex = 321
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Black
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Location = New System.Drawing.Point(371, 88)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(8, 3)
        Me.Panel2.TabIndex = 322
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Black
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(371, 152)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(8, 3)
        Me.Panel3.TabIndex = 327
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Black
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Location = New System.Drawing.Point(275, 152)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(8, 3)
        Me.Panel4.TabIndex = 326
        '
        'txt_ActKey3
        '
        Me.txt_ActKey3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_ActKey3.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ActKey3.Location = New System.Drawing.Point(384, 144)
        Me.txt_ActKey3.MaxLength = 5
        Me.txt_ActKey3.Name = "txt_ActKey3"
        Me.txt_ActKey3.Size = New System.Drawing.Size(79, 23)
        Me.txt_ActKey3.TabIndex = 5
        Me.txt_ActKey3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_ActKey2
        '
        Me.txt_ActKey2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_ActKey2.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ActKey2.Location = New System.Drawing.Point(288, 144)
        Me.txt_ActKey2.MaxLength = 5
        Me.txt_ActKey2.Name = "txt_ActKey2"
        Me.txt_ActKey2.Size = New System.Drawing.Size(79, 23)
        Me.txt_ActKey2.TabIndex = 4
        Me.txt_ActKey2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txt_ActKey1
        '
        Me.txt_ActKey1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_ActKey1.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_ActKey1.Location = New System.Drawing.Point(192, 144)
        Me.txt_ActKey1.MaxLength = 5
        Me.txt_ActKey1.Name = "txt_ActKey1"
        Me.txt_ActKey1.Size = New System.Drawing.Size(79, 23)
        Me.txt_ActKey1.TabIndex = 3
        Me.txt_ActKey1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Generate
        '
        Me.btn_Generate.BackColor = System.Drawing.Color.SteelBlue
        Me.btn_Generate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_Generate.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Generate.ForeColor = System.Drawing.Color.White
        Me.btn_Generate.Location = New System.Drawing.Point(192, 189)
        Me.btn_Generate.Name = "btn_Generate"
        Me.btn_Generate.Size = New System.Drawing.Size(112, 24)
        Me.btn_Generate.TabIndex = 6
        Me.btn_Generate.Text = "&Register"
        Me.btn_Generate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_Generate.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Red
        Me.Label3.Location = New System.Drawing.Point(16, 232)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(463, 13)
        Me.Label3.TabIndex = 328
        Me.Label3.Tag = "NoTheme"
        Me.Label3.Text = "To close this window, please first remove the E-Token from USB port !"
        '
        'frm_Register1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 254)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btn_Generate)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.txt_ActKey3)
        Me.Controls.Add(Me.txt_ActKey2)
        Me.Controls.Add(Me.txt_ActKey1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.txt_RegKey)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.txt_CdKey3)
        Me.Controls.Add(Me.txt_CdKey2)
        Me.Controls.Add(Me.txt_CdKey1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_Register1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WEB-e-SECURE Security E-Token Registration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
