''' <summary>
''' Lets the user pick non-system drives to hide, and stores the choice twice: as Explorer policy
''' values under the current user's registry, and as an XML lock list that records which token
''' locked each drive. On load, the drive list is built first, then the existing NoDrives mask ticks
''' the matching rows, then the lock list fills the token column and turns drives owned by another
''' token red. Both later steps find rows by drive letter, so they need the rows to exist already.
''' Unticking a drive locked by another token is undone by the ItemChecked handler, and Apply
''' rewrites both stores before offering a log off.
''' </summary>
Public Class frm_HideDrives

    ' Lock entries and hidden letters of drives with no row, such as an unplugged disk; Apply keeps them.
    Private AbsentLocks As String = ""
    Private AbsentDrives As New ArrayList

    ''' <summary>
    ''' Each row's text starts with the two-character root such as "D:", and the other methods rely
    ''' on its first letter. Every row also gets an empty second subitem for the lock token, which
    ''' later code reads as SubItems(1).
    ''' </summary>
    Private Sub LoadDriveListForHideDrive()
        LST_Drives.Items.Clear()
        Dim FileObj As Object
        Dim RootFolder As String
        Dim DriveList() As String
        Dim DrivesInfo As Object
        Dim N As Integer
        FileObj = CreateObject("Scripting.FileSystemObject")
        ' Takes the drive part of the system directory, for example "C:" from
        ' "C:\Windows\system32", so the system drive is never offered for hiding.
        RootFolder = Strings.Left(System.Environment.SystemDirectory, 2)
        '-- Retrieves a list of available disk drives in a string array 
        DriveList = System.Environment.GetLogicalDrives()
        For N = 0 To DriveList.Length - 1
            '-- Skips the System\Windows drive 
            If Strings.Left(DriveList(N), 2).ToUpper <> RootFolder.ToUpper Then
                DrivesInfo = FileObj.GetDrive(Strings.Left(DriveList(N), 2))
                Dim L As ListViewItem
                Try
                    ' VolumeName throws for a drive that is not ready, such as an empty optical
                    ' drive. The fallback row still shows the drive type, which is readable
                    ' without media.
                    L = LST_Drives.Items.Add(Strings.Left(DriveList(N), 2) & " (" & DrivesInfo.VolumeName & ")" & " " & GetDriveType(DrivesInfo.DriveType))
                Catch
                    L = LST_Drives.Items.Add(Strings.Left(DriveList(N), 2) & " (Not Ready) " & GetDriveType(DrivesInfo.DriveType))
                End Try
                L.SubItems.Add("")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps the Scripting.FileSystemObject DriveType codes 0 to 5 to display text, and any other
    ''' value stays "Unknown".
    ''' </summary>
    Public Function GetDriveType(ByVal DriveTypeVal As Integer) As String
        Dim strDriveType As String = "Unknown"
        Select Case DriveTypeVal
            Case 0
                strDriveType = "Unknown"
            Case 1
                strDriveType = "Removable Disk"
            Case 2
                strDriveType = "Local Disk"
            Case 3
                strDriveType = "Network"
            Case 4
                strDriveType = "CD Drive"
            Case 5
                strDriveType = "RAM Disk"
        End Select
        Return strDriveType
    End Function
    ''' <summary>
    ''' Sets one bit per letter, with A as bit 0, and ignores entries that are not a single letter.
    ''' For example, "D" and "e" give 2^3 Or 2^4 = 24.
    ''' </summary>
    Private Function MakeDriveMask(ByVal inDrives As ArrayList) As Int32
        'converts the list of drive letters (ArrayList) passed as parameter into proper DriveMask

        On Error Resume Next
        Dim S As String
        Dim idx As Integer
        Dim DriveMask As Int32
        Dim i As Int16 = 0
        Dim n As Int16 = inDrives.Count
        On Error GoTo 0

        If n > i Then
            For idx = i To n - 1
                S = inDrives(idx)
                'check is 1 char
                If Len(S) = 1 Then
                    'made Asc character
                    i = Asc(S)
                    Select Case i
                        Case Asc("A") To Asc("Z")
                            'is 65 to 90 A..Z
                            DriveMask = DriveMask Or 2 ^ (i - Asc("A"))
                        Case Asc("a") To Asc("z")
                            'is 97 to 122 a..z
                            DriveMask = DriveMask Or 2 ^ (i - Asc("a"))
                    End Select
                End If
            Next
        End If

        'Set result
        Return DriveMask

    End Function

    Private Sub LoadMask()
        Dim NoDrivesMask As Integer
        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")
        ' NoDrives holds the same bitmask that MakeDriveMask builds. A missing value reads as 0,
        ' which leaves every row unticked.
        NoDrivesMask = RegKey.GetValue("NoDrives", 0) 'Returns 0 if not found
        RegKey.Close()

        AR.Clear()
        ' Strips the highest set bit on each pass and records its letter. For example, 12 gives
        ' "D" (bit 8) and then "C" (bit 4), and the loop stops at 0.
        Do Until NoDrivesMask = 0
            AR.Add(GetMaxDrive(NoDrivesMask))
            NoDrivesMask = NoDrivesMask - GetMaxDriveID(NoDrivesMask)
        Loop

        'Mark Restricted/UNRestricted
        AbsentDrives = New ArrayList(AR)
        For i As Integer = 0 To LST_Drives.Items.Count - 1
            If AR.Contains(Strings.Left(LST_Drives.Items.Item(i).Text, 1).ToUpper) Then
                LST_Drives.Items.Item(i).Checked = True
                AbsentDrives.Remove(Strings.Left(LST_Drives.Items.Item(i).Text, 1).ToUpper)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Doubles until it passes the mask, then halves to get the highest power of two within it. For
    ''' example, 12 goes 1, 2, 4, 8, 16, giving 8 and the letter D.
    ''' </summary>
    Private Function GetMaxDrive(ByVal MaskVal As Integer) As String
        Dim MaxDriveId As Integer = 1
        While MaxDriveId <= MaskVal
            MaxDriveId = MaxDriveId * 2
        End While
        GetMaxDrive = GetDriveLetter(MaxDriveId / 2)
    End Function
    Private Function GetMaxDriveID(ByVal MaskVal As Integer) As Integer
        Dim MaxDriveId As Integer = 1
        While MaxDriveId <= MaskVal
            MaxDriveId = MaxDriveId * 2
        End While
        GetMaxDriveID = MaxDriveId / 2
    End Function
    ''' <summary>
    ''' Counts the doublings needed to pass DriveId, giving 1 for bit value 1, so 64 plus the count
    ''' yields "A".
    ''' </summary>
    Private Function GetDriveLetter(ByVal DriveId As Integer) As String
        Dim Dr As Integer = 1
        Dim I As Integer = 0
        While Dr <= DriveId
            Dr = Dr * 2
            I += 1
        End While
        Return Chr(64 + I)
    End Function
    Private Sub Btn_HidePartitions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_HidePartitions.Click
        Try
            Dim BufferStr As String = AbsentLocks
            For Each ListItem As ListViewItem In LST_Drives.Items
                ' A newly ticked drive has no token yet, so it is stamped with the current token.
                ' A drive that already has a token keeps its original owner. Unticked drives are
                ' left out and so lose their lock entry; drives with no row keep theirs.
                If ListItem.Checked = True And ListItem.SubItems.Item(1).Text = "" Then
                    BufferStr &= "<Lock1> <DriveName>" & Strings.Left(ListItem.SubItems.Item(0).Text, 1).ToUpper.Trim & "</DriveName>" + vbCrLf + "<Locked>" & CurrentTokenRegID & "</Locked></Lock1>" + vbCrLf
                ElseIf ListItem.Checked = True Then
                    BufferStr &= "<Lock1> <DriveName>" & Strings.Left(ListItem.SubItems.Item(0).Text, 1).ToUpper.Trim & "</DriveName>" + vbCrLf + "<Locked>" & ListItem.SubItems.Item(1).Text & "</Locked></Lock1>" + vbCrLf
                End If
            Next
            If BufferStr.Length > 0 Then
                ' Produces a Lock root holding one Lock1 per ticked drive, for example <Lock1>
                ' <DriveName>D</DriveName> <Locked>token</Locked></Lock1>. The lock-list file is
                ' removed first and then rewritten through CODEC.EncWrite.
                If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll") = True Then IO.File.Delete(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll")
                BufferStr = "<Lock>" & BufferStr & "</Lock>"
                CODEC.EncWrite(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll", BufferStr)
            Else
                ' With nothing ticked, an empty Lock element is still written, so LoadRestiction
                ' finds no entries.
                BufferStr = "<Lock></Lock>"
                CODEC.EncWrite(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll", BufferStr)
            End If
        Catch ex As Exception
            ' The registry is left as it is, so it stays in step with the lock list on disk.
            MsgBox("There was an error While saving the drive locks..as follows..." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Hide Drives")
            Exit Sub
        End Try
        ' Collects the ticked letters, including drives locked by other tokens, and the hidden
        ' letters of drives with no row, so the registry mask matches the lock list just written.
        Dim SelectedDrives As New ArrayList(AbsentDrives)
        For i As Integer = 0 To LST_Drives.Items.Count - 1
            If LST_Drives.Items(i).Checked = True Then
                SelectedDrives.Add(Strings.Left(LST_Drives.Items(i).SubItems.Item(0).Text, 1))
            End If
        Next
        Dim DriveMask As Integer
        DriveMask = MakeDriveMask(SelectedDrives)

        Dim RegKey As Microsoft.Win32.RegistryKey
        RegKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Policies\Explorer")

        ' NoDrives hides the drives in Explorer and NoViewOnDrive blocks opening them, and both
        ' take the same mask. A zero mask removes both values instead of storing 0; a missing
        ' value is passed over, so the other is still removed.
        If DriveMask > 0 Then
            RegKey.SetValue("NoDrives", DriveMask)
            RegKey.SetValue("NoViewOnDrive", DriveMask)
        Else
            Try
                RegKey.DeleteValue("NoViewOnDrive", False)
                RegKey.DeleteValue("NoDrives", False)
            Catch
            End Try
        End If
        RegKey.Close()
        ProcessLogOff()
    End Sub
    ''' <summary>
    ''' Any answer except Cancel calls WindowsController.ExitWindows with the LogOff option.
    ''' </summary>
    Private Sub ProcessLogOff()
        Dim Msgstr As String = "You Must Logoff to apply the changes !" + vbCrLf + "Click OK to Logoff !"
        Dim Msgres As MsgBoxResult = MsgBox(Msgstr, MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Logoff Please !")
        If Msgres <> MsgBoxResult.Cancel Then
            WindowsController.ExitWindows(RestartOptions.LogOff, True)
        End If
    End Sub

    ''' <summary>
    ''' This fires even when the list has focus, because the form has KeyPreview set.
    ''' </summary>
    Private Sub frm_HideDrives_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frm_HideDrives_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadDriveListForHideDrive()
        ' Ticking rows here raises ItemChecked, but the token column is still empty at this point,
        ' so the handler changes nothing.
        LoadMask()
        LoadRestiction()

        DrawFormBackGround(Me, Color.White, Color.SteelBlue, 90)
    End Sub

    ''' <summary>
    ''' Reads the lock list back through CODEC.EncRead and parses it as XML. Any failure, such as a
    ''' missing file or unreadable content, is swallowed and leaves the token column empty.
    ''' </summary>
    Private Sub LoadRestiction()
        Try
            If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll") Then
                Dim Doc As New Xml.XmlDocument
                Doc.LoadXml(CODEC.EncRead(Environment.GetFolderPath(Environment.SpecialFolder.System) + "\WINLHdd1.dll"))

                ' The path is relative to the document, so it matches Lock1 elements directly
                ' under the Lock root. Each one is compared with every row by the row's
                ' upper-cased first letter.
                Dim NodeLst As Xml.XmlNodeList = Doc.SelectNodes("Lock/Lock1")
                For Each Nd As Xml.XmlNode In NodeLst
                    Dim Present As Boolean = False
                    For Each l As ListViewItem In LST_Drives.Items
                        If Strings.Left(l.SubItems.Item(0).Text, 1).ToUpper.Trim = Nd.SelectSingleNode("DriveName").InnerText Then
                            Present = True
                            l.SubItems.Item(1).Text = Nd.SelectSingleNode("Locked").InnerText
                            ' Red marks a drive locked by a different token, which this user
                            ' cannot unlock.
                            If l.SubItems.Item(1).Text <> CurrentTokenRegID.ToString Then
                                l.ForeColor = Color.Red
                            End If
                        End If
                    Next
                    ' A drive with no row keeps its entry for Apply to write back.
                    If Not Present Then AbsentLocks &= Nd.OuterXml
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' If the row carries a token that differs from the current one, the tick is forced back on, so
    ''' unchecking such a drive has no effect. Rows with an empty token can be toggled freely.
    ''' </summary>
    Private Sub LST_Drives_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles LST_Drives.ItemChecked
        Try
            If e.Item.SubItems.Item(1).Text <> "" And e.Item.SubItems.Item(1).Text <> CurrentTokenRegID Then
                e.Item.Checked = True
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
