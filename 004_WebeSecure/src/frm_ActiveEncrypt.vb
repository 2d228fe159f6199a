''' <summary>
''' Shown while a decrypted .wes file is open: it names the file, opens it with the program that
''' its extension is associated with, and encrypts it again when closed, so the .wes comes back.
''' </summary>
Public Class frm_ActiveEncrypt
    Private FilePath As String = ""

    Public Sub SetFileName(ByVal FileName As String)
        FilePath = FileName
        lbl_FileName.Text = IO.Path.GetFileName(FileName.Replace("\", "/"))
    End Sub

    Private Sub Btn_Open_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Open.Click
        Dim Program As String = GetAssociatedProgram(IO.Path.GetExtension(FilePath)).Trim
        If Program.Length = 0 Then
            MsgBox("No program is associated with '" & lbl_FileName.Text & "' !", MsgBoxStyle.Exclamation, "Program not found !")
        Else
            Process.Start(Program, Chr(34) & FilePath & Chr(34))
        End If
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub frm_ActiveEncrypt_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ENC.EncryptTheFile(FilePath)
    End Sub
End Class
