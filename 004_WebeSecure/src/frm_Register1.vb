''' <summary>
''' Shows the token serial as a registration ID, fills any stored keys back in from the token, and
''' checks and stores new ones. Load clears the six key boxes and the ID box, then fills the ID only
''' if a token is present and logged in. Timer1 keeps polling until Slot_No is set, then reads the
''' serial and any stored keys and stops itself. Register checks the entered keys, replaces the
''' stored pair with encrypted copies, closes the form and clears the shared login globals. Typing,
''' clicking a box or closing the form removes any balloon tip.
''' </summary>
Public Class frm_Register1
  Private HasInfo As Boolean = False
  Private KEYGen1 As New KeyGen
  Private IsToken As Boolean = False
  Private IsInit As Boolean = False
  Private IsLogin As Boolean = False
  Private IsCDKeyExists As Boolean = False
  Private IsActKeyExists As Boolean = False
  ''' <summary>
  ''' One balloon tip is shared by all validation messages; each text and mouse handler calls
  ''' Destroy so a stale tip goes away once the user acts.
  ''' </summary>
  Private TT As New CBalloonToolTip

  Private Sub frm_Register1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Windows.Forms.Keys.Escape Then Me.Close()
  End Sub

  Private Sub frm_Register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    Me.Opacity = 1
    DrawFormBackGround(Me, Color.White, Color.Gray, 45)
    IsInit = IsInitToken

    ' Boxes are cleared before any token read, so they hold only what GetTokenID or the timer
    ' writes later.
    txt_ActKey1.Text = "" : txt_ActKey2.Text = ""
    txt_ActKey3.Text = "" : txt_CdKey1.Text = ""
    txt_CdKey2.Text = "" : txt_CdKey3.Text = ""
    txt_RegKey.Text = ""

    Call Me.GetTokenID()
    Call Me.GetCdKey()
    Call Me.GetActivationKey()
  End Sub

  Private Function GetCdKey() As String
    GetCdKey = ET.Get_Label()
  End Function
  Private Function GetActivationKey() As String
    GetActivationKey = ET.Get_KeyLabelByIndex(0, True)
  End Function

  Private Sub GetTokenID()
    If TokenPresent = True Then
      If LoginOK = True Then
        txt_RegKey.Text = ParseInt(ET.Get_Serial.Trim.ToUpper)
      End If
    End If
  End Sub
  ''' <summary>
  ''' Keeps each digit and replaces every other character with its character code, so "A1B" becomes
  ''' "65" &amp; "1" &amp; "66" = "65166". The serial is upper-cased first, so letters give codes 65
  ''' to 90.
  ''' </summary>
  Private Function ParseInt(ByVal SerialKey As String) As String
    Dim I As Integer = 0, CurrString As String = ""
    For I = 1 To SerialKey.Length
      CurrString = CurrString & CharToNum(CChar(Mid(SerialKey, I, 1)))
    Next
    Return CurrString
  End Function
  Private Function CharToNum(ByVal a As Char) As Integer
    ' Val of a single digit char gives 0 to 9, and Asc gives the character code for anything else.
    If Char.IsDigit(a) = True Then Return Val(a) Else Return Asc(a)
  End Function

  Private Sub txt_CdKey1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CdKey1.TextChanged
    Try
      ' Assigning Text moves the caret, so its position is saved and restored to let the user keep
      ' typing where they were.
      Dim curpos As Integer = txt_CdKey1.SelectionStart
      txt_CdKey1.Text = txt_CdKey1.Text.ToUpper
      txt_CdKey1.SelectionStart = curpos
      ' Five characters matches MaxLength, so a full group moves focus to the next box and the key
      ' can be typed straight through.
      If txt_CdKey1.Text.Length = 5 Then txt_CdKey2.Focus()
      TT.Destroy()
    Catch
    End Try
  End Sub
  Private Sub txt_CdKey2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CdKey2.TextChanged
    Try
      Dim curpos As Integer = txt_CdKey2.SelectionStart
      txt_CdKey2.Text = txt_CdKey2.Text.ToUpper
      txt_CdKey2.SelectionStart = curpos
      If txt_CdKey2.Text.Length = 5 Then txt_CdKey3.Focus()
      TT.Destroy()
    Catch
    End Try
  End Sub
  Private Sub txt_CdKey3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CdKey3.TextChanged
    Try
      Dim curpos As Integer = txt_CdKey3.SelectionStart
      txt_CdKey3.Text = txt_CdKey3.Text.ToUpper
      txt_CdKey3.SelectionStart = curpos
      ' The last product-key group moves on to the first activation-key group.
      If txt_CdKey3.Text.Length = 5 Then txt_ActKey1.Focus()
      TT.Destroy()
    Catch
    End Try
  End Sub
  Private Sub txt_ActKey1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ActKey1.TextChanged
    Try
      Dim curpos As Integer = txt_ActKey1.SelectionStart
      txt_ActKey1.Text = txt_ActKey1.Text.ToUpper
      txt_ActKey1.SelectionStart = curpos
      If txt_ActKey1.Text.Length = 5 Then txt_ActKey2.Focus()
      TT.Destroy()
    Catch
    End Try
  End Sub
  Private Sub txt_ActKey2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ActKey2.TextChanged
    Try
      Dim curpos As Integer = txt_ActKey2.SelectionStart
      txt_ActKey2.Text = txt_ActKey2.Text.ToUpper
      txt_ActKey2.SelectionStart = curpos
      If txt_ActKey2.Text.Length = 5 Then txt_ActKey3.Focus()
      TT.Destroy()
    Catch
    End Try
  End Sub
  Private Sub txt_ActKey3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_ActKey3.TextChanged
    Try
      Dim curpos As Integer = txt_ActKey3.SelectionStart
      txt_ActKey3.Text = txt_ActKey3.Text.ToUpper
      txt_ActKey3.SelectionStart = curpos
      TT.Destroy()
    Catch
    End Try
  End Sub

  Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
    ' Ticks are ignored while the form is hidden.
    If Me.Visible = False Then Exit Sub
    If Slot_No = -1 Then
    Else
      Try
        ET.GetTokenInfo(Slot_No)
        txt_RegKey.Text = ParseInt(Trim(ET.Get_Serial()).ToUpper())
        Call Me.GetRegistrationKeyInfo()
        ' The timer is turned off only after a successful read; if an exception is raised, the
        ' message is shown and the read is tried again on the next tick.
        Timer1.Enabled = False
      Catch ex As Exception
        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Registration Error")
      End Try
    End If
  End Sub

  Private Sub btn_Generate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Generate.Click
    Dim CDKey, ActKEY As String
    ' Length is checked before the range test, so a short first group reports "Incomplete" rather
    ' than "Invalid".
    If txt_CdKey1.Text.Length < 5 Or txt_CdKey2.Text.Length < 5 Or txt_CdKey3.Text.Length < 5 Then
      ShowToolTip(txt_CdKey1, TT, "Incomplete Cd Key", _
                  "Please Fill Cd Key", CBalloonToolTip.ttIconType.TTIconError, _
                  CBalloonToolTip.ttStyleEnum.TTBalloon, True)
      txt_CdKey1.Focus()
      Exit Sub
    End If
    ' Only the first group is checked here, and it must read as 80000 to 83000 inclusive. "81234"
    ' passes, while "8A000" reads as 8 and fails.
    If (Val(txt_CdKey1.Text) > 83000) Or (Val(txt_CdKey1.Text) < 80000) Then
      ShowToolTip(txt_CdKey1, TT, "Invalid CD Key", _
                  "You have entered wrong CD-KEY !", CBalloonToolTip.ttIconType.TTIconError, _
                  CBalloonToolTip.ttStyleEnum.TTBalloon, True)
      txt_CdKey1.Focus()
      Exit Sub
    End If

    If txt_ActKey1.Text.Length < 5 Or txt_ActKey2.Text.Length < 5 Or txt_ActKey3.Text.Length < 5 Then
      ShowToolTip(txt_ActKey1, TT, "Incomplete Activation Key", _
                  "Please Fill Activation Key", CBalloonToolTip.ttIconType.TTIconError, _
                  CBalloonToolTip.ttStyleEnum.TTBalloon, True)
      txt_ActKey1.Focus()
      Exit Sub
    End If

    ' Builds "XXXXX-XXXXX-XXXXX", 17 characters, the layout ParseCDKey and ParseActKEY slice
    ' apart.
    CDKey = txt_CdKey1.Text.Trim & "-" & txt_CdKey2.Text.Trim & "-" & txt_CdKey3.Text.Trim
    ActKEY = txt_ActKey1.Text.Trim & "-" & txt_ActKey2.Text.Trim & "-" & txt_ActKey3.Text.Trim

    ' The button stays off while the keys are checked against the registration ID shown in
    ' txt_RegKey.
    btn_Generate.Enabled = False
    If New RegToken.RegToken().RegKeyStatus(CDKey, ActKEY, txt_RegKey.Text) Then
      ' Old entries go first, so the token ends up with a single CDKey and a single ActKEY object.
      DeleteKEYS() 'Delete Old CD-KEY n Act-KEY
      CDKey = CODEC.EncryptString(CDKey)
      ActKEY = CODEC.EncryptString(ActKEY)

      ET.CreateKey(True, "CDKey", CDKey)
      ET.CreateKey(True, "ActKEY", ActKEY)
      ' The form is hidden before the message box, so only the message shows.
      Me.Opacity = 0
      MsgBox("E-Token Registered Successfully !" & vbCrLf & vbCrLf & _
             "You have to re-Login to proceed !", MsgBoxStyle.Information, "Successfull Operation")
      Me.Close()
      Call Me.OnLogoff()
    Else
      MsgBox("Invalid Activation Key !", MsgBoxStyle.Exclamation, "Error !")
    End If
    btn_Generate.Enabled = True
  End Sub

  ''' <summary>
  ''' Resets the shared token and login state, so the user has to sign in again.
  ''' </summary>
  Private Sub OnLogoff()
    Call DeleteLoginKey()
    TokenPresent = False
    IsInitToken = False
    LoginOK = False
    TokenPassword = ""
    LoginRequestDone = False
    RegisteredTokenFound = False
  End Sub

  Private Sub txt_CdKey1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txt_CdKey1.MouseDown, _
            txt_CdKey2.MouseDown, txt_CdKey3.MouseDown, txt_ActKey1.MouseDown, txt_ActKey2.MouseDown, txt_ActKey3.MouseDown
    TT.Destroy()
  End Sub

  Private Sub GetRegistrationKeyInfo()
    Dim ObjCount As Integer = ET.GetPrivateObjectCount()
    Dim I As Integer = 0, KeyVal As String = "", KeyLabel As String = ""
    For I = 0 To ObjCount - 1
      KeyLabel = ET.Get_KeyLabelByIndex(I, True)
      KeyVal = ET.Get_KeyValueByIndex(I, True)
      ' Labels are compared exactly and are case-sensitive, and they must match the names given to
      ' CreateKey in btn_Generate_Click.
      If KeyLabel = "CDKey" Then
        IsCDKeyExists = True
        ParseCDKey(KeyVal)
      ElseIf KeyLabel = "ActKEY" Then
        IsActKeyExists = True
        ParseActKEY(KeyVal)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Takes characters 1-5, 7-11 and 13-17 of the decrypted text, skipping the hyphens at positions
  ''' 6 and 12.
  ''' </summary>
  Public Sub ParseCDKey(ByVal KeyVal As String)
    KeyVal = CODEC.DecryptString(KeyVal)
    txt_CdKey1.Text = Microsoft.VisualBasic.Left(KeyVal, 5)
    txt_CdKey2.Text = Mid(KeyVal, 7, 5)
    txt_CdKey3.Text = Mid(KeyVal, 13, 5)
  End Sub
  Public Sub ParseActKEY(ByVal KeyVal As String)
    KeyVal = CODEC.DecryptString(KeyVal)
    txt_ActKey1.Text = Microsoft.VisualBasic.Left(KeyVal, 5)
    txt_ActKey2.Text = Mid(KeyVal, 7, 5)
    txt_ActKey3.Text = Mid(KeyVal, 13, 5)
  End Sub

  Private Sub DeleteKEYS()
    Dim ObjCount As Integer = ET.GetPrivateObjectCount()
    Dim I As Integer = 0, KeyLabel As String = "", Res As Integer = 0
    For I = 0 To ObjCount - 1
      KeyLabel = ET.Get_KeyLabelByIndex(I, True)
      If KeyLabel = "CDKey" Then
        Res = ET.DeleteObjectByIndex(I, True)
        If Res = -1 Then
        End If
      End If
    Next

    ' The object count is read again because the first pass may have removed objects.
    ObjCount = ET.GetPrivateObjectCount()
    For I = 0 To ObjCount - 1
      KeyLabel = ET.Get_KeyLabelByIndex(I, True)
      If KeyLabel = "ActKEY" Then
        Res = ET.DeleteObjectByIndex(I, True)
        If Res = -1 Then
        End If
      End If
    Next
  End Sub

  Private Sub frm_Register1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    TT.Destroy()
  End Sub
End Class
