<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_LogForLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txt_Success As System.Windows.Forms.TextBox
    Friend WithEvents Btn_ClearSuccessLog As System.Windows.Forms.Button
    Friend WithEvents txt_UnSuccess As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_ClearUnSuccessLog As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txt_Success = New System.Windows.Forms.TextBox
        Me.Btn_ClearSuccessLog = New System.Windows.Forms.Button
        Me.Btn_ClearUnSuccessLog = New System.Windows.Forms.Button
        Me.txt_UnSuccess = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(221, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Log file  of Successful E-Token Login"
        '
        'txt_Success
        '
        Me.txt_Success.BackColor = System.Drawing.Color.White
        Me.txt_Success.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Success.Location = New System.Drawing.Point(8, 32)
        Me.txt_Success.Multiline = True
        Me.txt_Success.Name = "txt_Success"
        Me.txt_Success.ReadOnly = True
        Me.txt_Success.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_Success.Size = New System.Drawing.Size(352, 480)
        Me.txt_Success.TabIndex = 1
        '
        'Btn_ClearSuccessLog
        '
        Me.Btn_ClearSuccessLog.BackColor = System.Drawing.Color.SteelBlue
        Me.Btn_ClearSuccessLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_ClearSuccessLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_ClearSuccessLog.ForeColor = System.Drawing.Color.White
        Me.Btn_ClearSuccessLog.Location = New System.Drawing.Point(263, 4)
        Me.Btn_ClearSuccessLog.Name = "Btn_ClearSuccessLog"
        Me.Btn_ClearSuccessLog.Size = New System.Drawing.Size(96, 23)
        Me.Btn_ClearSuccessLog.TabIndex = 2
        Me.Btn_ClearSuccessLog.Text = "Clear Log"
        Me.Btn_ClearSuccessLog.UseVisualStyleBackColor = False
        '
        'Btn_ClearUnSuccessLog
        '
        Me.Btn_ClearUnSuccessLog.BackColor = System.Drawing.Color.SteelBlue
        Me.Btn_ClearUnSuccessLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_ClearUnSuccessLog.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_ClearUnSuccessLog.ForeColor = System.Drawing.Color.White
        Me.Btn_ClearUnSuccessLog.Location = New System.Drawing.Point(672, 8)
        Me.Btn_ClearUnSuccessLog.Name = "Btn_ClearUnSuccessLog"
        Me.Btn_ClearUnSuccessLog.Size = New System.Drawing.Size(96, 23)
        Me.Btn_ClearUnSuccessLog.TabIndex = 5
        Me.Btn_ClearUnSuccessLog.Text = "Clear Log"
        Me.Btn_ClearUnSuccessLog.UseVisualStyleBackColor = False
        '
        'txt_UnSuccess
        '
        Me.txt_UnSuccess.BackColor = System.Drawing.Color.White
        Me.txt_UnSuccess.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_UnSuccess.Location = New System.Drawing.Point(416, 32)
        Me.txt_UnSuccess.Multiline = True
        Me.txt_UnSuccess.Name = "txt_UnSuccess"
        Me.txt_UnSuccess.ReadOnly = True
        Me.txt_UnSuccess.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_UnSuccess.Size = New System.Drawing.Size(352, 480)
        Me.txt_UnSuccess.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(416, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Log file  of  Unsuccessful E-Token Login"
        '
        'frm_LogForLogin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.Btn_ClearUnSuccessLog)
        Me.Controls.Add(Me.txt_UnSuccess)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Btn_ClearSuccessLog)
        Me.Controls.Add(Me.txt_Success)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frm_LogForLogin"
        Me.Text = "Log For E-Token Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
