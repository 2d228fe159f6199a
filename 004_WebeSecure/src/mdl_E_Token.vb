''' <summary>
''' Tracks a hardware security token session in module-wide state and decides whether the inserted
''' token is registered. CheckToken must run first: it stores the slot number that every later call
''' reads, and when no token is found it wipes the saved login files and session flags.
''' IsRegisteredToken and IsRegisteredTokenCommandLine log in with the stored password, falling back
''' to the login dialog. Both then hand off to AfterLogin, which reads the token's serial and its
''' two labelled private objects and passes them to RegToken for the final answer.
''' </summary>
Module mdl_E_Token
    Public glb_Frm_Login As New Frm_Login
    Public ET As New NewTokenDLL.Info
    Public IsInitToken As Boolean = False
    Public LoginOK As Boolean = False
    Public TokenPassword As String = ""
    Public LoginRequestDone As Boolean = False
    Public TokenPresent As Boolean
    ''' <summary>
    ''' Set by CheckToken; -1 means no token was selected, and the other methods treat that as "not
    ''' registered".
    ''' </summary>
    Public Slot_No As Int32
    Public RegisteredTokenFound As Boolean = False
    ''' <summary>
    ''' Holds the token's ActKEY object exactly as stored on the token (still encrypted), captured
    ''' by AfterLogin.
    ''' </summary>
    Public CurrentENCkey As String = ""
    Public Sub TokenInit()
        ET.InitToken()
    End Sub
    Public Function CheckToken() As Boolean
        Slot_No = ET.SelectToken()
        If Slot_No <> -1 Then
            TokenPresent = True
            Return True
        Else
            ' With no token present, the stored key and password files are blanked so the next
            ' session cannot reuse them.
            DeleteLoginKey()
            TokenPresent = False
            LoginRequestDone = False
            LoginOK = False
            TokenPassword = ""
            ' Close is wrapped so a form that was never shown or is already disposed does not stop
            ' the reset.
            Try
                glb_Frm_Login.Close()
            Catch
            End Try
            Return False

        End If
    End Function
    Public Function IsRegisteredToken() As Boolean
        If Slot_No <> -1 Then
            If LoginOK Then
                If Not RegisteredTokenFound Then
                    Return AfterLogin()
                Else
                    Return True
                End If
            Else

                ' The stored password is read from disk and decrypted before login; ET.Login
                ' returns -1 on failure.
                If ET.Login(CODEC.DecryptLoginPass(GetLoginPass), Slot_No) <> -1 Then
                    If Not RegisteredTokenFound Then
                        Return AfterLogin()
                    Else
                        Return True
                    End If
                Else
                    ' The interactive dialog is only offered when FormVisible is set (Main's
                    ' single-argument path); otherwise a failed stored login returns False.
                    If FormVisible = True Then

                        glb_Frm_Login = New Frm_Login
                        glb_Frm_Login.ShowDialog()
                        ' AfterLogin runs after the dialog closes and decides from the token's
                        ' contents.
                        Return AfterLogin()
                    Else
                        Return False
                    End If

                End If
            End If
        Else
            Return False
        End If
    End Function
    Public Function IsRegisteredTokenCommandLine() As Boolean
        If Slot_No <> -1 Then
            If LoginOK Then
                If Not RegisteredTokenFound Then
                    Return AfterLogin()
                Else
                    Return True
                End If
            Else

                If ET.Login(CODEC.DecryptLoginPass(GetLoginPass), Slot_No) <> -1 Then
                    If Not RegisteredTokenFound Then
                        Return AfterLogin()
                    Else
                        Return True
                    End If
                Else

                    ' Unlike IsRegisteredToken, this variant always falls back to the login
                    ' dialog, whatever FormVisible is.
                    glb_Frm_Login = New Frm_Login
                    glb_Frm_Login.ShowDialog()
                    Return AfterLogin()

                End If
            End If
        Else
            Return False
        End If

    End Function
    Public Function AfterLogin() As Boolean
        Dim TotalObjectCount As Integer
        Dim CDKey, ActKEY, Serial As String
        Dim Index As Integer
        Serial = ""
        CDKey = ""
        ActKEY = ""
        ET.GetTokenInfo(Slot_No)
        ' The trimmed, upper-cased serial is turned into a digit string by ParseInt before it is
        ' checked.
        Serial = ParseInt(Trim(ET.Get_Serial()).ToUpper)
        TotalObjectCount = ET.GetPrivateObjectCount
        For Index = 0 To TotalObjectCount - 1
            Dim KL, KV As String
            KL = ET.Get_KeyLabelByIndex(Index, True)
            KV = ET.Get_KeyValueByIndex(Index, True)
            ' Labels are matched exactly; if a label occurs more than once, the last matching
            ' object wins.
            If KL = "CDKey" Then
                CDKey = CODEC.DecryptString(KV)
            ElseIf KL = "ActKEY" Then
                ActKEY = CODEC.DecryptString(KV)
                CurrentENCkey = KV
                ' The still-encrypted ActKEY is re-encrypted and written to the login key file as
                ' a side effect of every check.
                SaveLoginKey(CODEC.EncryptLoginPass(CurrentENCkey))
            End If

        Next
        ' All three values must be non-empty; a token lacking either object fails without calling
        ' RegKeyStatus.
        If CDKey.Length > 0 And ActKEY.Length > 0 And Serial.Length > 0 Then
            Return New RegToken.RegToken().RegKeyStatus(CDKey, ActKEY, Serial)
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Maps each character through CharToNum and joins the decimal results, e.g. "A1" becomes "65"
    ''' &amp; "1" = "651".
    ''' </summary>
    Private Function ParseInt(ByVal SerialKey As String) As String
        Dim TempSTR As String = ""
        For Index As Integer = 1 To SerialKey.Length
            TempSTR &= CharToNum(Mid$(SerialKey, Index, 1))
        Next
        Return TempSTR
    End Function
    Private Function CharToNum(ByVal a As Char) As Integer
        If Char.IsDigit(a) Then
            ' Digits map to their own value (e.g. '7' to 7), and any other character maps to its
            ' character code (e.g. 'A' to 65).
            Return Val(a)
        Else
            Return Asc(a)
        End If
    End Function
End Module
