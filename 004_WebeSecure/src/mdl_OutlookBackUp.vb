Module mdl_OutlookBackUp
    ''' <summary>
    ''' Shared across every user in one Outlook pass: it lets the running-Outlook prompt appear once
    ''' per pass. It is set again when Outlook is found closed or when the prompt answer is Retry.
    ''' </summary>
    Private AskOutlook As Boolean = True

    ''' <summary>
    ''' The three sources that can be backed up, each with its own Friday time slot and enable flag
    ''' in DoOutlookBackUp.
    ''' </summary>
    Public Enum SPFolder 'Special Folder
        AddressBook = 1
        OutlookExpress = 2
        MicrosoftOutlook = 3
    End Enum

    ''' <summary>
    ''' Builds the profile folder for the user and source from the drive letter plus a Documents and
    ''' Settings layout. Any value not listed falls through and returns just the drive.
    ''' </summary>
    Function GetSpecialPath(ByVal SP As SPFolder, ByVal UserName As String) As String

        ' Takes the first two characters of the Program Files path, so "C:\Program Files" yields
        ' "C:".
        Dim Drive As String = Microsoft.VisualBasic.Left(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), 2)
        ' Looked up for every source, but the result is only placed in the Outlook Express path.
        Dim IdentityFolder As String = GetIdentityFolder(UserName)

        Select Case SP
            Case SPFolder.AddressBook
                Return Drive + "\Documents and Settings\" + UserName + "\Application Data" + "\Microsoft\Address Book"
            Case SPFolder.OutlookExpress
                Return Drive + "\Documents and Settings\" + UserName + "\Local Settings\Application Data\Identities\" + IdentityFolder + "\Microsoft\Outlook Express"
            Case SPFolder.MicrosoftOutlook
                Return Drive + "\Documents and Settings\" + UserName + "\Local Settings\Application Data\Microsoft\Outlook"
        End Select

        ' Reached only for an SPFolder value outside the three cases.
        Return Drive

    End Function

    ''' <summary>
    ''' Runs up to three independent backups, each gated by its own IsAutoSch flag, the day being
    ''' Friday and the clock matching one exact minute. Each block has its own Try, so a failure in
    ''' one block skips the rest of that block only.
    ''' </summary>
    Sub DoOutlookBackUp()
        ' Raised while this routine runs and lowered at the end. Because every block catches its
        ' own exceptions, the reset is always reached.
        DoOutlookBackupFlag = True
        Dim userName As String = ""
        Dim newFolderFullName As String

        Try
            If IsAutoSchWAB = True Then
                If Format(Now, "ddd") = "Fri" Then
                    ' Builds a 12-hour "hh:mm AM/PM" string. At 17:00, Hour 17 > 12 gives 5,
                    ' padded to "05", and with minute "00" and Hour >= 12 this yields "05:00 PM".
                    ' Hour 12 stays "12" with PM, and hour 0 gives "00" with AM.
                    Dim currentTimeSTR As String = IIf(Now.Hour > 12, IIf((Now.Hour - 12) < 10, "0" & (Now.Hour - 12), (Now.Hour - 12)), IIf(Now.Hour < 10, "0" & Now.Hour, Now.Hour)) & ":" & IIf(Now.Minute < 10, "0" & Now.Minute, Now.Minute) & " " & IIf(Now.Hour >= 12, "PM", "AM")

                    ' Minute resolution, so this block acts only on calls that land in the 17:00
                    ' minute. The other sources use 05:05 and 05:10 so the copies do not overlap.
                    If currentTimeSTR = "05:00 PM" Then
                        For Each userName In UserArray
                            If Not IO.Directory.Exists(txt_BackUpPath_Text & "\Windows Address Book BackUp") Then

                                IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Windows Address Book BackUp")
                            End If

                            ' The date is not zero-padded, so the 7th of March becomes "7-3-"
                            ' followed by the year.
                            newFolderFullName = txt_BackUpPath_Text & "\Windows Address Book BackUp\" & Now.Day & "-" & Now.Month & "-" & Now.Year

                            If Not IO.Directory.Exists(newFolderFullName) Then

                                IO.Directory.CreateDirectory(newFolderFullName)
                            End If

                            ' Turns "05:00 PM" into "05-00-PM" so it can be used as a folder name.
                            ' Repeating this on later loop passes changes nothing.
                            currentTimeSTR = currentTimeSTR.Replace(":", "-")
                            currentTimeSTR = currentTimeSTR.Replace(" ", "-")

                            If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR) Then

                                IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR)
                            End If

                            ' The per-user folder doubles as a done marker. A second call in the
                            ' same minute finds it and moves on, so each user is copied at most
                            ' once per slot.
                            If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR & "\" & userName) Then

                                IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR & "\" & userName)

                                mdl_FolderName_Back = GetSpecialPath(SPFolder.AddressBook, userName)
                                Dim NewFldr As Scripting.Folder
                                ' A missing source folder makes GetFolder throw. The user is
                                ' skipped, but the empty per-user folder created above stays
                                ' behind.
                                Try
                                    NewFldr = FSO.GetFolder(mdl_FolderName_Back)
                                Catch

                                    Continue For
                                End Try

                                System.Windows.Forms.Application.DoEvents()
                                ' Keeps only the last 44 characters of long paths, so with the
                                ' 19-character prefix the tooltip stays within NotifyIcon's
                                ' 63-character limit.
                                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                System.Windows.Forms.Application.DoEvents()

                                ' The copy goes to a subfolder named after the source folder
                                ' itself, for example "...\05-00-PM\<user>\Address Book".
                                TakeBackUp(mdl_FolderName_Back, newFolderFullName & "\" & currentTimeSTR & "\" & userName & "\" & NewFldr.Name, False)

                                System.Windows.Forms.Application.DoEvents()

                                ' Restores the normal tooltip once this user's copy has returned.
                                NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"

                                System.Windows.Forms.Application.DoEvents()
                            Else
                                Continue For
                            End If
                        Next
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If IsAutoSchOutExp = True Then
                If Format(Now, "ddd") = "Fri" Then
                    Dim currentTimeSTR As String = IIf(Now.Hour > 12, IIf((Now.Hour - 12) < 10, "0" & (Now.Hour - 12), (Now.Hour - 12)), IIf(Now.Hour < 10, "0" & Now.Hour, Now.Hour)) & ":" & IIf(Now.Minute < 10, "0" & Now.Minute, Now.Minute) & " " & IIf(Now.Hour >= 12, "PM", "AM")

                    ' Same flow as the address book block, but using the Outlook Express identity
                    ' path in the 05:05 PM slot.
                    If currentTimeSTR = "05:05 PM" Then
                        For Each userName In UserArray
                            If Not IO.Directory.Exists(txt_BackUpPath_Text & "\Outlook Express BackUp") Then

                                IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Outlook Express BackUp")
                            End If

                            newFolderFullName = txt_BackUpPath_Text & "\Outlook Express BackUp\" & Now.Day & "-" & Now.Month & "-" & Now.Year

                            If Not IO.Directory.Exists(newFolderFullName) Then

                                IO.Directory.CreateDirectory(newFolderFullName)
                            End If

                            currentTimeSTR = currentTimeSTR.Replace(":", "-")
                            currentTimeSTR = currentTimeSTR.Replace(" ", "-")

                            If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR) Then

                                IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR)
                            End If

                            ' An existing per-user folder means this user was already handled in
                            ' this minute.
                            If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR & "\" & userName) Then

                                IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR & "\" & userName)
                                mdl_FolderName_Back = GetSpecialPath(SPFolder.OutlookExpress, userName)
                                Dim NewFldr As Scripting.Folder
                                Try
                                    NewFldr = FSO.GetFolder(mdl_FolderName_Back)
                                Catch

                                    Continue For
                                End Try

                                System.Windows.Forms.Application.DoEvents()
                                NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                                System.Windows.Forms.Application.DoEvents()

                                TakeBackUp(mdl_FolderName_Back, newFolderFullName & "\" & currentTimeSTR & "\" & userName & "\" & NewFldr.Name, False)
                                System.Windows.Forms.Application.DoEvents()

                                NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                                System.Windows.Forms.Application.DoEvents()
                            Else
                                Continue For
                            End If

                        Next
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            ' The Microsoft Outlook backup uses a separate routine because it must first check
            ' whether Outlook is running.
            If IsAutoSchMSOut = True Then
                If Format(Now, "ddd") = "Fri" Then
                    Dim currentTimeSTR As String = IIf(Now.Hour > 12, IIf((Now.Hour - 12) < 10, "0" & (Now.Hour - 12), (Now.Hour - 12)), IIf(Now.Hour < 10, "0" & Now.Hour, Now.Hour)) & ":" & IIf(Now.Minute < 10, "0" & Now.Minute, Now.Minute) & " " & IIf(Now.Hour >= 12, "PM", "AM")

                    ' The original "05:10 PM" form is passed on. The routine converts it to a
                    ' folder name itself.
                    If currentTimeSTR = "05:10 PM" Then

                        DoMicrosoftOutlookBackup(currentTimeSTR)

                    End If
                End If
            End If
        Catch ex As Exception

        End Try
        DoOutlookBackupFlag = False

    End Sub

    ''' <summary>
    ''' Reports whether any process named OUTLOOK exists. Finding none also re-arms the prompt for
    ''' the next time Outlook is found open.
    ''' </summary>
    Private Function CheckMicrosoftOutlookInstance() As Boolean

        Dim OutlookProcesses() As Process
        OutlookProcesses = System.Diagnostics.Process.GetProcessesByName("OUTLOOK")

        If OutlookProcesses.Length > 0 Then
            Return True
        Else
            AskOutlook = True
            Return False
        End If

    End Function

    ''' <summary>
    ''' For each user, copies the Outlook data folder when Outlook is not running. Otherwise it
    ''' prompts once, and either repeats the whole user loop or appends a pending entry to
    ''' PendingSchedule.xml.
    ''' </summary>
    Private Sub DoMicrosoftOutlookBackup(ByVal currentTimeSTR As String)
        Dim userName As String = ""

        Dim newFolderFullName As String
        Dim Folder As Scripting.Folder
        Dim LastRowNo As Integer
        Dim xmlDoc As System.Xml.XmlDocument
        Dim xmlNodeList As System.Xml.XmlNodeList

        ' The destination and source paths are worked out before the process check, because the
        ' pending-schedule branch also records them.
        For Each userName In UserArray
            newFolderFullName = txt_BackUpPath_Text & "\Microsoft Outlook BackUp\" & Now.Day & "-" & Now.Month & "-" & Now.Year
            mdl_FolderName_Back = GetSpecialPath(SPFolder.MicrosoftOutlook, userName)
            ' Checked again for every user, so closing Outlook part way through the loop lets the
            ' remaining users be backed up.
            If Not CheckMicrosoftOutlookInstance() = True Then

                If Not IO.Directory.Exists(txt_BackUpPath_Text & "\Microsoft Outlook BackUp") Then

                    IO.Directory.CreateDirectory(txt_BackUpPath_Text & "\Microsoft Outlook BackUp")
                End If

                If Not IO.Directory.Exists(newFolderFullName) Then

                    IO.Directory.CreateDirectory(newFolderFullName)
                End If

                ' After the first user, or on a Retry call, the value is already dashed and stays
                ' unchanged.
                currentTimeSTR = currentTimeSTR.Replace(":", "-")
                currentTimeSTR = currentTimeSTR.Replace(" ", "-")

                If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR) Then

                    IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR)
                End If

                ' An existing per-user folder means this user was already handled in this minute,
                ' so the user is skipped.
                If Not IO.Directory.Exists(newFolderFullName & "\" & currentTimeSTR & "\" & userName) Then

                    IO.Directory.CreateDirectory(newFolderFullName & "\" & currentTimeSTR & "\" & userName)

                    Try
                        Folder = FSO.GetFolder(mdl_FolderName_Back)
                    Catch

                        Continue For
                    End Try

                    System.Windows.Forms.Application.DoEvents()
                    NotifyIconX1.Text = "Taking BackUp of.. " & IIf(mdl_FolderName_Back.Length > 44, Microsoft.VisualBasic.Right(mdl_FolderName_Back, 44), mdl_FolderName_Back) & ""
                    System.Windows.Forms.Application.DoEvents()

                    ' The destination ends in the source folder's own name, such as "Outlook".
                    TakeBackUp(mdl_FolderName_Back, newFolderFullName & "\" & currentTimeSTR & "\" & userName & "\" & Folder.Name, False)
                    System.Windows.Forms.Application.DoEvents()
                    NotifyIconX1.Text = "WEB-e-SECURE" & Glb_Pub_RevNo & "." & Glb_Pub_TokenNo & vbCrLf & "Double click here to Open !"
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Continue For
                End If
            Else
                ' Later users in the same pass skip the prompt and are not recorded, because the
                ' flag is cleared here first.
                If AskOutlook = True Then
                    AskOutlook = False
                    If MsgBox("Instance of Microsoft Outlook Express is Currently Running." & vbCrLf & _
                                  "Click on Retry after closing Microsoft Outlook Express to take Backup," & vbCrLf & _
                                  "Cancel to add this Schedule for next logon.", MsgBoxStyle.OkCancel + _
                                  MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Retry Then
                        AskOutlook = True
                        ' Retry starts over with every user. Users already copied are skipped by
                        ' the per-user folder check.
                        DoMicrosoftOutlookBackup(currentTimeSTR)
                    Else
                        ' The entry number comes from GetLastRowNo before the file is opened.
                        LastRowNo = GetLastRowNo("PendingSchedule")
                        ' The pending entry is appended only when the file already exists.
                        If Not IO.File.Exists(Application.StartupPath & "\Config\" & "PendingSchedule.xml") Then
                        Else
                            xmlDoc = New System.Xml.XmlDocument
                            xmlDoc.Load(Application.StartupPath & "\Config\" & "PendingSchedule.xml")
                            ' Selects the root Schedules element, and the new entry is added after
                            ' its existing children.
                            xmlNodeList = xmlDoc.SelectNodes("Schedules")
                            ' BackPath stores the dated folder, not the time or user subfolder.
                            ' OnTime is fixed to the Microsoft Outlook slot, and OnDay is today's
                            ' date.
                            xmlNodeList(0).InnerXml = xmlNodeList(0).InnerXml & _
                                                            "<Schedule>" & _
                                                             "<No>" & LastRowNo & "</No>" & _
                                                             "<Path>" & System.Security.SecurityElement.Escape(mdl_FolderName_Back) & "</Path>" & _
                                                             "<BackPath>" & System.Security.SecurityElement.Escape(newFolderFullName) & "</BackPath>" & _
                                                             "<OnDay>" & PendingScheduleDay() & "</OnDay>" & _
                                                             "<OnTime>05:10 PM</OnTime>" & _
                                                             "</Schedule>"
                            xmlDoc.Save(Application.StartupPath & "\Config\" & "PendingSchedule.xml")
                        End If
                    End If
                End If
            End If
        Next
    End Sub

End Module
