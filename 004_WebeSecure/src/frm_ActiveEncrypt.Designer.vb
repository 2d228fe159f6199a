<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ActiveEncrypt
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
    Friend WithEvents lbl_FileName As System.Windows.Forms.Label
    Friend WithEvents Btn_Open As System.Windows.Forms.Button
    Friend WithEvents Btn_Close As System.Windows.Forms.Button

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbl_FileName = New System.Windows.Forms.Label
        Me.Btn_Open = New System.Windows.Forms.Button
        Me.Btn_Close = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(352, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "This file stays decrypted while this window is open. Closing it encrypts the file again."
        '
        'lbl_FileName
        '
        Me.lbl_FileName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_FileName.Location = New System.Drawing.Point(8, 48)
        Me.lbl_FileName.Name = "lbl_FileName"
        Me.lbl_FileName.Size = New System.Drawing.Size(352, 32)
        Me.lbl_FileName.TabIndex = 1
        '
        'Btn_Open
        '
        Me.Btn_Open.Location = New System.Drawing.Point(176, 88)
        Me.Btn_Open.Name = "Btn_Open"
        Me.Btn_Open.Size = New System.Drawing.Size(88, 23)
        Me.Btn_Open.TabIndex = 2
        Me.Btn_Open.Text = "&Open"
        '
        'Btn_Close
        '
        Me.Btn_Close.Location = New System.Drawing.Point(272, 88)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(88, 23)
        Me.Btn_Close.TabIndex = 3
        Me.Btn_Close.Text = "&Close"
        '
        'frm_ActiveEncrypt
        '
        Me.AcceptButton = Me.Btn_Open
        Me.ClientSize = New System.Drawing.Size(368, 120)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_Open)
        Me.Controls.Add(Me.lbl_FileName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_ActiveEncrypt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WEB-e-SECURE : Encrypted File Open"
        Me.ResumeLayout(False)

    End Sub
End Class
