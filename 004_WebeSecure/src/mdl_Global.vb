' Shared helpers and the program entry point. Main picks a mode from the argument count: no
' arguments opens the main window if no other copy of the process is running; one argument opens
' an encrypted file; two arguments carry a path and an encrypt or decrypt verb for a file or
' folder. The file modes first pass through the token checks in mdl_E_Token, which read and write
' the two login files handled at the bottom of this module. The remaining routines cover gradient
' backgrounds, balloon tooltips, file association lookup, and time and size formatting.
Imports System.Diagnostics
Imports Microsoft.Win32
Module mdl_Global
    Public GLB_WIDTH_RATIO As Double
    Public GLB_HEIGHT_RATIO As Double
    Public glb_Frm_WEB_e_SECURE As frm_ActiveEncrypt
    ''' <summary>
    ''' Process1 is declared WithEvents so it can raise events into this module.
    ''' </summary>
    Private WithEvents Process1 As Process
    Public ENC1 As New ENC
    Public RunningAPPs1 As New RunningAPPs
    Public FSWList As New ArrayList
    Public AutoBackUpRunning As Boolean = False
    ''' <summary>
    ''' Main only launches the main window in the no-argument mode while this stays True.
    ''' </summary>
    Public ExeCallByShell As Boolean = True
    ''' <summary>
    ''' Read by IsRegisteredToken to decide whether the login dialog may be shown.
    ''' </summary>
    Public FormVisible As Boolean = False
    Public AdminClose As Boolean = False
#Region "CapsLock Check"
    Public Function CapsLockOn() As Boolean

        Return Control.IsKeyLocked(Keys.CapsLock)

    End Function

    ''' <summary>
    ''' Win32 declaration returning the state of the virtual key given by nVirtKey.
    ''' </summary>
    Public Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer
#End Region
    Public SysEventsWatcher As New MySystemEvents
#Region "Register Com Dll"
    Public Sub RegisterCOM()
        Dim windir As String = Environment.GetEnvironmentVariable("windir")
        Dim comregpath As String = ""

        ' Registration runs only if the framework folder holding Regasm and the DLL beside the
        ' executable both exist; otherwise the call does nothing.
        If IO.Directory.Exists(windir & "\Microsoft.NET") = True Then
            If IO.Directory.Exists(windir & "\Microsoft.NET\Framework") = True Then
                If IO.Directory.Exists(windir & "\Microsoft.NET\Framework\v2.0.50727") = True Then
                    If IO.File.Exists(Application.StartupPath & "\WebESecureBar.dll") = True Then
                        ' The DLL path is wrapped in quote characters (Chr(34)) so a startup
                        ' folder containing spaces stays one argument; /codebase records the DLL's
                        ' file location in the registration.
                        comregpath = windir & "\Microsoft.NET\Framework\v2.0.50727\Regasm.exe " & Chr(34) & Application.StartupPath & "\WebESecureBar.dll" & Chr(34) & " /codebase"
                        Try
                            ' Shell runs hidden and waits for Regasm to exit; any failure to start
                            ' it is ignored.
                            Shell(comregpath, vbHide, True)
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If
        End If
    End Sub
#End Region
#Region "Check Instance"
    Private Function CheckInstance() As Boolean
        Dim Banswer As Boolean = False
        Dim instances() As Process
        ' The current process is counted too, so more than one match means another process with
        ' this name is running.
        instances = Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)
        If instances.Length > 1 Then
            Banswer = True
        Else
        End If
        Return Banswer
    End Function
#End Region
#Region "Window Scanner Function"
    Public Function WindowFound(ByRef ParenForm As Form, ByVal WindowSTR As String) As Boolean
        Dim RunningProgramNames As ArrayList = RunningAPPs1.GetProgramList(ParenForm, "VALVINIX is NEO !")
        For I As Integer = 0 To RunningProgramNames.Count - 1
            ' CompareMethod.Text makes this a case-insensitive substring test against each entry
            ' in the running-program list.
            If InStr(RunningProgramNames.Item(I), WindowSTR, CompareMethod.Text) > 0 Then
                Return True
            End If
        Next
        Return False
    End Function
