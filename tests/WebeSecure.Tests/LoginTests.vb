''' <summary>
''' The token login, with the e-Token stand-in inserted.
''' </summary>
Public Class LoginTests
    Implements IDisposable

    ''' <summary>
    ''' This is initialised before the constructor runs, so CheckToken runs with ETOKEN_DIR already
    ''' set.
    ''' </summary>
    Private ReadOnly TokenDir As String = InsertToken()

    Public Sub New()
        SecureLOG.InitLog()
        CheckToken()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveToken(TokenDir)
    End Sub

    Private Shared Function Lines(ByVal FileName As String) As Integer
        ' A missing log counts as zero lines, so the counts work before a first entry exists.
        Return If(File.Exists(FileName), File.ReadAllLines(FileName).Length, 0)
    End Function

    Private Shared Function TryLogin(ByVal Password As String) As Boolean
        Dim Frm As New Frm_Login
        Frm.Show()
        Frm.txt_Password.Text = Password
        Frm.Btn_login.PerformClick()
        ' Close is skipped when the click has already disposed the form.
        If Not Frm.IsDisposed Then Frm.Close()
        ' The outcome is read from the module flag, not from the form.
        Return LoginOK
    End Function

    <Fact>
    Public Sub LoginAcceptsTheTokenPasswordAndRefusesAWrongOrBlankOne()
        Dim OkLog As String = Application.StartupPath & "/Log/LoginOK.txt"
        Dim FailLog As String = Application.StartupPath & "/Log/LoginFail.txt"
        Dim OkCount As Integer = Lines(OkLog), FailCount As Integer = Lines(FailLog)

        Assert.False(TryLogin("wrong-password"))
        Assert.Equal(FailCount + 1, Lines(FailLog))
        ' A blank password must not add a line to the success log.
        Assert.False(TryLogin("   "))
        Assert.Equal(OkCount, Lines(OkLog))

        ' This is the password that InsertToken writes into token.xml.
        Assert.True(TryLogin("1234567890"))
        Assert.Equal(OkCount + 1, Lines(OkLog))
        ' After a successful login, the saved pass decrypts back to the typed password.
        Assert.Equal("1234567890", CODEC.DecryptLoginPass(GetLoginPass()))
    End Sub
End Class

''' <summary>
''' Inserts the e-Token stand-in (a token.xml in its own folder) and takes it out again, together
''' with the login state and the login key files the program keeps in the system folder.
''' </summary>
Friend Module TestToken
    Public Function InsertToken() As String
        Dim TokenDir As String = Path.Combine(Path.GetTempPath(), "etoken-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(TokenDir)
        File.WriteAllText(Path.Combine(TokenDir, "token.xml"), "<token><serial>0012A5F7</serial><label>eToken</label><password>1234567890</password><publicMemory>32768</publicMemory></token>")
        Environment.SetEnvironmentVariable("ETOKEN_DIR", TokenDir)
        Return TokenDir
    End Function

    Public Sub RemoveToken(ByVal TokenDir As String)
        ' The logout happens before the flags are cleared and the token folder is deleted.
        ET.Logout(Slot_No)
        LoginOK = False
        RegisteredTokenFound = False
        Directory.Delete(TokenDir, True)
        ' Paths that start with "/" resolve against the root of the current drive.
        File.Delete("/WINSdx21.dll")
        File.Delete("/WINSdx31.dll")
    End Sub
End Module
