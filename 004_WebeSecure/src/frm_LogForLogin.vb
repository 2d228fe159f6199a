Imports System.IO

Public Class frm_LogForLogin

    ''' <summary>
    ''' Opening LoginOK.txt with append set to False truncates it, or creates it if absent. Writing
    ''' nothing leaves it empty. The file is then read back, so the box shows what is actually on
    ''' disk.
    ''' </summary>
    Private Sub Btn_ClearSuccessLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ClearSuccessLog.Click
        Dim objSW As StreamWriter = New StreamWriter(Application.StartupPath & "\Log\LoginOK.txt", False)
        objSW.Write("")
        objSW.Close()

        Dim objSR As StreamReader = New StreamReader(Application.StartupPath & "\Log\LoginOK.txt")
        txt_Success.Text = objSR.ReadToEnd
        objSR.Close()
    End Sub

    ''' <summary>
    ''' Works like the success-log handler, but on LoginFail.txt and txt_UnSuccess.
    ''' </summary>
    Private Sub Btn_ClearUnSuccessLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ClearUnSuccessLog.Click
        Dim objSW As StreamWriter = New StreamWriter(Application.StartupPath & "\Log\LoginFail.txt", False)
        objSW.Write("")
        objSW.Close()

        Dim objSR As StreamReader = New StreamReader(Application.StartupPath & "\Log\LoginFail.txt")
        txt_UnSuccess.Text = objSR.ReadToEnd
        objSR.Close()
    End Sub

    ''' <summary>
    ''' This fires even while a text box has focus, because the designer sets KeyPreview to True.
    ''' </summary>
    Private Sub frm_LogForLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Both logs are read whole, once, when the form opens. Entries written later appear only after
    ''' reopening the form, or as an empty box after a clear.
    ''' </summary>
    Private Sub frm_LogForLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawFormBackGround(Me, Color.SteelBlue, Color.White, 90)
        ' Before the first login neither log exists yet; appending nothing creates an empty one.
        File.AppendAllText(Application.StartupPath & "\Log\LoginFail.txt", "")
        File.AppendAllText(Application.StartupPath & "\Log\LoginOK.txt", "")

        Dim objSR_fail As StreamReader = New StreamReader(Application.StartupPath & "\Log\LoginFail.txt")
        txt_UnSuccess.Text = objSR_fail.ReadToEnd
        objSR_fail.Close()

        Dim objSR_succ As StreamReader = New StreamReader(Application.StartupPath & "\Log\LoginOK.txt")
        txt_Success.Text = objSR_succ.ReadToEnd
        objSR_succ.Close()
    End Sub
End Class