#End Region
#Region "Draw Form BackGround"
    Public Sub DrawFormBackGround(ByRef FRM As Form, ByVal Color1 As Color, ByVal Color2 As Color, ByVal Angle As Integer)
        ' The bitmap matches the form's current size, so this must be called again after a resize;
        ' a zero width or height makes the Bitmap constructor throw.
        Dim BackImage As New Bitmap(FRM.Width, FRM.Height)
        Dim Bounds As New Rectangle(0, 0, FRM.Width, FRM.Height)
        Dim GradientBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(Bounds, Color1, Color2, Angle)
        Dim GC As Graphics
        GC = Graphics.FromImage(BackImage)
        GC.FillRectangle(GradientBrush, Bounds)
        GC.Dispose()
        GradientBrush.Dispose()
        ' The new image is assigned before the old one is disposed, so the form never holds a
        ' disposed image.
        Dim OldImage As Image = FRM.BackgroundImage
        FRM.BackgroundImage = BackImage
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub
    ''' <summary>
    ''' Same rendering as DrawFormBackGround, but for a Panel.
    ''' </summary>
    Public Sub DrawPanelBackGround(ByRef FRM As Panel, ByVal Color1 As Color, ByVal Color2 As Color, ByVal Angle As Integer)
        Dim BackImage As New Bitmap(FRM.Width, FRM.Height)
        Dim Bounds As New Rectangle(0, 0, FRM.Width, FRM.Height)
        Dim GradientBrush As Drawing2D.LinearGradientBrush = New Drawing2D.LinearGradientBrush(Bounds, Color1, Color2, Angle)
        Dim GC As Graphics
        GC = Graphics.FromImage(BackImage)
        GC.FillRectangle(GradientBrush, Bounds)
        GC.Dispose()
        GradientBrush.Dispose()
        Dim OldImage As Image = FRM.BackgroundImage
        FRM.BackgroundImage = BackImage
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub
#End Region
#Region "Show ToolTip"
    Public Sub ShowToolTip(ByRef ControlName As Control, ByRef ToolTip As CBalloonToolTip, Optional ByVal Title As String = "Title", _
                              Optional ByVal TipText As String = "Sample Text", _
                              Optional ByVal TipIcon As CBalloonToolTip.ttIconType = CBalloonToolTip.ttIconType.TTIconError, _
                              Optional ByVal Style As CBalloonToolTip.ttStyleEnum = CBalloonToolTip.ttStyleEnum.TTBalloon, _
                              Optional ByVal PopUpOnDimand As Boolean = True)

        ' **Create the popup**
        ToolTip.Style = Style   ' The popup's icon and style
        ToolTip.Title = Title     ' The Tooltip title
        ToolTip.TipText = TipText    ' The Tooltip contents
        ToolTip.Icon = TipIcon   ' Set the tooltip icon

        ' ** If PopupOnDemand is true, the popup will display upon
        ' the control's MouseMove event.
        ToolTip.PopupOnDemand = PopUpOnDimand

        'Establish tooltip against the control
        ToolTip.CreateToolTip(ControlName.Handle.ToInt32)

        'Display the popup (the x and y coords are relative to the control)
        ToolTip.Show(ControlName.Width / 2, ControlName.Height / 2, ControlName.Handle.ToInt32)

    End Sub
#End Region
    ''' <summary>
    ''' Ensures the key file and the password file both exist, creating missing ones empty; existing
    ''' contents are left untouched.
    ''' </summary>
    Public Sub CreateLoginKey()
        If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll") Then
            CreateLoginKeyFile()
            WriteLoginKeyFile("")
        End If
        If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll") Then
            CreateLoginPassFile()
            WriteLoginPassFile("")
        End If
    End Sub
    Public Sub SaveLoginKey(ByVal KEYstr As String)
        WriteLoginKeyFile(KEYstr)
    End Sub
    Public Sub SaveLoginPass(ByVal PWD As String)
        WriteLoginPassFile(PWD)
    End Sub
    ''' <summary>
    ''' Both files are blanked rather than deleted, so later reads return an empty string.
    ''' </summary>
    Public Sub DeleteLoginKey()
        WriteLoginKeyFile("")
        WriteLoginPassFile("")
    End Sub
    Public Function GetLoginKey() As String
        Return ReadLoginKeyFile()
    End Function
    Public Function GetLoginPass() As String
        Return ReadLoginPassFile()
    End Function
    Private DecryptedFilePath As String = ""
    Public LiveMsg As Boolean = True
    ''' <summary>
    ''' Tuhins holds the command-line arguments; the argument count alone selects the mode.
    ''' </summary>
    Public Sub Main(ByVal Tuhins() As String)
        SecureLOG.InitLog()
        TokenInit()

        If Tuhins.Length = 0 Then
            ' A second copy with no arguments only shows a message and exits.
            If CheckInstance() = True Then
                MsgBox("Another instance of WEB-e-SECURE is running !", MsgBoxStyle.Information, "Closing WEB-e-SECURE")
            Else
                If ExeCallByShell = True Then
                    Try
                        Application.Run(New frm_Web_e_Secure())
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "WEB-e-SECURE")
                    End Try
                End If
            End If
        ElseIf Tuhins.Length = 1 Then
            ' Single-argument mode: a token must be present and registered before the file is
            ' opened.
            If CheckToken() Then
                FormVisible = True
                If IsRegisteredToken() Then
                    LoginOK = True
                    ' The path is expanded to its long form before being logged and decrypted.
                    Tuhins(0) = ENC.GetLongPathName(Tuhins(0), ENC.DirectoryPathLength.WindowsXP)
                    SecureLOG.WriteToOpenLog(Tuhins(0))
                    ' DecryptTheFile is given False here; on success the last four characters are
                    ' stripped, e.g. "report.docx.wes" becomes "report.docx".
                    If ENC.DecryptTheFile(Tuhins(0), False) = True Then
                        DecryptedFilePath = Left(Tuhins(0), Tuhins(0).Length - 4)
                        Dim Frm As New frm_ActiveEncrypt
                        Frm.SetFileName(DecryptedFilePath)
                        Frm.ShowDialog()
                    End If
                    ' The open-log entry is removed even if decryption failed.
                    SecureLOG.DeleteFromOpenLog(Tuhins(0))
                Else
                    MsgBox("You Can't Open This Document without a Registered Security E-Token !", MsgBoxStyle.Exclamation, "Please Register Your E-Token !")
                End If
            Else
                DeleteLoginKey()
                MsgBox("You Can't Open This Document without Security E-Token !", MsgBoxStyle.Exclamation, "Security E-Token Not Found !")
            End If


        ElseIf Tuhins.Length = 2 Then
            If CheckToken() Then

                If IsRegisteredTokenCommandLine() Then
                    LoginOK = True
                    Tuhins(0) = ENC.GetLongPathName(Tuhins(0), ENC.DirectoryPathLength.WindowsXP)
                    ' The verb is lower-cased first, so "EncFile" matches "encfile"; an unknown
                    ' verb does nothing.
                    Select Case LCase(Tuhins(1))
                        Case "encfile"
                            Dim TargetFile As New System.IO.FileInfo(Tuhins(0))
                            ' Files already ending in ".wes" (case-insensitive) are refused; Exit
                            ' Sub also skips DoRefresh.
                            If Right((Tuhins(0)), 4).ToLower = ".wes" Then
                                MsgBox(TargetFile.Name & " is an Encrypted File !" & vbNewLine & _
                                       "Encrypted files can not be Encrypted again !", MsgBoxStyle.Exclamation, _
                                       "Encrypted File Found !")
                                Exit Sub
                            End If
                            ENC.EncryptTheFile(Tuhins(0))
                            AddEncFile(TargetFile.Name, Tuhins(0))
                            DoRefresh()
                        Case "decfile"
                            Dim TargetFile As New System.IO.FileInfo(Tuhins(0))
                            If Right((Tuhins(0)), 4).ToLower <> ".wes" Then
                                MsgBox(TargetFile.Name & " is not an Encrypted File !" & vbNewLine & _
                                       "To Decrypted a file, you have to select an Encrypted File !" & vbNewLine & _
                                       "Please Select an Encrypted File !", MsgBoxStyle.Exclamation, _
                                       "Encrypted File not Found !")
                                Exit Sub
                            End If
                            If ENC.DecryptTheFile(Tuhins(0), False) Then
                                ' The name and path passed on are those of the decrypted file,
                                ' without the last four characters.
                                RemoveEncFile(Left(TargetFile.Name, TargetFile.Name.Length - 4), Left(Tuhins(0), Tuhins(0).Length - 4))
                            End If
                            DoRefresh()

                        Case "encfolder"
                            ' The folder is encrypted first, and only then added to the tracked
                            ' list.
                            ENC.EncryptTheFolder(Tuhins(0))
                            Dim TargetFolder As New System.IO.DirectoryInfo(Tuhins(0))
                            AddEncFolder(TargetFolder.Name, Tuhins(0))
                            DoRefresh()

                        Case "decfolder"
                            ' The folder leaves the tracked list only when DecryptTheFolder
                            ' reports success.
                            If ENC.DecryptTheFolder(Tuhins(0)) Then
                                Dim TargetFolder As New System.IO.DirectoryInfo(Tuhins(0))
                                RemoveEncFolder(TargetFolder.Name, Tuhins(0), ArrFSW)
                            End If
                            DoRefresh()

                    End Select
                Else
                    MsgBox("Security E-Token is not Registered!", MsgBoxStyle.Exclamation, "Please Register Your E-Token !")
                End If
            Else
                DeleteLoginKey()
                MsgBox("Security E-Token not found in USB port," & vbNewLine & "Please insert the E-Token!", MsgBoxStyle.Exclamation, "Security E-Token Not Found !")
            End If

        End If
    End Sub
#Region "Get File Associated Program"
    Public Function GetAssociatedProgram(ByVal FileExtension As String) As String
        Dim registeredProgram As String
        Dim registeredProgramPath() As String

        Dim registryKey As RegistryKey = Registry.ClassesRoot
        Dim keyValue As RegistryKey = Registry.ClassesRoot

        Try
            ' Missing leading dots are added, so "txt" and ".txt" look up the same key.
            If FileExtension.Substring(0, 1) <> "." Then FileExtension = "." & FileExtension

            registryKey = registryKey.OpenSubKey(FileExtension.Trim)
            ' The extension key's default value names the program class whose shell\open\command
            ' holds the launch command.
            registeredProgram = CStr(registryKey.GetValue(""))

            keyValue = keyValue.OpenSubKey(registeredProgram & "\shell\open\command")

            ' Splitting on quote characters separates a quoted executable path from its arguments.
            registeredProgramPath = Split(CStr(keyValue.GetValue(Nothing)), Chr(34))

            ' An unquoted command keeps element 0, e.g. "notepad.exe %1" gives "notepad.exe " with
            ' a trailing space.
            If registeredProgramPath(0).Trim.Length > 0 Then
                Return registeredProgramPath(0).Replace("%1", "")
            Else
                ' A quoted command leaves element 0 empty, e.g. "\"C:\app.exe\" \"%1\"" gives
                ' "C:\app.exe".
                Return registeredProgramPath(1).Replace("%1", "")
            End If

        Catch
            ' A missing key or value, or an empty extension, throws inside the Try, and the result
            ' is an empty string.
            Return ""

        End Try

    End Function
#End Region
#Region "Convert Time"
    ''' <summary>
    ''' Expects the 24-hour hour in the first two characters and the minutes in the last two. Str
    ''' puts a leading space before positive numbers, e.g. "13:45" gives " 1:45 PM".
    ''' </summary>
    Public Function TimeConvert(ByVal STime As String) As String
        Dim TT, HH As Integer

        HH = Val(Left(STime, 2))
        TT = HH - 12

        If TT < 0 Then
            ' Hour 00 becomes 12 AM, e.g. "00:30" gives " 12:30 AM".
            Return Str(If(HH = 0, 12, HH)) & ":" & Right(STime, 2) & " AM"
        Else
            ' Hour 12 stays 12 PM; later hours subtract 12, e.g. "23:10" gives " 11:10 PM".
            Return Str(If(HH = 12, 12, HH - 12)) & ":" & Right(STime, 2) & " PM"
        End If

    End Function
#End Region
#Region "Get File Size"
    Public Function GetFileSize(ByVal FilePath As String) As Long
        Dim FSO As Scripting.FileSystemObject
        Dim File As Scripting.File

        ' A missing file returns 0, the same as an empty file.
        If IO.File.Exists(FilePath) Then
            FSO = New Scripting.FileSystemObject
            File = FSO.GetFile(FilePath)
            Return File.Size
        Else
            Return 0
        End If

    End Function
#End Region
#Region "Get File Parent Folder"
    Public Function GetFileParent(ByVal FilePath As String) As String
        If IO.File.Exists(FilePath) Then
            Dim Fil As New IO.FileInfo(FilePath)
            Return Fil.DirectoryName
        Else
            Return ""
        End If

    End Function
#End Region
#Region "Get Directory Size"
    Public Function GetDirectorySize(ByVal DirectoryPath As String) As Long
        Dim FSO As Scripting.FileSystemObject
        Dim Folder As Scripting.Folder

        If IO.Directory.Exists(DirectoryPath) Then
            FSO = New Scripting.FileSystemObject
            Folder = FSO.GetFolder(DirectoryPath)
            ' FileSystemObject's Folder.Size totals the folder's contents including subfolders.
            Return Folder.Size
        Else
            Return 0
        End If

    End Function
#End Region
#Region "Convert Size"
    ''' <summary>
    ''' Obj is parsed with Val, so non-numeric text counts as 0 and gives "0 Bytes".
    ''' </summary>
    Public Function GetSize(ByVal Obj As String) As String
        Dim KB1, MB1, GB1 As Double
        KB1 = Val(Obj) / 1024
        MB1 = Val(Obj) / (1024 * 1024)
        GB1 = Val(Obj) / (1024 * 1024 * 1024)
        ' Each unit is used until its value reaches 1024, e.g. "1536" gives KB1 = 1.5 and returns
        ' "1.50 KB".
        If KB1 < 1 Then
            Return Format(Val(Obj), "###0") & " Bytes"
        ElseIf KB1 < 1024 And KB1 <> 0 Then
            Return Format(KB1, "###0.00") & " KB"
        ElseIf MB1 < 1024 And MB1 <> 0 Then
            Return Format(MB1, "###0.00") & " MB"
        ElseIf GB1 < 1024 And GB1 <> 0 Then
            Return Format(GB1, "###0.00") & " GB"
        Else
            ' Reached once the size is 1024 GB or more.
            Return "Over 1024 GB"
        End If
    End Function
