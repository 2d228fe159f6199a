Imports System.Xml
Imports Scripting
Module mdl_BasicFunctions
    Public Global_LogOutSeconds As Integer = 0
    Public Global_IdleSeconds As Integer
    Public Global_BackupFolderSize As Integer = 0
    Public Global_BackupAge As Integer = 0
    ''' <summary>
    ''' Reads True from the first statement of TakePendingBackup until its last one, covering the
    ''' whole pending-backup pass including the missing-item check at its end.
    ''' </summary>
    Public TakingPendingBackup As Boolean = False
    Public DoOutlookBackupFlag As Boolean = False
    ''' <summary>
    ''' TakePendingBackup writes progress text into this icon and passes it to
    ''' CheckDeletedScheduleNew, so it has to be assigned before that method runs. Its Text is set
    ''' back to the product name and numbers when the pass ends.
    ''' </summary>
    Public NotifyIconX1 As NotifyIcon
    Public NotifyIconBusy As NotifyIcon
    Public NotifyIconNormal As NotifyIcon

    ''' <summary>
    ''' Items in this list are used late-bound: DeleteFSWForFileAndFolder reads a Path property from
    ''' each item and calls Dispose on it, so anything stored here must expose both members.
    ''' </summary>
    Public ArrFSW As New ArrayList
    Public AR As New ArrayList
    ''' <summary>
    ''' Writes empty default values to the same four shell command keys that LoadReg fills. The file
    ''' manager's encrypt and decrypt verbs lose their command line, but the keys themselves stay in
    ''' the registry.
    ''' </summary>
    Public Sub ClearReg()
        Dim RS As New RegisterSoftware
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "Folder\shell\Decrypt Folder With WEB-e-SECURE\command", "", "")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "Folder\shell\Encrypt Folder With WEB-e-SECURE\command", "", "")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "*\shell\Decrypt File With WEB-e-Secure\command", "", "")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "*\shell\Encrypt File With WEB-e-Secure\command", "", "")
    End Sub
    ''' <summary>
    ''' Returns the name of the first subfolder under the user's Identities folder, or "" when that
    ''' folder is missing or has no subfolders. CheckPendingSchedule uses the result to build the
    ''' Outlook Express store path.
    ''' </summary>
    Public Function GetIdentityFolder(ByVal UserName As String) As String
        Dim Str As String = ""
        Try
            ' Only the first two characters of the system folder path are kept, so a system folder
            ' on drive C yields "C:". The profile path is then built under that drive.
            Dim Di As New IO.DirectoryInfo(Microsoft.VisualBasic.Left(Environment.GetFolderPath(Environment.SpecialFolder.System), 2) & "\Documents and Settings\" & UserName & "\Application Data\Identities")
            Dim DIs() As IO.DirectoryInfo = Di.GetDirectories
            ' Indexing DIs(0) throws when there are no subfolders. The empty Catch swallows that,
            ' and the same goes for a missing folder, so Str keeps its initial "" in both cases.
            Str = DIs(0).Name
        Catch
        End Try
        Return Str
    End Function
    'Load Registry Entry
    Public Sub LoadReg()
        Dim RS As New RegisterSoftware
        ' The command line has the form "<exe>" "%1" "DecFolder". The shell replaces %1 with the
        ' clicked item's path, so the program receives the path as its first argument and the verb
        ' as its second.
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "Folder\shell\Decrypt Folder With WEB-e-SECURE\command", "", """" & Application.ExecutablePath & """ ""%1"" ""DecFolder""")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "Folder\shell\Encrypt Folder With WEB-e-SECURE\command", "", """" & Application.ExecutablePath & """ ""%1"" ""EncFolder""")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "*\shell\Decrypt File With WEB-e-Secure\command", "", """" & Application.ExecutablePath & """ ""%1"" ""DecFile""")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CLASSES_ROOT, "*\shell\Encrypt File With WEB-e-Secure\command", "", """" & Application.ExecutablePath & """ ""%1"" ""EncFile""")
        ' The key is created before the values are set, so the following SetKeyValue calls write
        ' into an existing key.
        RS.CreateKey(RegisterSoftware.RootKey.HKEY_CURRENT_USER, "WEB-e-SECURE", "")
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CURRENT_USER, "WEB-e-SECURE", "ApplicationPath", Application.StartupPath)
        ' Str() puts a leading space before a non-negative number, so a value of 3 is stored as "
        ' 3".
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CURRENT_USER, "WEB-e-SECURE", "TokenNo", Str(Glb_Pub_RevNo))
        RS.SetKeyValue(RegisterSoftware.RootKey.HKEY_CURRENT_USER, "WEB-e-SECURE", "Update Database", Str(Glb_Pub_TokenNo))
    End Sub
    ''' <summary>
    ''' Appends an ItemFile record, holding File and Path, under the root Enc element of
    ''' Meta\Data.xml and saves the file at once. Data.xml must already exist and have an Enc root,
    ''' or Load or the InnerXml assignment throws to the caller.
    ''' </summary>
    Public Sub AddEncFile(ByVal FileName As String, ByVal FilePath As String)
        ' Doubled backslashes collapse to one, so "a\\b" is stored as "a\b". RemoveEncFile applies
        ' the same step, which keeps later lookups by path consistent.
        FilePath = FilePath.Replace("\\", "\")
        Dim XDTemp As New XmlDocument
        XDTemp.Load(Application.StartupPath & "\Meta\Data.xml")
        Dim Node As XmlNode = XDTemp.SelectSingleNode("Enc")
        ' The name and path are escaped as they are spliced in, so a name holding "&" or "<" is
        ' kept as text when the whole InnerXml is re-parsed.
        Node.InnerXml = Node.InnerXml & "<ItemFile><File>" & System.Security.SecurityElement.Escape(FileName) & "</File><Path>" & System.Security.SecurityElement.Escape(FilePath) & "</Path></ItemFile>"
        XDTemp.AppendChild(Node)
        XDTemp.Save(Application.StartupPath & "\Meta\Data.xml")
    End Sub
    ''' <summary>
    ''' Deletes every ItemFile whose Path and File both equal the given values after the same
    ''' backslash normalisation that AddEncFile uses. It saves even when nothing matched, and
    ''' duplicate records are all removed.
    ''' </summary>
    Public Sub RemoveEncFile(ByVal FileName As String, ByVal FilePath As String)
        FilePath = FilePath.Replace("\\", "\")
        Dim XDTemp As New XmlDocument
        XDTemp.Load(Application.StartupPath & "\Meta\Data.xml")
        Dim NList As XmlNodeList = XDTemp.SelectNodes("Enc/ItemFile")
        For i = 0 To NList.Count - 1
            ' A record must match on both Path and File. The same file name in another folder, or
            ' another file in the same folder, is left alone.
            If NList.Item(i).SelectSingleNode("Path").InnerText = FilePath And NList.Item(i).SelectSingleNode("File").InnerText = FileName Then
                NList.Item(i).ParentNode.RemoveChild(NList.Item(i))
            End If
        Next
        XDTemp.Save(Application.StartupPath & "\Meta\Data.xml")
    End Sub
    ''' <summary>
    ''' Works like AddEncFile, but writes an Item record with Folder and Path children.
    ''' RemoveEncFolder and RemoveEncFolderEntry later match on those two fields.
    ''' </summary>
    Public Sub AddEncFolder(ByVal FolderName As String, ByVal FolderPath As String)
        FolderPath = FolderPath.Replace("\\", "\")
        Dim XDTemp As New XmlDocument
        XDTemp.Load(Application.StartupPath & "\Meta\Data.xml")
        Dim Node As XmlNode = XDTemp.SelectSingleNode("Enc")
        Node.InnerXml = Node.InnerXml & "<Item><Folder>" & System.Security.SecurityElement.Escape(FolderName) & "</Folder><Path>" & System.Security.SecurityElement.Escape(FolderPath) & "</Path></Item>"
        XDTemp.AppendChild(Node)
        XDTemp.Save(Application.StartupPath & "\Meta\Data.xml")
    End Sub
    ''' <summary>
    ''' Disposes the matching entries in ArrFSW1 first, then deletes every matching Item record from
    ''' Data.xml. The list is passed ByRef, but only the items inside it are touched.
    ''' </summary>
    Public Sub RemoveEncFolder(ByVal FolderName As String, ByVal FolderPath As String, ByRef ArrFSW1 As ArrayList)
        ' The raw path is passed here. DeleteFSWForFileAndFolder normalises backslashes on its
        ' own, so running this before the local normalisation below changes nothing.
        DeleteFSWForFileAndFolder(FolderPath, ArrFSW1)
        FolderPath = FolderPath.Replace("\\", "\")
        Dim XDTemp As New XmlDocument
        XDTemp.Load(Application.StartupPath & "\Meta\Data.xml")
        Dim NList As XmlNodeList = XDTemp.SelectNodes("Enc/Item")
        For i = 0 To NList.Count - 1
            If NList.Item(i).SelectSingleNode("Path").InnerText = FolderPath And NList.Item(i).SelectSingleNode("Folder").InnerText = FolderName Then
                NList.Item(i).ParentNode.RemoveChild(NList.Item(i))
            End If
        Next
        XDTemp.Save(Application.StartupPath & "\Meta\Data.xml")
    End Sub
    ''' <summary>
    ''' Removes the same Item records as RemoveEncFolder but leaves the ArrFSW list alone. It is for
    ''' callers that only need to drop the Data.xml entry.
    ''' </summary>
    Public Sub RemoveEncFolderEntry(ByVal FolderName As String, ByVal FolderPath As String)
        FolderPath = FolderPath.Replace("\\", "\")
        Dim XDTemp As New XmlDocument
        XDTemp.Load(Application.StartupPath & "\Meta\Data.xml")
        Dim NList As XmlNodeList = XDTemp.SelectNodes("Enc/Item")
        For i = 0 To NList.Count - 1
            If NList.Item(i).SelectSingleNode("Path").InnerText = FolderPath And NList.Item(i).SelectSingleNode("Folder").InnerText = FolderName Then
                NList.Item(i).ParentNode.RemoveChild(NList.Item(i))
            End If
        Next
        XDTemp.Save(Application.StartupPath & "\Meta\Data.xml")
    End Sub
    ''' <summary>
    ''' Disposes every list item whose Path equals the normalised path. The items stay in the list,
    ''' so the count and indexes do not change during the loop. An empty list does nothing.
    ''' </summary>
    Public Sub DeleteFSWForFileAndFolder(ByVal FullPath As String, ByRef ArrFSW1 As ArrayList)
        FullPath = FullPath.Replace("\\", "\")
        For i = 0 To ArrFSW1.Count - 1
            If ArrFSW1.Item(i).Path = FullPath Then
                ArrFSW1.Item(i).Dispose()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Consumes a marker file. It returns True once per marker, because the file is deleted when
    ''' found. It returns False when no marker exists, since the function result is never assigned
    ''' on that path, and True when checking or deleting throws.
    ''' </summary>
    Public Function CheckRefresh() As Boolean
        Try
            If IO.File.Exists(Application.StartupPath + "\refresh") Then
                IO.File.Delete(Application.StartupPath + "\refresh")
                CheckRefresh = True
            End If
        Catch
            CheckRefresh = True
        End Try
    End Function
    ''' <summary>
    ''' Creates the "refresh" marker that CheckRefresh looks for and deletes. Any failure is
    ''' swallowed, so callers get no signal that the marker was not written.
    ''' </summary>
    Public Sub DoRefresh()
        Try
            IO.File.Create(Application.StartupPath + "\refresh").Close()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Copies today's remaining run times from Config\Config.xml into Config\PendingSchedule.xml.
    ''' On Fridays it also adds the built-in address-book and mail-store entries. It returns the
    ''' number of entries added. It returns -1 when Config.xml is missing or cannot be loaded.
    ''' </summary>
    Public Function CheckPendingSchedule() As Integer
        Dim Str As String = ""
        Dim Flag = 0
        Dim PendingScheduleRowNo As Integer
        ' Seeds an empty Schedules root, so the loads and SelectNodes("Schedules")(0) calls below
        ' always find a root element to append to.
        If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
            Dim Sr As New IO.StreamWriter(Application.StartupPath & "\Config\PendingSchedule.xml")
            Str = "<Schedules>" & vbCrLf & "</Schedules>"
            Sr.Write(Str)
            Sr.Close()
            Sr.Dispose()
        End If
        If IO.File.Exists(Application.StartupPath & "\Config\Config.xml") Then
            Dim XD, XD1 As New XmlDocument
            Dim Nodes, Nodes1 As XmlNodeList
            Try
                XD.Load(Application.StartupPath & "\Config\Config.xml")
                Nodes = XD.SelectNodes("Schedules/Schedule")
                ' Flag becomes 1 only after Config.xml loads, and each appended entry adds one.
                ' Flag - 1 is therefore the count added, and an exception midway still returns the
                ' count so far.
                Flag = 1
                Dim Time As Integer
                Dim Idx As Integer
                For Idx = 0 To Nodes.Count - 1
                    ' The schedule type goes into a module-level variable shared with other code,
                    ' so after this method it holds the Type of the last schedule read.
                    mdl_ScheduleType_Back = Nodes.Item(Idx).SelectSingleNode("Type").InnerXml
                    Nodes1 = Nodes.Item(Idx).SelectNodes("Times/TimeVal")
                    Dim WeekDayNodes As XmlNodeList = Nodes.Item(Idx).SelectNodes("WeekDays/DayName")
                    If mdl_ScheduleType_Back = "Daily" Then
                        For Time = 0 To Nodes1.Count - 1
                            ' Only times strictly later than the clock text are queued, so runs
                            ' already past today are skipped. At a clock of "04:30 PM" (990),
                            ' "05:10 PM" (1030) is added and "09:00 AM" (540) is not.
                            If ConvertTime(Nodes1.Item(Time).InnerXml) > ConvertTime(lbl_Clock_Text) Then
                                ' GetLastRowNo reads the file from disk. Each append is saved
                                ' before the next number is taken, which gives every new entry a
                                ' higher No.
                                PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                                Else
                                    Dim XD2 As New XmlDocument
                                    Dim Nodes2 As XmlNodeList
                                    XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    ' Path and BackPath are copied as InnerXml, so any entity
                                    ' escaping survives the splice.
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & Nodes.Item(Idx).SelectSingleNode("Path").InnerXml & "</Path><BackPath>" & Nodes.Item(Idx).SelectSingleNode("BackPath").InnerXml & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>" & Nodes1.Item(Time).InnerXml & "</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                End If
                                Flag = Flag + 1
                            End If
                        Next
                    ElseIf mdl_ScheduleType_Back = "Weekly" Then
                        ' A weekly schedule is handled like a daily one, but only when ThisWeekDay
                        ' accepts the schedule's DayName list for today.
                        If ThisWeekDay(WeekDayNodes) Then
                            For Time = 0 To Nodes1.Count - 1
                                If ConvertTime(Nodes1.Item(Time).InnerXml) > ConvertTime(lbl_Clock_Text) Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                                    Else
                                        Dim XD2 As New XmlDocument
                                        Dim Nodes2 As XmlNodeList
                                        XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                                        Nodes2 = XD2.SelectNodes("Schedules")
                                        Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & Nodes.Item(Idx).SelectSingleNode("Path").InnerXml & "</Path><BackPath>" & Nodes.Item(Idx).SelectSingleNode("BackPath").InnerXml & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>" & Nodes1.Item(Time).InnerXml & "</OnTime></Schedule>"
                                        XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    End If
                                    Flag = Flag + 1
                                End If
                            Next
                        End If
                    ElseIf mdl_ScheduleType_Back = "Monthly" Then
                        ' Val turns the stored OnDay text into a number. "15" matches only on the
                        ' 15th, a value larger than the month's length never matches that month,
                        ' and a missing OnDay gives 0, which never matches.
                        If Now.Day = Val(Nodes.Item(Idx).SelectSingleNode("OnDay")?.InnerText) Then
                            For Time = 0 To Nodes1.Count - 1
                                If ConvertTime(Nodes1.Item(Time).InnerXml) > ConvertTime(lbl_Clock_Text) Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                                    Else
                                        Dim XD2 As New XmlDocument
                                        Dim Nodes2 As XmlNodeList
                                        XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                                        Nodes2 = XD2.SelectNodes("Schedules")
                                        Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & Nodes.Item(Idx).SelectSingleNode("Path").InnerXml & "</Path><BackPath>" & Nodes.Item(Idx).SelectSingleNode("BackPath").InnerXml & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>" & Nodes1.Item(Time).InnerXml & "</OnTime></Schedule>"
                                        XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    End If
                                    Flag = Flag + 1
                                End If
                            Next
                        End If
                    End If
                Next
                ' On Fridays the built-in backups are queued at fixed times: address book at 05:00
                ' PM, Outlook Express at 05:05 PM and Outlook at 05:10 PM. Each one is added only
                ' if its IsAutoSch flag file holds "1".
                If Now.DayOfWeek = DayOfWeek.Friday Then
                    ' PF is just the drive part of the Program Files path, for example "C:". The
                    ' per-user mail and address-book paths below are built under it.
                    Dim PF As String = Microsoft.VisualBasic.Left(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), 2)
                    Dim CurrentUser As String = GetIdentityFolder(Environment.UserName)
                    Dim XD2, XD3 As New XmlDocument
                    Dim Nodes2 As XmlNodeList
                    Dim Nodes3 As XmlNode
                    ' The branches form a cascade, so only items still ahead of the clock are
                    ' queued. Before 05:00 all three qualify, from 05:00 to before 05:05 the last
                    ' two, and from 05:05 to before 05:10 only Outlook. At 05:10 or later none are
                    ' added.
                    If ConvertTime("05:00 PM") > ConvertTime(lbl_Clock_Text) Then
                        If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                        Else
                            XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                            ' A missing flag file skips that item. A flag file without the
                            ' expected root element leaves Nodes3 as Nothing, which throws into
                            ' the outer Catch and stops the rest of the method.
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchWAB.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchWAB.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchWAB")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    ' The address-book entry keeps the user's Application Data
                                    ' path. TakePendingBackup recognises it by the ending Path1,
                                    ' not by this full path.
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Application Data\Microsoft\Address Book") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Windows Address Book BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:00 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchOutExp.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchOutExp")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Local Settings\Application Data\Identities\" & CurrentUser & "\Microsoft\Outlook Express") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Outlook Express BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:05 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchMSOut.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchMSOut")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Local Settings\Application Data\Microsoft\Outlook") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Microsoft Outlook BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:10 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                        End If
                    ElseIf ConvertTime("05:05 PM") > ConvertTime(lbl_Clock_Text) Then
                        ' This branch runs when the clock is at or after 05:00 PM but before 05:05
                        ' PM, so the address-book time has passed and only the two mail stores are
                        ' added.
                        If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                        Else
                            XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchOutExp.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchOutExp")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Local Settings\Application Data\Identities\" & CurrentUser & "\Microsoft\Outlook Express") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Outlook Express BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:05 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchMSOut.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchMSOut")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Local Settings\Application Data\Microsoft\Outlook") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Microsoft Outlook BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:10 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                        End If
                    ElseIf ConvertTime("05:10 PM") > ConvertTime(lbl_Clock_Text) Then
                        ' Reached from 05:05 PM up to, but not including, 05:10 PM. Only the
                        ' Outlook store is still ahead and can be queued.
                        PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                        If Not (IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml")) Then
                        Else
                            XD2.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                            If IO.File.Exists(Application.StartupPath & "\Config\IsAutoSchMSOut.xml") Then
                                XD3.Load(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
                                Nodes3 = XD3.SelectSingleNode("IsAutoSchMSOut")
                                If Nodes3.InnerText = "1" Then
                                    PendingScheduleRowNo = GetLastRowNo("PendingSchedule")
                                    Nodes2 = XD2.SelectNodes("Schedules")
                                    Nodes2(0).InnerXml = Nodes2(0).InnerXml & "<Schedule><No>" & PendingScheduleRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(PF & "\Documents and Settings\" & Environment.UserName & "\Local Settings\Application Data\Microsoft\Outlook") & "</Path><BackPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text & "\Microsoft Outlook BackUp") & "</BackPath><OnDay>" & PendingScheduleDay() & "</OnDay><OnTime>05:10 PM</OnTime></Schedule>"
                                    XD2.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                                    Flag = Flag + 1
                                End If
                            End If
                        End If
                    End If
                End If
            Catch
            End Try
        End If
        ' With Flag starting at 1 after a successful load, this returns 0 when Config.xml loaded
        ' but nothing was due later today, and -1 when it was absent.
        Return Flag - 1
    End Function
    ''' <summary>
    ''' Turns "hh:mm AM/PM" text into minutes after midnight. "05:10 PM" gives 720 + (5 Mod 12)*60 +
    ''' 10 = 1030, and "12:30 AM" gives 0*60 + 30 = 30.
    ''' </summary>
    Public Function ConvertTime(ByVal TimeVal As String) As Double
        Dim Time As Double = 0

        ' The Mod 12 maps hour 12 to 0 before the PM offset of 720 is added, so "12:30 PM" becomes
        ' 750. Text that does not end in "PM" is treated as AM.
        If Microsoft.VisualBasic.Right(TimeVal, 2) = "PM" Then
            Time = 720
            Time = Time + ((Val(Microsoft.VisualBasic.Left(TimeVal, 2)) Mod 12) * 60) + (Val(Mid(TimeVal, 4, 2)))
        Else
            Time = (((Val(Microsoft.VisualBasic.Left(TimeVal, 2)) Mod 12) * 60) + (Val(Mid(TimeVal, 4, 2))))
        End If
        Return Time
    End Function
    ''' <summary>
    ''' Today as the OnDay of a PendingSchedule.xml entry: two-digit day, two-digit month and
    ''' four-digit year, "dd/MM/yyyy" whatever the culture, as TakePendingBackup reads it back.
    ''' </summary>
    Public Function PendingScheduleDay() As String
        Return Now.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Runs every due entry in PendingSchedule.xml. Entries ending in Path3, Path1 or Path2 back up
    ''' per-user mail or address-book folders for each name in UserArray. Any other entry backs up
    ''' its own file or folder. Each due entry is then deleted from the file, entries not yet due
    ''' stay, and missing scheduled items are reported.
    ''' </summary>
    Public Sub TakePendingBackup()
        TakingPendingBackup = True
        Dim FullPath, BackPath, BackPath1 As String
        Dim newdate As Date
        If IO.File.Exists(Application.StartupPath & "\Config\PendingSchedule.xml") Then
            ' Duplicate entries are removed and the rows renumbered before loading, so the Nodes6
            ' list below reflects the cleaned file.
            CheckDuplicateEntry()
            Dim i As Integer
            Dim XD3 As New XmlDocument
            Dim Nodes6 As XmlNodeList
            Try
                XD3.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
                Nodes6 = XD3.SelectNodes("Schedules/Schedule")

                Dim ScheduleDate1, ScheduleTime As String
                Dim newdate1 As Date
                For i = 0 To Nodes6.Count - 1
                    BackPath1 = ""
                    ScheduleDate1 = Nodes6.Item(i).SelectSingleNode("OnDay").InnerXml
                    ScheduleTime = Nodes6.Item(i).SelectSingleNode("OnTime").InnerXml
                    ' PM times are turned into 24-hour form by rewriting the first two characters.
                    ' "05:10 PM" becomes 17 & ":10 PM" = "17:10 PM", and "12:30 PM" becomes "12:30
                    ' PM"; "12:30 AM" becomes "00:30 AM". Only the first five characters are read
                    ' afterwards.
                    If Microsoft.VisualBasic.Right(ScheduleTime, 2) = "PM" Then
                        ScheduleTime = (Val(Microsoft.VisualBasic.Left(ScheduleTime, 2)) Mod 12) + 12 & Mid(ScheduleTime, 3)
                    ElseIf Microsoft.VisualBasic.Left(ScheduleTime, 2) = "12" Then
                        ScheduleTime = "00" & Mid(ScheduleTime, 3)
                    End If
                    ' The date is read by position: year from the last four characters, month from
                    ' characters 4–5, day from the first two. Hour and minute come from the
                    ' rewritten time. Text in any other layout throws, which the outer Catch ends
                    ' the pass on.
                    newdate1 = New Date(Microsoft.VisualBasic.Right(ScheduleDate1, 4), Microsoft.VisualBasic.Mid(ScheduleDate1, 4, 2), Microsoft.VisualBasic.Left(ScheduleDate1, 2), Microsoft.VisualBasic.Left(ScheduleTime, 2), Microsoft.VisualBasic.Mid(ScheduleTime, 4, 2), 0)
                    ' Seconds are dropped from the current time as well, so an entry becomes due
                    ' in the same minute it was scheduled for.
                    newdate = New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
                    If newdate1 <= newdate Then
                        Try
                            BackPath = ""
                            FullPath = ""
                            ' The stored path is lowercased before the suffix tests, so the suffix
                            ' it is compared with has to be lowercase to match.
                            FullPath = Nodes6.Item(i).SelectSingleNode("Path").InnerText.ToLower
                            ' An entry counts as the Outlook kind only when its path is longer
                            ' than Path3 and ends with it. An exact match with no prefix falls
                            ' through to the later branches.
                            If (IIf(FullPath.Length > Path3.Length, IIf(Microsoft.VisualBasic.Right(FullPath, Path3.Length) = Path3, True, False), False) = True) Then
                                Dim UserName1 As String = ""
                                ' Each user in UserArray is handled separately. A user whose
                                ' special folder does not exist is skipped, and the date and time
                                ' folders are not created for that user.
                                For Each UserName1 In UserArray
                                    mdl_FolderName_Back = GetSpecialPath(mdl_OutlookBackUp.SPFolder.MicrosoftOutlook, UserName1)
                                    If Not System.IO.Directory.Exists(mdl_FolderName_Back.Trim) Then
                                    Else
                                        ' Outlook backups go to <backup root>\Microsoft Outlook
                                        ' BackUp\<d-m-yyyy>\<time>\<user>\<folder name>. Day and
                                        ' month are not zero-padded, so the fifth of March becomes
                                        ' "5-3-" followed by the year.
                                        BackPath1 = txt_BackUpPath_Text & "\Microsoft Outlook BackUp\" & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year
                                        If Not (System.IO.Directory.Exists(txt_BackUpPath_Text & "\Microsoft Outlook BackUp")) Then
                                            System.IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Microsoft Outlook BackUp")
                                        End If
                                        If Not System.IO.Directory.Exists(BackPath1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1)
                                        End If
                                        ' The 12-hour time label, written as the schedules' times
                                        ' are: at 17:05 this gives "05:05 PM", then "05-05-PM"
                                        ' after the replacements; hour 0 is "12" with AM.
                                        Dim TimeFolder As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
                                        TimeFolder = TimeFolder.Replace(":", "-")
                                        TimeFolder = TimeFolder.Replace(" ", "-")
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder)
                                        End If
                                        ' If this user's folder for the current minute already
                                        ' exists, the copy is skipped. A second due entry of the
                                        ' same kind in the same minute does not back up that user
                                        ' again.
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder & "\" & UserName1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder & "\" & UserName1)

                                            Dim Fl As Folder

                                            ' If the folder cannot be opened, the GoTo jumps to
                                            ' the loop's Next, skipping this user and moving on to
                                            ' the next name.
                                            Try
                                                Fl = FSO.GetFolder(mdl_FolderName_Back)
                                            Catch
                                                GoTo NextOutlookUser
                                            End Try

                                            ' The 19-character "Taking BackUp of.. " prefix plus
                                            ' at most 44 path characters gives 63. That fits the
                                            ' tooltip length NotifyIcon.Text accepts on .NET
                                            ' Framework, which is why long paths keep only their
                                            ' last 44 characters.
                                            NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                            TakeBackUp(mdl_FolderName_Back, BackPath1 & "\" & TimeFolder & "\" & UserName1 & "\" & Fl.Name, False)
                                        End If
                                    End If
NextOutlookUser:
                                Next

                            ElseIf (IIf(FullPath.Length > Path1.Length, IIf(Microsoft.VisualBasic.Right(FullPath, Path1.Length) = Path1, True, False), False) = True) Then
                                ' An entry ending in Path1 backs up each user's address-book
                                ' folder. It uses the same date, time and user folder layout under
                                ' "Windows Address Book BackUp".
                                Dim UserName1 As String = ""
                                For Each UserName1 In UserArray
                                    mdl_FolderName_Back = GetSpecialPath(mdl_OutlookBackUp.SPFolder.AddressBook, UserName1)
                                    If Not System.IO.Directory.Exists(mdl_FolderName_Back.Trim) Then
                                    Else
                                        BackPath1 = txt_BackUpPath_Text & "\Windows Address Book BackUp\" & Now.Day & "-" & Now.Month & "-" & Now.Year
                                        If Not (System.IO.Directory.Exists(txt_BackUpPath_Text & "\Windows Address Book BackUp")) Then
                                            System.IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Windows Address Book BackUp")
                                        End If
                                        If Not System.IO.Directory.Exists(BackPath1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1)
                                        End If
                                        Dim TimeFolder As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
                                        TimeFolder = TimeFolder.Replace(":", "-")
                                        TimeFolder = TimeFolder.Replace(" ", "-")
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder)
                                        End If
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder & "\" & UserName1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder & "\" & UserName1)

                                            Dim Fl As Folder

                                            Try
                                                Fl = FSO.GetFolder(mdl_FolderName_Back)
                                            Catch
                                                GoTo NextAddressBookUser
                                            End Try

                                            NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                            TakeBackUp(mdl_FolderName_Back, BackPath1 & "\" & TimeFolder & "\" & UserName1 & "\" & Fl.Name, False)
                                        End If
                                    End If
NextAddressBookUser:
                                Next

                            ElseIf (IIf(FullPath.Length > Path2.Length, IIf(Microsoft.VisualBasic.Right(FullPath, Path2.Length) = Path2, True, False), False) = True) Then
                                ' An entry ending in Path2 backs up each user's Outlook Express
                                ' store under "Outlook Express BackUp", with the same
                                ' skip-if-present rule per user and minute.
                                Dim UserName1 As String = ""
                                For Each UserName1 In UserArray
                                    mdl_FolderName_Back = GetSpecialPath(mdl_OutlookBackUp.SPFolder.OutlookExpress, UserName1)
                                    If Not System.IO.Directory.Exists(mdl_FolderName_Back.Trim) Then
                                    Else
                                        BackPath1 = txt_BackUpPath_Text & "\Outlook Express BackUp\" & Now.Day & "-" & Now.Month & "-" & Now.Year
                                        If Not (System.IO.Directory.Exists(txt_BackUpPath_Text & "\Outlook Express BackUp")) Then
                                            System.IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Outlook Express BackUp")
                                        End If
                                        If Not System.IO.Directory.Exists(BackPath1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1)
                                        End If
                                        Dim TimeFolder As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
                                        TimeFolder = TimeFolder.Replace(":", "-")
                                        TimeFolder = TimeFolder.Replace(" ", "-")
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder)
                                        End If
                                        If Not System.IO.Directory.Exists(BackPath1 & "\" & TimeFolder & "\" & UserName1) Then
                                            System.IO.Directory.CreateDirectory(BackPath1 & "\" & TimeFolder & "\" & UserName1)

                                            Dim Fl As Folder

                                            Try
                                                Fl = FSO.GetFolder(mdl_FolderName_Back)
                                            Catch
                                                GoTo NextOutlookExpressUser
                                            End Try

                                            NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                            TakeBackUp(mdl_FolderName_Back, BackPath1 & "\" & TimeFolder & "\" & UserName1 & "\" & Fl.Name, False)
                                        End If
                                    End If
NextOutlookExpressUser:
                                Next

                            Else
                                ' Any other entry backs up exactly the path it stores. The
                                ' original case is kept here, because only the suffix tests used
                                ' the lowercased copy.
                                Dim IsFile As Boolean = False
                                mdl_FolderName_Back = Nodes6.Item(i).SelectSingleNode("Path").InnerText
                                ' If the path is neither a folder nor a file, the entry is not
                                ' backed up. The jump goes straight to the removal step, so the
                                ' entry still leaves the pending list.
                                If Not (System.IO.Directory.Exists(mdl_FolderName_Back.Trim)) Then
                                    If Not (IO.File.Exists(mdl_FolderName_Back.Trim)) Then
                                        GoTo RemoveDueEntry
                                    Else
                                        IsFile = True
                                    End If
                                End If
                                ' The entry's own BackPath is preferred and the global backup root
                                ' is the fallback. If neither folder exists, BackPath1 keeps the
                                ' empty value set at the top of the loop.
                                BackPath = Nodes6.Item(i).SelectSingleNode("BackPath").InnerText
                                If (System.IO.Directory.Exists(BackPath.Trim)) Then
                                    BackPath1 = BackPath.Trim
                                ElseIf (System.IO.Directory.Exists(txt_BackUpPath_Text.Trim)) Then
                                    BackPath1 = txt_BackUpPath_Text.Trim
                                End If
                                Dim TimeFolder As String = Now.ToString("hh:mm tt", Globalization.CultureInfo.InvariantCulture)
                                TimeFolder = TimeFolder.Replace(":", "-")
                                TimeFolder = TimeFolder.Replace(" ", "-")
                                ' Generic backups go to <backup folder>\<d-m-yyyy>\<time>\<item
                                ' name>, with no per-user level and no check for an existing item
                                ' folder.
                                If Not (System.IO.Directory.Exists(BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)) Then
                                    System.IO.Directory.CreateDirectory(BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year)
                                End If
                                If Not System.IO.Directory.Exists(BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & TimeFolder) Then
                                    System.IO.Directory.CreateDirectory(BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & TimeFolder)
                                End If
                                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                If Not (IsFile) Then
                                    Dim Fl As Folder

                                    Fl = FSO.GetFolder(mdl_FolderName_Back)
                                    ' Queued window messages are processed before and after the
                                    ' copy, so the new tray text and the rest of the interface
                                    ' update around the blocking TakeBackUp call.
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & TimeFolder & "\" & Fl.Name, IsFile)
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                Else
                                    ' For a single file the target's last segment is the file's
                                    ' name, and TakeBackUp receives IsFile = True.
                                    Dim Fi As File

                                    Fi = FSO.GetFile(mdl_FolderName_Back)
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                    TakeBackUp(mdl_FolderName_Back, BackPath1 & "\" & Now.Day & "-" & Now.Month & "-" & Now.Year & "\" & TimeFolder & "\" & Fi.Name, IsFile)
                                    System.Windows.Forms.Application.DoEvents()
                                    System.Windows.Forms.Application.DoEvents()
                                End If
                            End If
                        Catch ez As Exception
                            MsgBox(ez.Message, MsgBoxStyle.Exclamation, "BackUp Error")
                        End Try
                    End If
' The removal below runs for every due entry, and an entry not yet due stays for a later pass. A
' backup failure caught per entry is shown and still reaches this point, so one bad entry does
' not stop the others.
RemoveDueEntry:
                    'Now Delete Entry From PendingSchedule
                    If newdate1 <= newdate Then
                        XD3.SelectSingleNode("Schedules").RemoveChild(Nodes6.Item(i))
                        ' The file is saved after each removal, so entries already handled are gone
                        ' from disk even if a later entry throws into the outer Catch.
                        XD3.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
                    End If
                Next
                ' Runs only when the whole loop finishes without an exception reaching the outer
                ' Catch. It warns through the same tray icon used for progress.
                CheckDeletedScheduleNew(NotifyIconX1)
            Catch ez As Exception
            End Try
        End If
        ' The tray text is restored and the busy flag cleared on every path through the method,
        ' including when the pending file is missing.
        NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbNewLine & "Double click here to Open !"
        TakingPendingBackup = False
    End Sub
    ''' <summary>
    ''' Returns one more than the highest No in Config\&lt;FileName&gt;.xml. Nos 1, 3 and 2 give 4,
    ''' and a missing file or one with no rows gives 1. Non-numeric No text counts as 0 through Val.
    ''' </summary>
    Public Function GetLastRowNo(ByVal FileName As String) As Integer
        Dim RowNo As Integer = 0
        If Not (IO.File.Exists(Application.StartupPath & "\Config\" & FileName & ".xml")) Then
        Else
            Dim XD3 As New XmlDocument
            Dim Nodes6 As XmlNodeList
            XD3.Load(Application.StartupPath & "\Config\" & FileName & ".xml")
            Nodes6 = XD3.SelectNodes("Schedules/Schedule")
            Dim i As Integer
            For i = 0 To Nodes6.Count - 1
                If Val(Nodes6.Item(i).SelectSingleNode("No").InnerXml) > RowNo Then
                    RowNo = Val(Nodes6.Item(i).SelectSingleNode("No").InnerXml)
                End If

            Next
        End If
        Return RowNo + 1
    End Function
    ''' <summary>
    ''' Keeps only the last entry for each exact Path, OnDay and OnTime text. It records the No of
    ''' every entry that has a later twin, removes all entries carrying those Nos, renumbers the
    ''' rest from 1 and saves. PendingSchedule.xml must already exist.
    ''' </summary>
    Private Sub CheckDuplicateEntry()
        'First Delete Duplicate
        Dim XD3 As New XmlDocument
        Dim Nodes6 As XmlNodeList
        XD3.Load(Application.StartupPath & "\Config\PendingSchedule.xml")
        Nodes6 = XD3.SelectNodes("Schedules/Schedule")
        Dim AR As New ArrayList
        Dim i, j As Integer
        For i = 0 To Nodes6.Count - 1
            For j = i + 1 To Nodes6.Count - 1
                ' Three entries with the same path, day and time and Nos 1, 2, 3 compare as pairs
                ' (1,2), (1,3) and (2,3). Nos 1 and 2 are marked and only the entry numbered 3
                ' survives. The same path at another time is another entry.
                If Nodes6.Item(i).SelectSingleNode("Path").InnerText = Nodes6.Item(j).SelectSingleNode("Path").InnerText And Nodes6.Item(i).SelectSingleNode("OnDay").InnerText = Nodes6.Item(j).SelectSingleNode("OnDay").InnerText And Nodes6.Item(i).SelectSingleNode("OnTime").InnerText = Nodes6.Item(j).SelectSingleNode("OnTime").InnerText Then
                    If Not (AR.Contains(Nodes6.Item(i).SelectSingleNode("No").InnerText)) Then
                        AR.Add(Nodes6.Item(i).SelectSingleNode("No").InnerText)
                    End If
                End If
            Next
        Next
        ' Removal is keyed on No, not on node identity. Every entry whose No text equals a marked
        ' value is removed, even if its path is unique.
        Nodes6 = XD3.SelectNodes("Schedules/Schedule")
        For i = 0 To Nodes6.Count - 1
            For j = 0 To AR.Count - 1
                If Nodes6.Item(i).SelectSingleNode("No").InnerText = AR.Item(j) Then
                    XD3.SelectSingleNode("Schedules").RemoveChild(Nodes6.Item(i))
                End If
            Next
        Next
        Nodes6 = XD3.SelectNodes("Schedules/Schedule")
        For i = 0 To Nodes6.Count - 1
            ' Str(i + 1) writes " 1", " 2" and so on with a leading space. GetLastRowNo reads
            ' these through Val, which ignores the space, and the marked-No comparison runs before
            ' renumbering.
            Nodes6.Item(i).SelectSingleNode("No").InnerText = Str(i + 1)
        Next
        XD3.Save(Application.StartupPath & "\Config\PendingSchedule.xml")
    End Sub
    ''' <summary>
    ''' Lists every Path in Config.xml that exists neither as a folder nor as a file and shows them
    ''' in one warning balloon. Nothing is shown when all exist, and any exception is swallowed.
    ''' </summary>
    Public Sub CheckDeletedScheduleNew(ByRef NotifyIconX As NotifyIcon)
        Try
            Dim Path As String = ""
            If IO.File.Exists(Application.StartupPath + "\Config\Config.xml") Then
                Dim XD3 As New XmlDocument
                Dim Nodes6 As XmlNodeList
                XD3.Load(Application.StartupPath & "\Config\Config.xml")
                Nodes6 = XD3.SelectNodes("Schedules/Schedule/Path")
                Dim i As Integer
                For i = 0 To Nodes6.Count - 1
                    ' A path counts as missing only when both the folder and the file checks fail,
                    ' so a schedule entry may name either kind of item.
                    If Not (System.IO.Directory.Exists(Nodes6.Item(i).InnerText)) Then
                        If Not (IO.File.Exists(Nodes6.Item(i).InnerText)) Then
                            Path = Path & Nodes6.Item(i).InnerText & vbNewLine
                        End If
                    End If
                Next
            End If
            ' Each missing path was added with a trailing line break, so a non-empty Trim means at
            ' least one item was found. The balloon asks for 7000 ms.
            If Not (Path.Trim = "") Then
                NotifyIconX.ShowBalloonTip(7000, "WEB-e-SECURE", "Following Scheduled Folder(s) or File(s) has been Moved, Renamed or Deleted !" & vbNewLine & vbNewLine & Path, ToolTipIcon.Warning)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
