Imports System.IO


Partial Public Class Frm_Login
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Required for Windows Form Designer support
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' One balloon tooltip is shared by every handler on the form, and it is destroyed on text
    ''' change, on leaving a box and on closing, so at most one warning balloon is visible at a
    ''' time.
    ''' </summary>
    Dim TT As New CBalloonToolTip

#Region "**Functions**"

    Private Sub txt_Password_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Password.KeyDown
        ' Pressing Enter in the password box runs the same check as the Login button.
        If e.KeyCode = Keys.Enter Then
            CheckLogin()
        End If
    End Sub

    ''' <summary>
    ''' Only this method sets LoginOK to True. Every failure path leaves LoginOK False and
    ''' TokenPassword empty, so no stale password survives a failed attempt.
    ''' </summary>
    Private Sub CheckLogin()
        ' The text is trimmed before the check, so a password of only spaces, such as "   "
        ' (length 0 after Trim), counts as blank.
        If txt_Password.Text.Trim.Length <= 0 Then
            txt_Password.Focus()
            ShowToolTip(txt_Password, TT, "Blank Password", "Please enter Password to Login !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
            DeleteLoginKey()
            LoginOK = False
            TokenPassword = ""
        Else
            If TokenPresent Then
                ' In this method only a return value of exactly 1 counts as success. The token
                ' receives the trimmed text, while the next line stores the untrimmed text, so "
                ' abc " logs in as "abc" but TokenPassword holds " abc ".
                If ET.Login(txt_Password.Text.Trim, Slot_No) = 1 Then
                    LoginOK = True
                    TokenPassword = txt_Password.Text
                    SaveLoginPass(CODEC.EncryptLoginPass(TokenPassword))
                    txt_Password.Text = ""
                    ' The log file is opened for append, adding one timestamp line per success.
                    ' StreamWriter does not create the Log folder, so that folder must already
                    ' exist or this line throws.
                    Dim SW As New StreamWriter(Application.StartupPath & "\Log\LoginOK.txt", True)
                    SW.Write(Now.ToString & vbCrLf)
                    SW.Close()
                    ' Closing the form raises Closing and Closed, which destroy the tooltip.
                    Me.Close()
                Else
                    ' The saved login key is removed and a failure timestamp is appended before
                    ' the state is reset and the user is prompted again.
                    DeleteLoginKey()
                    Dim SW As New StreamWriter(Application.StartupPath & "\Log\LoginFail.txt", True)
                    SW.Write(Now.ToString & vbCrLf)
                    SW.Close()
                    LoginOK = False
                    TokenPassword = ""
                    txt_Password.Text = ""
                    txt_Password.Focus()
                    ShowToolTip(txt_Password, TT, "Invalid Password", "Please enter a valid password !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
                End If
            Else
                ' With no token present, nothing is logged and LoginOK and TokenPassword are left
                ' unchanged.
                MsgBox("Please Insert Security Token !", MsgBoxStyle.Exclamation, "Token not found !")
            End If
        End If
    End Sub

    Private Sub Btn_login_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_login.Click
        CheckLogin()
    End Sub

    ''' <summary>
    ''' Each file is created empty only when missing, and append False matters only then, so
    ''' existing log history is never truncated here.
    ''' </summary>
    Private Sub CheckLogFiles()
        If Not File.Exists(Application.StartupPath & "\Log\LoginOK.txt") Then
            Dim SW As New StreamWriter(Application.StartupPath & "\Log\LoginOK.txt", False)
            SW.Close()
        End If
        If Not File.Exists(Application.StartupPath & "\Log\LoginFail.txt") Then
            Dim SW As New StreamWriter(Application.StartupPath & "\Log\LoginFail.txt", False)
            SW.Close()
        End If
    End Sub

    Private Sub Frm_Login_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape reaches the form even while a text box has focus because KeyPreview is set to
        ' True.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub Frm_Login_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckLogFiles()
        txt_Password.Focus()
        ' The token slot is logged out on every load, so each login attempt starts from a
        ' logged-out session.
        ET.Logout(Slot_No)
        txt_Password.Focus()
        DrawFormBackGround(Me, Color.White, Color.SteelBlue, 0)
        txt_Password.Focus()
    End Sub

    Private Sub Btn_More_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_More.Click
        ' The button caption is the only record of whether the change-password rows are shown, so
        ' renaming either caption breaks the toggle. A height of 220 reveals the rows at y 125 to
        ' 176, and 136 hides them again. The background is redrawn because the client area changed
        ' size.
        If Btn_More.Text = "&More Options" Then
            Btn_More.Text = "&Hide Options"
            Me.Height = 220
            DrawFormBackGround(Me, Color.White, Color.SteelBlue, 0)
        Else
            If Btn_More.Text = "&Hide Options" Then
                Btn_More.Text = "&More Options"
                Me.Height = 136
                DrawFormBackGround(Me, Color.White, Color.SteelBlue, 0)
            End If
        End If
    End Sub

    Private Sub Btn_Change_Password_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Change_Password.Click
        ' The checks run in order, and the first one that fails focuses its box, shows a balloon
        ' and stops. All lengths and comparisons use trimmed text.
        If txt_Password.Text.Trim.Length <= 0 Then
            txt_Password.Focus()
            ShowToolTip(txt_Password, TT, "Blank Old Password", "Please enter Old Password to Login !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        ElseIf Txt_Pass1.Text.Trim.Length <= 0 Then
            Txt_Pass1.Focus()
            ShowToolTip(Txt_Pass1, TT, "New Password Not Given !", "Please enter new Password !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        ElseIf Txt_Pass1.Text.Trim.Length <= 7 Then
            Txt_Pass1.Focus()
            ShowToolTip(Txt_Pass1, TT, "Minimum Password length should be 8 !", "Minimum length should be 8 !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        ElseIf Txt_Pass2.Text.Trim.Length <= 0 Then
            Txt_Pass2.Focus()
            ShowToolTip(Txt_Pass2, TT, "Password Not confirmed !", "Please Re-enter new Password to Confirm !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        ElseIf Txt_Pass2.Text.Trim <> Txt_Pass1.Text.Trim Then
            Txt_Pass2.Focus()
            ShowToolTip(Txt_Pass2, TT, "Password Not Match !", "Please Re-enter new Password same as above !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        Else
            If TokenPresent Then
                ' As in CheckLogin, only a return value of exactly 1 counts as a successful login
                ' with the old password. The old password is then passed again to SetNewPassword.
                If ET.Login(txt_Password.Text.Trim, Slot_No) = 1 Then
                    If ET.SetNewPassword(txt_Password.Text.Trim, Txt_Pass1.Text.Trim) <> -1 Then
                        ' The slot is logged out after SetNewPassword whatever its outcome. After
                        ' a success all three boxes are cleared, and after a failure they keep
                        ' their text.
                        ET.Logout(Slot_No)
                        MsgBox("Password Changed successfully !", MsgBoxStyle.Information, "Password Changed !")
                        Txt_Pass1.Text = ""
                        Txt_Pass2.Text = ""
                        txt_Password.Text = ""
                    Else
                        ET.Logout(Slot_No)
                        MsgBox("There is a Problem while changing the password !Password not changed !", MsgBoxStyle.Exclamation, "Error : Password not changed !")
                    End If
                Else
                    txt_Password.Focus()
                    ShowToolTip(txt_Password, TT, "Invalid Password", "Please enter a valid password !", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
                End If
            Else
                MsgBox("Please Insert Security Token !", MsgBoxStyle.Exclamation, "Token not found !")
            End If
        End If
    End Sub

    Private Sub Frm_Login_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The tooltip is destroyed in both Closing and Closed, so Destroy runs twice on every
        ' close.
        TT.Destroy()
    End Sub

    Private Sub txt_Password_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Password.Enter
        ' Caps Lock is tested only when focus enters the box, not on each keystroke, so turning it
        ' on while typing shows no warning.
        If CapsLockOn() Then
            ShowToolTip(txt_Password, TT, "CAPS Lock is ON !", "Having CAPS Lock ON may cause you to" & vbCrLf & "enter your password incorrectly." & vbCrLf & vbCrLf & "You should press CAPS Lock to turn it off " & vbCrLf & "before entering your passrowd.", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        End If
    End Sub

    Private Sub Txt_Pass1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Pass1.Enter
        If CapsLockOn() Then
            ShowToolTip(Txt_Pass1, TT, "CAPS Lock is ON !", "Having CAPS Lock ON may cause you to" & vbCrLf & "enter your password incorrectly." & vbCrLf & vbCrLf & "You should press CAPS Lock to turn it off " & vbCrLf & "before entering your passrowd.", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        End If
    End Sub
    Private Sub Txt_Pass2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt_Pass2.Enter
        If CapsLockOn() Then
            ShowToolTip(Txt_Pass2, TT, "CAPS Lock is On !", "Having CAPS Lock ON may cause you to" & vbCrLf & "enter your password incorrectly." & vbCrLf & vbCrLf & "You should press CAPS Lock to turn it off " & vbCrLf & "before entering your passrowd.", CBalloonToolTip.ttIconType.TTIconWarning, CBalloonToolTip.ttStyleEnum.TTBalloon, True)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all three boxes, so the first keystroke in any of them dismisses whatever
    ''' validation balloon is showing.
    ''' </summary>
    Private Sub txt_Password_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Password.TextChanged, Txt_Pass1.TextChanged, Txt_Pass2.TextChanged
        TT.Destroy()
    End Sub

    Private Sub Frm_Login_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        TT.Destroy()
    End Sub

    Private Sub Frm_Login_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Every time the form is reactivated, focus returns to the old-password box, even if the
        ' user was typing in a new-password box.
        txt_Password.Focus()
    End Sub

    ''' <summary>
    ''' Leaving any of the three boxes removes its balloon, so a warning never stays beside a box
    ''' that no longer has focus.
    ''' </summary>
    Private Sub txt_Password_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Password.Leave, Txt_Pass1.Leave, Txt_Pass2.Leave
        TT.Destroy()
    End Sub

#End Region

End Class
