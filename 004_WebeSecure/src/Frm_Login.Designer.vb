<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Login
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_Password As System.Windows.Forms.TextBox
    Friend WithEvents Btn_login As System.Windows.Forms.Button
    Friend WithEvents Btn_More As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_Change_Password As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_Pass1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Pass2 As System.Windows.Forms.TextBox
    Friend WithEvents Pic_Token As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Login))
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_Password = New System.Windows.Forms.TextBox
        Me.Btn_login = New System.Windows.Forms.Button
        Me.Btn_More = New System.Windows.Forms.Button
        Me.Txt_Pass1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Btn_Change_Password = New System.Windows.Forms.Button
        Me.Txt_Pass2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Pic_Token = New System.Windows.Forms.PictureBox
        CType(Me.Pic_Token, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(8, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(189, 14)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Security E-Token Password"
        '
        'txt_Password
        '
        Me.txt_Password.BackColor = System.Drawing.Color.White
        Me.txt_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Password.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Password.Location = New System.Drawing.Point(208, 43)
        Me.txt_Password.Name = "txt_Password"
        Me.txt_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(36)
        Me.txt_Password.Size = New System.Drawing.Size(168, 21)
        Me.txt_Password.TabIndex = 0
        '
        'Btn_login
        '
        Me.Btn_login.BackColor = System.Drawing.Color.White
        Me.Btn_login.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_login.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_login.ForeColor = System.Drawing.Color.Black
        Me.Btn_login.Location = New System.Drawing.Point(420, 43)
        Me.Btn_login.Name = "Btn_login"
        Me.Btn_login.Size = New System.Drawing.Size(108, 21)
        Me.Btn_login.TabIndex = 1
        Me.Btn_login.Text = "&Login"
        Me.Btn_login.UseVisualStyleBackColor = False
        '
        'Btn_More
        '
        Me.Btn_More.BackColor = System.Drawing.Color.White
        Me.Btn_More.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_More.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_More.ForeColor = System.Drawing.Color.Black
        Me.Btn_More.Location = New System.Drawing.Point(420, 80)
        Me.Btn_More.Name = "Btn_More"
        Me.Btn_More.Size = New System.Drawing.Size(108, 21)
        Me.Btn_More.TabIndex = 2
        Me.Btn_More.Text = "&More Options"
        Me.Btn_More.UseVisualStyleBackColor = False
        '
        'Txt_Pass1
        '
        Me.Txt_Pass1.BackColor = System.Drawing.Color.White
        Me.Txt_Pass1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_Pass1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Pass1.Location = New System.Drawing.Point(208, 125)
        Me.Txt_Pass1.Name = "Txt_Pass1"
        Me.Txt_Pass1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(36)
        Me.Txt_Pass1.Size = New System.Drawing.Size(168, 21)
        Me.Txt_Pass1.TabIndex = 15
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 127)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(143, 14)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Enter new Password"
        '
        'Btn_Change_Password
        '
        Me.Btn_Change_Password.BackColor = System.Drawing.Color.Bisque
        Me.Btn_Change_Password.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Change_Password.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Change_Password.Location = New System.Drawing.Point(384, 155)
        Me.Btn_Change_Password.Name = "Btn_Change_Password"
        Me.Btn_Change_Password.Size = New System.Drawing.Size(144, 21)
        Me.Btn_Change_Password.TabIndex = 19
        Me.Btn_Change_Password.Text = "&Change Password"
        Me.Btn_Change_Password.UseVisualStyleBackColor = False
        '
        'Txt_Pass2
        '
        Me.Txt_Pass2.BackColor = System.Drawing.Color.White
        Me.Txt_Pass2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Txt_Pass2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Txt_Pass2.Location = New System.Drawing.Point(208, 155)
        Me.Txt_Pass2.Name = "Txt_Pass2"
        Me.Txt_Pass2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(36)
        Me.Txt_Pass2.Size = New System.Drawing.Size(168, 21)
        Me.Txt_Pass2.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(8, 158)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(166, 14)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Re-enter new Password"
        '
        'Pic_Token
        '
        Me.Pic_Token.BackColor = System.Drawing.Color.Transparent
        Me.Pic_Token.Image = CType(resources.GetObject("Pic_Token.Image"), System.Drawing.Image)
        Me.Pic_Token.Location = New System.Drawing.Point(33, 3)
        Me.Pic_Token.Name = "Pic_Token"
        Me.Pic_Token.Size = New System.Drawing.Size(60, 36)
        Me.Pic_Token.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.Pic_Token.TabIndex = 20
        Me.Pic_Token.TabStop = False
        '
        'Frm_Login
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(538, 112)
        Me.Controls.Add(Me.txt_Password)
        Me.Controls.Add(Me.Pic_Token)
        Me.Controls.Add(Me.Btn_Change_Password)
        Me.Controls.Add(Me.Txt_Pass2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Txt_Pass1)
        Me.Controls.Add(Me.Btn_More)
        Me.Controls.Add(Me.Btn_login)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "Frm_Login"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Web-e-Secure : Security Login"
        Me.TopMost = True
        CType(Me.Pic_Token, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