#End Region
#Region "Create Login Key Files"
    Public Sub CreateLoginKeyFile()
        If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll") Then
            ' StreamWriter with append False creates the file; an error such as missing write
            ' access to the system folder propagates to the caller.
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll", False)
            FL.Write("")
            FL.Close()
        End If
    End Sub
    Public Sub CreateLoginPassFile()
        If Not IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll") Then
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll", False)
            FL.Write("")
            FL.Close()
        End If
    End Sub
#End Region
#Region "Set Login Key Values"
    ''' <summary>
    ''' The whole file is replaced with Str; if the file is missing it is created first, so the
    ''' write never needs a prior CreateLoginKey.
    ''' </summary>
    Public Sub WriteLoginKeyFile(ByVal [Str] As String)
        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll") Then
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll", False)
            FL.Write([Str])
            FL.Close()
        Else
            CreateLoginKeyFile()
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll", False)
            FL.Write([Str])
            FL.Close()
        End If
    End Sub
    ''' <summary>
    ''' Same overwrite rule as WriteLoginKeyFile, applied to the password file.
    ''' </summary>
    Public Sub WriteLoginPassFile(ByVal [Str] As String)
        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll") Then
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll", False)
            FL.Write([Str])
            FL.Close()
        Else
            CreateLoginPassFile()
            Dim FL As New IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll", False)
            FL.Write([Str])
            FL.Close()
        End If
    End Sub
#End Region
#Region "Get Stored Login Key Values"
    ''' <summary>
    ''' Returns the whole file; if the file is missing it is recreated empty and an empty string is
    ''' returned.
    ''' </summary>
    Public Function ReadLoginKeyFile() As String
        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll") Then
            Dim [Str] As String = ""
            Dim FL As New IO.StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx31.dll")
            [Str] = FL.ReadToEnd
            FL.Close()
            Return [Str]
        Else
            CreateLoginKeyFile()
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Mirrors ReadLoginKeyFile for the password file that IsRegisteredToken decrypts before
    ''' logging in.
    ''' </summary>
    Public Function ReadLoginPassFile() As String
        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll") Then
            Dim [Str] As String = ""
            Dim FL As New IO.StreamReader(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx21.dll")
            [Str] = FL.ReadToEnd
            FL.Close()
            Return [Str]
        Else
            CreateLoginPassFile()
            Return ""
        End If
    End Function
#End Region

End Module
