' Drives the registration form end to end. Each test points the windir environment variable at a
' folder, clicks the form's register button, and compares the result with the expected outcome.
' The result is the joined message-box texts followed by the status label's text. Register owns
' the form's lifetime and passes the click to Answering, which closes any message box the click
' raises. Tests that move or replace WebESecureBar.dll beside the test binaries put it back in
' Finally blocks.
Imports System.IO
Imports Xunit

Public Class RegisterCOMTests
    ''' <summary>
    ''' The result is the message-box texts joined with "|", with the label text appended directly.
    ''' When no box appears, the result is just the label text, which is what the Equal assertions
    ''' rely on.
    ''' </summary>
    Private Shared Function Register(ByVal windir As String) As String
        ' This is a process-wide setting that stays set after the helper returns, so each test
        ' sets its own value first.
        Environment.SetEnvironmentVariable("windir", windir)
        Dim form As New RegisterCOM.RegisterCOM()
        form.Show()
        Try
            ' Find with True searches nested containers. Indexing (0) requires that the control
            ' exists.
            Dim messages As List(Of String) = Answering(Sub() CType(form.Controls.Find("btn_Register", True)(0), Button).PerformClick())
            Return String.Join("|", messages) & CType(form.Controls.Find("lbl_Reg", True)(0), Label).Text
        Finally
            form.Close()
        End Try
    End Function

    <Fact>
    Public Sub RegisterRunsRegasmOnTheToolbar()
        Dim windir As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", "windows"))
        Assert.True(File.Exists(Application.StartupPath & "/WebESecureBar.dll"))
        Assert.Equal("Registration process completed sucessfully.", Register(windir))
    End Sub

    <Fact>
    Public Sub RegisterReportsAFailureOfRegasm()
        Dim windir As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", "windows"))
        ' The real DLL is moved aside rather than deleted, so that Finally can restore it.
        File.Move(Application.StartupPath & "/WebESecureBar.dll", Application.StartupPath & "/WebESecureBar.dll.away")
        Try
            ' Regasm ends with an error on a file that is no assembly.
            File.WriteAllText(Application.StartupPath & "/WebESecureBar.dll", "not an assembly")
            Assert.Equal("Fail to Register Components.", Register(windir))
        Finally
            File.Delete(Application.StartupPath & "/WebESecureBar.dll")
            File.Move(Application.StartupPath & "/WebESecureBar.dll.away", Application.StartupPath & "/WebESecureBar.dll")
        End Try
    End Sub

    <Fact>
    Public Sub RegisterReportsAMissingFrameworkOrDll()
        ' A new, uniquely named temp folder starts with no version folder under Framework.
        Dim windir As String = Path.Combine(Path.GetTempPath(), "windir-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(windir, "Microsoft.NET", "Framework"))
        Try
            ' StartsWith checks the first message-box text, because the label text follows it in
            ' the joined result.
            Assert.StartsWith("Unable to find Framework directory.", Register(windir))
            ' Adding this folder passes the framework check, so the next call reaches the DLL
            ' check.
            Directory.CreateDirectory(Path.Combine(windir, "Microsoft.NET", "Framework", "v2.0.50727"))
            File.Move(Application.StartupPath & "/WebESecureBar.dll", Application.StartupPath & "/WebESecureBar.dll.away")
            Try
                Assert.StartsWith("Unable to find required DLL files.", Register(windir))
            Finally
                File.Move(Application.StartupPath & "/WebESecureBar.dll.away", Application.StartupPath & "/WebESecureBar.dll")
            End Try
        Finally
            Directory.Delete(windir, True)
        End Try
    End Sub
End Class
