Imports System.IO

''' <summary>
''' Registers a component DLL from the program's own folder for COM use and paints the dialog
''' background. On load the form gets a white-to-steel-blue gradient bitmap. The Register button
''' checks the .NET 2.0 framework folder under the Windows directory and the DLL, then runs that
''' framework's Regasm with /codebase and reports the result in lbl_Reg.
''' </summary>
Public Class RegisterCOM
    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        Me.Close()
    End Sub

    Private Sub btn_Register_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Register.Click
        ' windir gives the Windows folder, and each nested check appends one more path level.
        Dim windowsPath As String = Environment.GetEnvironmentVariable("windir")

        If Directory.Exists(windowsPath & "\Microsoft.NET") Then
            If Directory.Exists(windowsPath & "\Microsoft.NET\Framework") Then
                If Directory.Exists(windowsPath & "\Microsoft.NET\Framework\v2.0.50727") Then
                    If File.Exists(Application.StartupPath & "\WebESecureBar.dll") Then
                        ' The DLL's path is quoted so spaces survive.
                        Dim regasmPath As String = windowsPath & "\Microsoft.NET\Framework\v2.0.50727\Regasm.exe"
                        Me.PictureBox1.Visible = True
                        Try
                            ' The form waits until Regasm exits; an exception or Regasm's error
                            ' exit code selects the failure text.
                            Dim Regasm As Process = Process.Start(New ProcessStartInfo(regasmPath, """" & Application.StartupPath & "\WebESecureBar.dll"" /codebase") With {.WindowStyle = ProcessWindowStyle.Hidden})
                            Regasm.WaitForExit()
                            If Regasm.ExitCode <> 0 Then Throw New ApplicationException("Regasm exited with code " & Regasm.ExitCode)
                            Me.lbl_Reg.Text = "Registration process completed sucessfully."
                        Catch ex As Exception
                            Me.lbl_Reg.Text = "Fail to Register Components."
                        End Try
                    Else
                        MsgBox("Unable to find required DLL files.")
                    End If
                Else
                    MsgBox("Unable to find Framework directory.")
                End If
            End If
        End If
    End Sub

    Private Sub RegisterCOM_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' At 270 degrees the gradient runs upward, putting white at the bottom and steel blue at
        ' the top.
        Me.DrawFormBackGround(Me, Color.White, Color.SteelBlue, 270)
    End Sub

    Public Sub DrawFormBackGround(ByRef FRM As System.Windows.Forms.Form, ByVal Color1 As Color, ByVal Color2 As Color, ByVal Angle As Integer)
        ' The bitmap uses the form's outer size at load and is painted only once.
        Dim btm As Drawing.Bitmap = New Drawing.Bitmap(FRM.Width, FRM.Height)
        Dim rect As Drawing.Rectangle = New Drawing.Rectangle(0, 0, FRM.Width, FRM.Height)
        Dim BackgroundBrush As Drawing.Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(rect, Color1, Color2, Angle)
        Dim pGraphics As Drawing.Graphics = System.Drawing.Graphics.FromImage(btm)
        pGraphics.FillRectangle(BackgroundBrush, rect)
        pGraphics.Dispose()
        BackgroundBrush.Dispose()
        FRM.BackgroundImage = btm
    End Sub
End Class
