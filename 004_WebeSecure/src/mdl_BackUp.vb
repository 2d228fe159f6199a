Imports System.IO

''' <summary>
''' Runs the scheduled backups read from Config.xml, checked against the current clock text. Each
''' due schedule is copied or zipped into a folder named by date and time slot, and mail and
''' address-book folders go to per-user subfolders. The module also counts over-aged and over-sized
''' backups in the history logs for the tray balloon alert. Its public fields are shared state that
''' other forms set or read, for example the clock text, the fallback backup root and the profile
''' list.
''' </summary>
Module mdl_BackUp
    Public SHL As New Shell32.Shell
    Public FSO As New Scripting.FileSystemObject
    ''' <summary>
    ''' Set to True for the whole of DoBackUp and cleared after its Try block, so it is False again
    ''' even when a schedule fails and a message box is shown.
    ''' </summary>
    Public BackUpInProgress As Boolean = False
    Public mdl_StartModeSTR As String
    Public mdl_RowNo As Integer
    Public mdl_FolderName As String
    Public mdl_ScheduleType As String
    Public mdl_StartModeSTR_Back As String
    Public mdl_RowNo_Back As Integer
    ''' <summary>
    ''' The *_Back fields hold the schedule and source path DoBackUp or TakeTemplatesBackup is
    ''' working on, and they are overwritten for every schedule and user processed.
    ''' </summary>
    Public mdl_FolderName_Back As String
    Public mdl_ScheduleType_Back As String
    ''' <summary>
    ''' DoBackUp compares this text for exact string equality with each schedule's Times/TimeVal
    ''' entries, so both must use the same format, for example "09:30 AM".
    ''' </summary>
    Public lbl_Clock_Text As String = ""
    ''' <summary>
    ''' Fallback backup root used when a schedule's own BackPath folder does not exist;
    ''' LoadBackUpPath fills it from BackPath.xml.
    ''' </summary>
    Public txt_BackUpPath_Text As String = ""
    Public txt_AutoBackUpPath_Text As String = ""
    Public mdl_frm_AutoBackUpLog As frm_AutoBackUpLog
    Public mdl_frm_LogForLogin As frm_LogForLogin
    Public mdl_frm_IERestrict As frm_IERestrict
    Public mdl_Frm_DeletedPath As Frm_DeletedPath
    Public mdl_frm_ExcludeDomainAutoLogin As frm_ExcludeDomainAutoLogin
    Public ARR_DriveWatcher As New ArrayList
    Public Global_CheckLogAlert As Boolean = False
    ''' <summary>
    ''' Lowercase path endings that mark a schedule as a mail or address-book backup; DoBackUp
    ''' matches them against the end of the lowercased schedule Path and hands the last path segment
    ''' to TakeTemplatesBackup.
    ''' </summary>
    Public Path1 As String = "\application data\microsoft\address book"
    Public Path2 As String = "\microsoft\outlook express"
    Public Path3 As String = "\local settings\application data\microsoft\outlook"
    ''' <summary>
    ''' Profile folder names filled by GetUserList; TakeTemplatesBackup loops over it, so while it
    ''' is empty no mail or address-book folder is backed up.
    ''' </summary>
    Public UserArray As New ArrayList

    ''' <summary>
    ''' Each log viewer creates a fresh form, tells it which history view to show through OpenFor,
    ''' and blocks until the modal dialog closes; the module field keeps the last form created.
    ''' </summary>
    Public Sub ShowNormalBackUpLog()
        mdl_frm_AutoBackUpLog = New frm_AutoBackUpLog
        mdl_frm_AutoBackUpLog.OpenFor("Normal")
        mdl_frm_AutoBackUpLog.ShowDialog()
    End Sub

    Public Sub ShowOverAgedBackUpLog()
        mdl_frm_AutoBackUpLog = New frm_AutoBackUpLog
        mdl_frm_AutoBackUpLog.OpenFor("OverAged")
        mdl_frm_AutoBackUpLog.ShowDialog()
    End Sub

    Public Sub ShowOverSizedBackUpLog()
        mdl_frm_AutoBackUpLog = New frm_AutoBackUpLog
        mdl_frm_AutoBackUpLog.OpenFor("OverSized")
        mdl_frm_AutoBackUpLog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Backs up one source into DestFolder, or into DestFolder &amp; ".zip" in zip mode, and does
    ''' nothing when that target already exists. Because of that check, repeated calls in the same
    ''' date folder and time slot produce only one backup and one history entry. The tray icon shows
    ''' the busy image while the work runs.
    ''' </summary>
    Public Sub TakeBackUp(ByVal SourcePath As String, ByVal DestFolder As String, Optional ByVal IsFile As Boolean = False)
        ' Zip mode writes a single archive next to the dated folder and does not create a folder
        ' named DestFolder.
        If mdl_XML.IsAutoBackUpZip = True Then
            If File.Exists(DestFolder & ".zip") = False Then
                NotifyIconX1.Icon = NotifyIconBusy.Icon
                If IsFile = False Then
                    SharpZip.ZipFolder(SourcePath, DestFolder & ".zip")
                    AddNewHistory(SourcePath, DestFolder & ".zip", False, GetDateVal(Now.Date), GetTimeVal(Now))
                Else
                    Dim Fi As Scripting.File
                    Dim Fo As New Scripting.FileSystemObject

                    Fi = Fo.GetFile(SourcePath)
                    ' For a single file the zip helper gets the bare file name and its parent
                    ' folder path separately, so only that one file goes into the archive.
                    SharpZip.ZipFile(Fi.Name, Fi.ParentFolder.Path, DestFolder & ".zip")
                    AddNewHistory(SourcePath, DestFolder & ".zip", False, GetDateVal(Now.Date), GetTimeVal(Now))
                End If
                NotifyIconX1.Icon = NotifyIconNormal.Icon
            End If
        Else
            ' Copy mode checks for the destination folder itself, so a folder left by an earlier
            ' run in the same slot blocks a new copy.
            If Directory.Exists(DestFolder & "\") = False Then
                NotifyIconX1.Icon = NotifyIconBusy.Icon
                If IsFile = False Then
                    FSO.CopyFolder(SourcePath, DestFolder, True)
                Else
                    ' The folder is created first and the trailing backslash on the destination
                    ' makes CopyFile put the file inside DestFolder under its own name, with
                    ' overwrite on.
                    Directory.CreateDirectory(DestFolder & "\")
                    FSO.CopyFile(SourcePath, DestFolder & "\", True)
                End If

                ' The history records the folder path in copy mode and the .zip path in zip mode,
                ' with the third argument True or False to match.
                AddNewHistory(SourcePath, DestFolder, True, GetDateVal(Now.Date), GetTimeVal(Now))
                NotifyIconX1.Icon = NotifyIconNormal.Icon
            End If
        End If

    End Sub

    Private Sub CreateFolderStructure(ByVal Path As String)
        Dim SubStr As String
        Dim Str As String

        Dim Split() As String = Path.Split(("\"))
        If Split.Length > 1 Then
            Str = Path
            For Each SubStr In Split
                If Right(SubStr, 3).ToLower <> ".vb" Then
                    If Directory.Exists(Path & "\" & SubStr) = False Then
                        Directory.CreateDirectory(Str & "\" & SubStr)
                        Str = Str & "\" & SubStr
                    Else
                        Str = Str & "\" & SubStr
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Packs a date into a yyyymmdd number, year*10000 + month*100 + day, so plain numeric
    ''' comparison follows calendar order; month 3 day 5 adds 305 to the year part.
    ''' </summary>
    Public Function GetDateVal(ByVal DT As Date) As Long
        Return DT.Year * 10000 + DT.Month * 100 + DT.Day
    End Function

    ''' <summary>
    ''' Year*100 + month gives a yyyymm number; month 7 adds 7, so any July value ends in 07.
    ''' </summary>
    Public Function GetCurrentMonthYearVal() As Long
        Dim DT As Date
        DT = Now.Date
        Return DT.Year * 100 + DT.Month
    End Function

    ''' <summary>
    ''' Hour*100 + minute on the 24-hour clock, for example 14:07 gives 1407 and 00:05 gives 5.
    ''' </summary>
    Public Function GetTimeVal(ByVal TM As Date) As Long
        Return TM.Hour * 100 + TM.Minute
    End Function

    ''' <summary>
    ''' Shows the over-age and over-size summary balloon when the clock reaches one of the fixed
    ''' alert minutes. It can be called many times in that minute and still shows the balloon once.
    ''' </summary>
    Public Sub CheckLogAlertString()
        ' A 12-hour "hh:mm AM/PM" string: 16:00 gives "04:00 PM", 12:00 gives "12:00 PM" and 0:00
        ' gives "12:00 AM".
        Dim Str As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)

        If Str = "12:00 PM" Or Str = "12:00 AM" Or Str = "04:00 PM" Or Str = "04:00 AM" Then
            ' Global_CheckLogAlert latches for the rest of the alert minute so later calls skip
            ' the costly log scan, and it is cleared at the first call outside an alert minute so
            ' the next alert minute fires again.
            If Global_CheckLogAlert = False Then
                Global_CheckLogAlert = True
                Application.DoEvents()
                Dim LogAlertString As String = GetLogAlertString()
                Dim Str2 As String
                ' GetLogAlertString returns "aged/sized" with Str's leading spaces, such as " 3/
                ' 0"; the text before the first "/" is " 3", which Val turns into 3.
                If Val(Left(LogAlertString, InStr(LogAlertString, "/") - 1)) > 0 Then
                    Str2 = "There are " & Val(Left(LogAlertString, InStr(LogAlertString, "/") - 1)) & " OverAged Backup. (More Than " & Global_BackupAge & " Days)"
                End If
                ' The count after the last "/" is read the same way, so " 3/ 0" yields 0 here and
                ' the over-size line is left out.
                If Val(Right(LogAlertString, Len(LogAlertString) - InStrRev(LogAlertString, "/"))) > 0 Then
                    Str2 = Str2 & vbCr & vbLf & vbCr & vbLf & "There are " & Val(Right(LogAlertString, Len(LogAlertString) - InStrRev(LogAlertString, "/"))) & " OverSized Backup. (More Than " & Global_BackupFolderSize & " MB)"
                End If
                ' This closing line is always added, so the balloon is shown even when both counts
                ' are zero and Str2 started empty.
                Str2 = Str2 & vbCr & vbLf & vbCr & vbLf & "For More Detail View 'Log' Menu."
                Application.DoEvents()
                NotifyIconX1.ShowBalloonTip(7000, "WEB-e-SECURE", Str2, ToolTipIcon.Info)
                Application.DoEvents()
            End If
        Else
            ' Any call outside an alert minute re-arms the latch.
            Global_CheckLogAlert = False
        End If
    End Sub

    ''' <summary>
    ''' Walks every schedule in Config.xml and backs up the ones whose time entry equals
    ''' lbl_Clock_Text today. Daily schedules accept a folder or a single file. Weekly and monthly
    ''' schedules take only folders and run only on a listed weekday or on the OnDay day of the
    ''' month. Any exception that escapes ends the whole run with one message box.
    ''' </summary>
    Public Sub DoBackUp(ByRef NotifyIconX As NotifyIcon)

        BackUpInProgress = True
        Dim IsFile As Boolean = False

        ' The Try wraps every schedule, so a failure in one, for example a non-numeric No value,
        ' skips all the schedules after it.
        Try
            If File.Exists(Application.StartupPath & "\Config\Config.xml") Then
                Dim Xd As New Xml.XmlDocument
                Dim NewXd As New Xml.XmlDocument
                Dim I As Integer
                Dim I2 As Integer
                'Reading XMLS

                Xd.Load(Application.StartupPath & "\Config\Config.xml")
                ' A Schedule node holds Type, Path, BackPath, No, an optional OnDay, Times/TimeVal
                ' entries and WeekDays/DayName entries.
                Dim XN As Xml.XmlNodeList = Xd.SelectNodes("Schedules/Schedule")
                For I = 0 To XN.Count - 1

                    mdl_ScheduleType_Back = XN.Item(I).SelectSingleNode("Type").InnerXml
                    ' One schedule can list several times, and each matching time gets its own
                    ' ChildPath folder under the date folder.
                    Dim TimeVals As Xml.XmlNodeList = XN.Item(I).SelectNodes("Times/TimeVal")
                    Dim DayNames As Xml.XmlNodeList = XN.Item(I).SelectNodes("WeekDays/DayName")

                    If mdl_ScheduleType_Back = "Daily" Then
                        For I2 = 0 To TimeVals.Count - 1
                            If TimeVals.Item(I2).InnerXml = lbl_Clock_Text Then

                                Try
                                    Dim Folder As String = XN.Item(I).SelectSingleNode("Path").InnerXml.ToLower
                                    ' Each test first checks that Folder is strictly longer than
                                    ' the suffix, so a path equal to a suffix alone does not
                                    ' match; a path ending in "\microsoft\outlook express" counts
                                    ' as a mail store.
                                    If (IIf(Folder.Length > Path1.Length, IIf(Strings.Right(Folder, Path1.Length) = Path1, True, False), False) _
                                            Or IIf(Folder.Length > Path2.Length, IIf(Strings.Right(Folder, Path2.Length) = Path2, True, False), False) _
                                            Or IIf(Folder.Length > Path3.Length, IIf(Strings.Right(Folder, Path3.Length) = Path3, True, False), False)) = True Then
                                        ' Keeps only the last path segment, for example "outlook
                                        ' express", "address book" or "outlook", which selects the
                                        ' matching branch in TakeTemplatesBackup.
                                        Folder = Strings.Right(Folder, Len(Folder) - InStrRev(Folder, "\")).ToLower
                                        TakeTemplatesBackup(Folder, TimeVals.Item(I2).InnerXml, XN.Item(I).SelectSingleNode("BackPath").InnerText)
                                        ' After a mail backup the normal copy below is skipped for
                                        ' this time entry; if the check or the mail backup throws,
                                        ' the error is shown and this time entry ends there.
                                        GoTo NextDailyTime
                                    End If
                                Catch ex As Exception
                                    MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BackUp Error")
                                    GoTo NextDailyTime
                                End Try

                                Dim BackFolder As String = ""
                                mdl_FolderName_Back = XN.Item(I).SelectSingleNode("Path").InnerText
                                IsFile = False
                                If Directory.Exists(mdl_FolderName_Back.Trim) = False Then
                                    ' A path that is neither a folder nor a file skips all
                                    ' remaining times of this schedule by jumping to NextSchedule.
                                    If File.Exists(mdl_FolderName_Back.Trim) = False Then GoTo NextSchedule Else IsFile = True
                                End If
                                BackFolder = XN.Item(I).SelectSingleNode("BackPath").InnerText
                                ' The No text is converted to Integer here; a non-numeric value
                                ' throws into the outer Catch.
                                mdl_RowNo_Back = XN.Item(I).SelectSingleNode("No").InnerXml
                                Dim Path As String = ""
                                ' Uses the schedule's BackPath if it exists, then the global path;
                                ' if neither exists Path stays empty and the dated folder path
                                ' begins with a bare backslash.
                                If Directory.Exists(BackFolder.Trim) = True Then
                                    Path = BackFolder.Trim
                                ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                                    Path = txt_BackUpPath_Text.Trim
                                End If

                                ' Time text becomes a folder name, for example "09:30 AM" becomes
                                ' "09-30-AM".
                                Dim ChildPath As String = TimeVals.Item(I2).InnerXml
                                ChildPath = ChildPath.Replace(":", "-")
                                ChildPath = ChildPath.Replace(" ", "-")
                                ' The date folder is day-month-year without zero padding, for
                                ' example day 5 of month 3 gives "5-3-" followed by the year, and
                                ' it is created before its time subfolder.
                                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)

                                Dim SourceFolder As Scripting.Folder
                                Dim SourceFile As Scripting.File

                                If IsFile = False Then
                                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                                    Application.DoEvents()
                                    ' "Taking BackUp of.. " is 19 characters; adding at most 44
                                    ' characters from the end of the path keeps the tray text at
                                    ' 63 characters, the NotifyIcon limit.
                                    NotifyIconX.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                    Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & SourceFolder.Name, IsFile)
                                    Application.DoEvents()
                                    ' Restores the normal tray tooltip, built from the revision
                                    ' and token numbers, once this backup returns.
                                    NotifyIconX.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                                    Application.DoEvents()
                                Else
                                    SourceFile = FSO.GetFile(mdl_FolderName_Back)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                    Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & SourceFile.Name, IsFile)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                                    Application.DoEvents()
                                End If
                            End If
NextDailyTime:
                        Next
                    ElseIf mdl_ScheduleType_Back = "Weekly" Then
                        ' ThisWeekDay must find today's abbreviated day name among the schedule's
                        ' DayName entries before any time is checked.
                        If ThisWeekDay(DayNames) = True Then

                            For I2 = 0 To TimeVals.Count - 1
                                If TimeVals.Item(I2).InnerXml = lbl_Clock_Text Then

                                    Try
                                        Dim Folder As String = XN.Item(I).SelectSingleNode("Path").InnerXml.ToLower
                                        If (IIf(Folder.Length > Path1.Length, IIf(Strings.Right(Folder, Path1.Length) = Path1, True, False), False) _
                                                Or IIf(Folder.Length > Path2.Length, IIf(Strings.Right(Folder, Path2.Length) = Path2, True, False), False) _
                                                Or IIf(Folder.Length > Path3.Length, IIf(Strings.Right(Folder, Path3.Length) = Path3, True, False), False)) = True Then
                                            Folder = Strings.Right(Folder, Len(Folder) - InStrRev(Folder, "\")).ToLower
                                            TakeTemplatesBackup(Folder, TimeVals.Item(I2).InnerXml, XN.Item(I).SelectSingleNode("BackPath").InnerText)
                                            GoTo NextWeeklyTime
                                        End If
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BackUp Error")
                                        GoTo NextWeeklyTime
                                    End Try

                                    Dim BackFolder As String = ""
                                    mdl_FolderName_Back = XN.Item(I).SelectSingleNode("Path").InnerText
                                    ' Weekly schedules do not test for a single file, so any Path
                                    ' that is not an existing folder skips the whole schedule.
                                    If Directory.Exists(mdl_FolderName_Back.Trim) = False Then GoTo NextSchedule
                                    BackFolder = XN.Item(I).SelectSingleNode("BackPath").InnerText
                                    mdl_RowNo_Back = XN.Item(I).SelectSingleNode("No").InnerXml
                                    Dim Path As String = ""
                                    If Directory.Exists(BackFolder.Trim) = True Then
                                        Path = BackFolder.Trim
                                    ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                                        Path = txt_BackUpPath_Text.Trim
                                    End If

                                    Dim ChildPath As String = TimeVals.Item(I2).InnerXml
                                    ChildPath = ChildPath.Replace(":", "-")
                                    ChildPath = ChildPath.Replace(" ", "-")

                                    If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                                    If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)

                                    Dim SourceFolder As Scripting.Folder
                                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                    Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & SourceFolder.Name)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                                    Application.DoEvents()
                                End If
NextWeeklyTime:
                            Next

                        End If
                    ElseIf mdl_ScheduleType_Back = "Monthly" Then
                        ' OnDay is read with Val, so an empty or missing number gives 0 and never
                        ' matches; 31 matches only in months that have a 31st.
                        If Now.Day = Val(XN.Item(I).SelectSingleNode("OnDay")?.InnerText) Then
                            For I2 = 0 To TimeVals.Count - 1
                                If TimeVals.Item(I2).InnerXml = lbl_Clock_Text Then

                                    Try
                                        Dim Folder As String = XN.Item(I).SelectSingleNode("Path").InnerXml.ToLower
                                        If (IIf(Folder.Length > Path1.Length, IIf(Strings.Right(Folder, Path1.Length) = Path1, True, False), False) _
                                                Or IIf(Folder.Length > Path2.Length, IIf(Strings.Right(Folder, Path2.Length) = Path2, True, False), False) _
                                                Or IIf(Folder.Length > Path3.Length, IIf(Strings.Right(Folder, Path3.Length) = Path3, True, False), False)) = True Then
                                            Folder = Strings.Right(Folder, Len(Folder) - InStrRev(Folder, "\")).ToLower
                                            TakeTemplatesBackup(Folder, TimeVals.Item(I2).InnerXml, XN.Item(I).SelectSingleNode("BackPath").InnerText)
                                            GoTo NextMonthlyTime
                                        End If
                                    Catch ex As Exception
                                        MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BackUp Error")
                                        GoTo NextMonthlyTime
                                    End Try

                                    Dim BackFolder As String = ""
                                    mdl_FolderName_Back = XN.Item(I).SelectSingleNode("Path").InnerText
                                    If Directory.Exists(mdl_FolderName_Back.Trim) = False Then GoTo NextSchedule
                                    BackFolder = XN.Item(I).SelectSingleNode("BackPath").InnerText
                                    mdl_RowNo_Back = XN.Item(I).SelectSingleNode("No").InnerXml
                                    Dim Path As String = ""
                                    If Directory.Exists(BackFolder.Trim) = True Then
                                        Path = BackFolder.Trim
                                    ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                                        Path = txt_BackUpPath_Text.Trim
                                    End If

                                    Dim ChildPath As String = TimeVals.Item(I2).InnerXml
                                    ChildPath = ChildPath.Replace(":", "-")
                                    ChildPath = ChildPath.Replace(" ", "-")

                                    If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                                    If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)

                                    Dim SourceFolder As Scripting.Folder
                                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                    Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & SourceFolder.Name)
                                    Application.DoEvents()
                                    NotifyIconX.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                                    Application.DoEvents()
                                End If
NextMonthlyTime:
                            Next
                        End If
                    End If

' Every early exit from a schedule lands here and moves on to the next Schedule node.
NextSchedule:
                Next

            End If
        Catch ex As Exception
            ' An uncaught error anywhere in the run is shown once and the remaining schedules are
            ' not processed.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "BackUp Error")
        End Try
        ' Placed after the Try so the flag is reset on both success and failure.
        BackUpInProgress = False
    End Sub

    ''' <summary>
    ''' True when any DayName entry equals today's name in the "ddd" format of the current culture,
    ''' for example "Mon"; the match is exact and case-sensitive.
    ''' </summary>
    Public Function ThisWeekDay(ByVal DayNames As Xml.XmlNodeList) As Boolean
        Dim I As Integer
        Dim Prefix As String = Format(Now, "ddd")
        ThisWeekDay = False

        For I = 0 To DayNames.Count - 1
            If DayNames.Item(I).InnerXml = Prefix Then ThisWeekDay = True
        Next

    End Function

    ''' <summary>
    ''' Reads the manual and automatic backup roots from their XML files. A missing file leaves the
    ''' current value unchanged, and when several nodes exist the last one wins.
    ''' </summary>
    Public Sub LoadBackUpPath()
        If File.Exists(Application.StartupPath & "\Config\BackPath.xml") = False Then
        Else
            Dim I As Integer
            Dim Xd As New Xml.XmlDocument
            Xd.Load(Application.StartupPath & "\Config\BackPath.xml")
            Dim XN As Xml.XmlNodeList = Xd.SelectNodes("Root/BackUpPath")
            For I = 0 To XN.Count - 1
                txt_BackUpPath_Text = XN.Item(I).InnerText
            Next
        End If

        If File.Exists(Application.StartupPath & "\Config\AutoBackPath.xml") = False Then
        Else
            Dim I As Integer
            Dim Xd As New Xml.XmlDocument
            Xd.Load(Application.StartupPath & "\Config\AutoBackPath.xml")
            Dim XN As Xml.XmlNodeList = Xd.SelectNodes("Root/AutoBackUpPath")
            For I = 0 To XN.Count - 1
                txt_AutoBackUpPath_Text = XN.Item(I).InnerText
            Next
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds UserArray from the profile folders under "Documents and Settings" on the system
    ''' drive, leaving out the built-in service and default profiles.
    ''' </summary>
    Public Sub GetUserList()
        UserArray.Clear()
        ' The first two characters of the System folder path are the drive, for example "C:",
        ' which gives "C:\Documents and Settings".
        Dim Str = Strings.Left(Environment.GetFolderPath(Environment.SpecialFolder.System), 2) + "\Documents and Settings"
        Dim dcDrive As New System.IO.DirectoryInfo(Str)
        If Not dcDrive.Exists Then Exit Sub
        Dim dirs As System.IO.DirectoryInfo() = dcDrive.GetDirectories()
        Dim I As Integer
        For I = 0 To dirs.Length - 1
            ' Only these four names are excluded, so every other folder there is treated as a user
            ' profile.
            If dirs(I).Name <> "LocalService" And dirs(I).Name <> "All Users" And dirs(I).Name <> "Default User" And dirs(I).Name <> "NetworkService" Then
                UserArray.Add(dirs(I).Name)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Backs up one kind of mail or address-book folder for every user in UserArray into a per-user
    ''' subfolder under the dated time folder. Each user is handled on its own: a missing or
    ''' unreadable folder skips that user only, while an error thrown by TakeBackUp goes up to
    ''' DoBackUp, which shows it.
    ''' </summary>
    Public Sub TakeTemplatesBackup(ByVal TemplateName As String, ByVal CTime As String, ByVal BackupPath As String)
        Dim SourceFolder As Scripting.Folder
        Dim UserName As String = ""
        Dim BackFolder As String
        Dim Path As String
        Dim ChildPath As String
        For Each UserName In UserArray
            ' TemplateName is compared case-insensitively but used as given in the folder name;
            ' DoBackUp always passes it in lowercase.
            If TemplateName.ToLower = "address book" Then
                BackFolder = ""
                mdl_FolderName_Back = mdl_OutlookBackUp.GetSpecialPath(mdl_OutlookBackUp.SPFolder.AddressBook, UserName)
                ' Users without this folder are skipped before any backup folder is created for
                ' them.
                If Directory.Exists(mdl_FolderName_Back.Trim) = False Then Continue For
                BackFolder = BackupPath
                Path = ""
                If Directory.Exists(BackFolder.Trim) = True Then
                    Path = BackFolder.Trim
                ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                    Path = txt_BackUpPath_Text.Trim
                End If

                ' Same time-to-folder-name conversion as in DoBackUp, so mail backups share the
                ' time folder of the schedule that triggered them.
                ChildPath = CTime
                ChildPath = ChildPath.Replace(":", "-")
                ChildPath = ChildPath.Replace(" ", "-")
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)
                ' Creates the template and user levels one at a time beneath the date and time
                ' folders made above.
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName)
                ' If the folder cannot be opened, only this user is skipped, and the folders just
                ' created are left in place.
                Try
                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                Catch
                    Continue For
                End Try
                Application.DoEvents()
                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                Application.DoEvents()
                TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName & "\" & SourceFolder.Name)
                Application.DoEvents()
                NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                Application.DoEvents()

            ElseIf TemplateName.ToLower = "outlook express" Then
                BackFolder = ""
                mdl_FolderName_Back = mdl_OutlookBackUp.GetSpecialPath(mdl_OutlookBackUp.SPFolder.OutlookExpress, UserName)
                If Directory.Exists(mdl_FolderName_Back.Trim) = False Then Continue For
                BackFolder = BackupPath
                Path = ""
                If Directory.Exists(BackFolder.Trim) = True Then
                    Path = BackFolder.Trim
                ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                    Path = txt_BackUpPath_Text.Trim
                End If

                ChildPath = CTime
                ChildPath = ChildPath.Replace(":", "-")
                ChildPath = ChildPath.Replace(" ", "-")

                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName)
                Try
                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                Catch
                    Continue For
                End Try
                Application.DoEvents()
                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                Application.DoEvents()
                TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName & "\" & SourceFolder.Name)
                Application.DoEvents()
                NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                Application.DoEvents()

            ElseIf TemplateName.ToLower = "outlook" Then
                BackFolder = ""
                mdl_FolderName_Back = mdl_OutlookBackUp.GetSpecialPath(mdl_OutlookBackUp.SPFolder.MicrosoftOutlook, UserName)
                If Directory.Exists(mdl_FolderName_Back.Trim) = False Then Continue For
                BackFolder = BackupPath
                Path = ""
                If Directory.Exists(BackFolder.Trim) = True Then
                    Path = BackFolder.Trim
                ElseIf Directory.Exists(txt_BackUpPath_Text.Trim) = True Then
                    Path = txt_BackUpPath_Text.Trim
                End If

                ChildPath = CTime
                ChildPath = ChildPath.Replace(":", "-")
                ChildPath = ChildPath.Replace(" ", "-")
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName)
                If Directory.Exists(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName) = False Then Directory.CreateDirectory(Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName)
                Try
                    SourceFolder = FSO.GetFolder(mdl_FolderName_Back)
                Catch
                    Continue For
                End Try
                Application.DoEvents()
                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Strings.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                Application.DoEvents()
                TakeBackUp(mdl_FolderName_Back, Path & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & ChildPath & "\" & TemplateName & "\" & UserName & "\" & SourceFolder.Name)
                Application.DoEvents()
                NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                Application.DoEvents()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Counts history entries whose backups are over-aged or over-sized and returns them as
    ''' "aged/sized", for example " 3/ 0". Entries whose backup no longer exists are not counted,
    ''' and an entry listed in two logs is counted twice.
    ''' </summary>
    Public Function GetLogAlertString() As String

        Dim OverAged As Integer
        Dim OverSized As Integer
        OverAged = 0
        OverSized = 0
        If Directory.Exists(Application.StartupPath & "\Log") = True Then
            ' Only top-level .xml files in the Log folder are scanned; a missing Log folder gives
            ' " 0/ 0".
            Dim FileEntries() As String = Directory.GetFiles(Application.StartupPath & "\Log", "*.xml")
            For Each FileEntry As String In FileEntries
                Dim FileName As String = Path.GetFileName(FileEntry)
                ' Only files whose name starts with "autobackuplog" (13 characters, any case) are
                ' read; a file that fails to load throws to the caller.
                If Strings.Left(FileName, 13).ToLower = "autobackuplog" And Strings.Right(FileName, 4).ToLower = ".xml" Then
                    Dim Xd As New Xml.XmlDocument
                    Xd.Load(FileEntry)
                    Dim XN As Xml.XmlNodeList = Xd.SelectNodes("AutoBackUpHistory/History")
                    If XN.Count > 0 Then
                        Dim I As Integer
                        For I = 0 To XN.Count - 1
                            Try
                                ' A BackPath that is a folder is checked with the folder tests,
                                ' and errors in those tests just leave that entry uncounted.
                                If Directory.Exists(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then
                                    Try
                                        If IsBackupFolderOverAged(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then OverAged = OverAged + 1
                                        If IsBackupFolderOverSized(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then OverSized = OverSized + 1
                                    Catch ex As Exception

                                    End Try
                                Else
                                    ' A BackPath that is a file, such as a .zip archive, uses the
                                    ' file tests; a path that is neither is ignored.
                                    If File.Exists(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then
                                        Try
                                            If IsBackupFileOverAged(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then OverAged = OverAged + 1
                                            If IsBackupFileOverSized(XN.Item(I).SelectSingleNode("BackPath").InnerXml) = True Then OverSized = OverSized + 1
                                        Catch ex As Exception

                                        End Try
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                End If
            Next
        End If

        ' Str puts a leading space before non-negative numbers, so the result looks like " 3/ 0",
        ' which CheckLogAlertString reads back with Val.
        Return Str(OverAged) & "/" & Str(OverSized)

    End Function

    ''' <summary>
    ''' A backup is over-aged while the age filter is on and it was made more than Global_BackupAge
    ''' days ago, and over-sized while the size filter is on and it holds more than
    ''' Global_BackupFolderSize MB.
    ''' </summary>
    Public Function IsBackupFolderOverAged(ByVal FolderPath As String) As Boolean
        Return IsBackupAge AndAlso Directory.GetCreationTime(FolderPath).AddDays(Global_BackupAge) < Now
    End Function

    Public Function IsBackupFolderOverSized(ByVal FolderPath As String) As Boolean
        Return IsBackupSize AndAlso GetDirectorySize(FolderPath) > Global_BackupFolderSize * 1048576L
    End Function

    Public Function IsBackupFileOverAged(ByVal FilePath As String) As Boolean
        Return IsBackupAge AndAlso File.GetCreationTime(FilePath).AddDays(Global_BackupAge) < Now
    End Function

    Public Function IsBackupFileOverSized(ByVal FilePath As String) As Boolean
        Return IsBackupSize AndAlso GetFileSize(FilePath) > Global_BackupFolderSize * 1048576L
    End Function

End Module
