Imports Scripting
''' <summary>
''' Shows the log for one month as a list and lets the user act on each backup in it. The month and
''' year picked in the two combo boxes select the XML file. LoadLogHistory turns each History node
''' into a row and checks on disk whether the backup still exists and how large it is. The
''' context-menu handlers then open the backup or source folder, remove log entries whose backup is
''' gone, or delete the backup itself. Each of these actions reloads the list from the file.
''' OpenCommand, set by OpenFor, controls both the captions (ApplyOpenFor) and the row colouring
''' (LoadLogHistory). Every handler reads row columns by fixed index: 1 backup path, 2 source, 3
''' Folder/File, 4 date, 5 time, 6 status, 7 size. Tag holds the entry's No value.
''' </summary>
Public Class frm_AutoBackUpLog
    ''' <summary>
    ''' Only "OverAged", "OverSized" and "Normal" are tested. Any other value, including the initial
    ''' one, gives rows with no special background.
    ''' </summary>
    Dim OpenCommand As String = ""
    ''' <summary>
    ''' Only stores the mode. It must be called before the form loads, because Load builds the rows
    ''' and their colours from OpenCommand.
    ''' </summary>
    Public Sub OpenFor(ByVal Parameter As String)
        OpenCommand = Parameter
    End Sub

    ''' <summary>
    ''' Runs on Load and again on every Activated, so the flags and limits it shows are re-read each
    ''' time the form regains focus. In any mode other than the two filters, the criteria label is
    ''' hidden.
    ''' </summary>
    Public Sub ApplyOpenFor()
        If OpenCommand = "OverAged" Then
            Me.Lbl_Caption.Text = "Over Aged Log File of the Month"
            Me.Text = "Log of Over Aged BackUp"
            If IsBackupAge Then
                Me.Lbl_Criteria.ForeColor = Color.White
                Me.Lbl_Criteria.Text = "Rows are Marked Red where BackUp Age is over " & Global_BackupAge & " Day(s) !"
            Else
                Me.Lbl_Criteria.ForeColor = Color.Red
                Me.Lbl_Criteria.Text = "BackUp Age Filter is currently Dissabled ! You can Enable it From 'Settings'"
            End If
        ElseIf OpenCommand = "OverSized" Then
            Me.Lbl_Caption.Text = "Over Sized Log File of the Month"
            Me.Text = "Log of Over Sized BackUp"
            If IsBackupSize Then
                Me.Lbl_Criteria.ForeColor = Color.White
                Me.Lbl_Criteria.Text = "Rows are Marked Red where BackUp Size is over " & Global_BackupFolderSize & " MB !"
            Else
                Me.Lbl_Criteria.ForeColor = Color.Red
                Me.Lbl_Criteria.Text = "BackUp Size Filter is currently Dissabled ! You can Enable it From 'Settings'"
            End If
        Else
            Me.Lbl_Criteria.Visible = False
            Me.Lbl_Criteria.Text = ""
        End If
        ' Forces the label to repaint at once instead of waiting for the next paint cycle.
        Me.Lbl_Criteria.Refresh()
    End Sub

    ''' <summary>
    ''' KeyPreview is on for this form, so Escape closes it even while the list or a combo box has
    ''' focus.
    ''' </summary>
    Private Sub frm_AutoBackUpLog_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frm_AutoBackUpLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawFormBackGround(Me, Color.SteelBlue, Color.Gray, 0)
        Try
            ' Setting SelectedIndex raises SelectedIndexChanged, which already calls
            ' LoadLogHistory, so the list is built more than once during Load.
            Me.Cmb_Month.SelectedIndex = (Now.Month - 1)
            ' The current year is added to the year list and selected.
            Me.Cmb_Year.SelectedIndex = Me.Cmb_Year.Items.Add(CStr(Now.Year))
        Catch ex As Exception
            ' Ignore Errors ! Might be due to further months !
        End Try
        LoadLogHistory()
        ApplyOpenFor()
    End Sub

    ''' <summary>
    ''' Joins the year text and the two-digit month prefix into the number in the log file name:
    ''' "2008" and "03 - March" give "200803", which becomes 200803 and names
    ''' AutoBackUpLog200803.xml.
    ''' </summary>
    Function GetSelectedMonthYearVal() As Long
        Return Val(Me.Cmb_Year.Text & Strings.Left(Me.Cmb_Month.Text, 2))
    End Function

    ''' <summary>
    ''' Clears the list first, so a month with no log file simply shows an empty list.
    ''' </summary>
    Private Sub LoadLogHistory()
        Dim fs = New FileSystemObject
        Dim BackupFolder As Folder
        Me.LVW_Log.Items.Clear()
        If System.IO.File.Exists(Application.StartupPath & "\Log\AutoBackUpLog" & GetSelectedMonthYearVal() & ".xml") = False Then Exit Sub
        Dim xmldoc As New System.Xml.XmlDocument
        ' With no resolver, the load does not fetch DTDs or other external resources that the file
        ' refers to.
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(Application.StartupPath & "\Log\AutoBackUpLog" & GetSelectedMonthYearVal() & ".xml")
        Dim xmlnod As System.Xml.XmlNodeList
        xmlnod = xmldoc.SelectNodes("AutoBackUpHistory/History")
        If xmlnod.Count > 0 Then
            Dim I As Integer
            ' Each row has its own Try, so one malformed History node does not stop the rows after
            ' it from loading.
            For I = 0 To xmlnod.Count - 1
                Try
                    Dim lvwitem As ListViewItem
                    ' The first column is the 1-based position in the file. The Tag carries the
                    ' stored No value, which is the one RemoveLogEntry matches on. The two differ
                    ' once earlier entries have been removed.
                    lvwitem = Me.LVW_Log.Items.Add(I + 1)
                    lvwitem.Tag = xmlnod.Item(I).SelectSingleNode("No").InnerXml
                    lvwitem.SubItems.Add(xmlnod.Item(I).SelectSingleNode("BackPath").InnerXml)
                    lvwitem.SubItems.Add(xmlnod.Item(I).SelectSingleNode("Path").InnerXml)
                    lvwitem.SubItems.Add(IIf(xmlnod.Item(I).SelectSingleNode("IsFolder").InnerXml = "True", "Folder", "File"))
                    ' DateVal is read as yyyyMMdd and shown as dd/MM/yyyy: "20080315" gives "15" &
                    ' "/" & "03" & "/" & "2008" = "15/03/2008".
                    lvwitem.SubItems.Add(Microsoft.VisualBasic.Right(xmlnod.Item(I).SelectSingleNode("DateVal").InnerXml, 2) & "/" & Mid(xmlnod.Item(I).SelectSingleNode("DateVal").InnerXml, 5, 2) & "/" & Microsoft.VisualBasic.Left(xmlnod.Item(I).SelectSingleNode("DateVal").InnerXml, 4))
                    ' TimeVal is hour*100+minute, so 03:20 is stored as 320; TimeConvert reads four digits.
                    lvwitem.SubItems.Add(TimeConvert(Format(Val(xmlnod.Item(I).SelectSingleNode("TimeVal").InnerXml), "0000")))
                    ' The node text is converted to Boolean here. "True" and "False" convert, and
                    ' any other text throws into the row's Catch.
                    If xmlnod.Item(I).SelectSingleNode("IsFolder").InnerXml Then
                        lvwitem.ImageIndex = 0
                        If System.IO.Directory.Exists(xmlnod.Item(I).SelectSingleNode("BackPath").InnerXml) Then
                            lvwitem.SubItems.Add("Present")
                            ' Status and size are always added as a pair, so the handlers can rely
                            ' on columns 6 and 7. If reading the folder size fails, "Error" fills
                            ' column 7.
                            Try
                                BackupFolder = fs.GetFolder(xmlnod.Item(I).SelectSingleNode("BackPath").InnerXml)
                                lvwitem.SubItems.Add(GetSize(BackupFolder.Size))
                            Catch ex As Exception
                                lvwitem.SubItems.Add("Error")
                            End Try
                        Else
                            lvwitem.SubItems.Add("Removed")
                            lvwitem.SubItems.Add("N/A")
                        End If
                        ' The filter checks receive the backup path from column 1. This colouring
                        ' is only applied in the two filter modes.
                        If OpenCommand = "OverAged" Then
                            If IsBackupFolderOverAged(lvwitem.SubItems(1).Text) Then
                                lvwitem.BackColor = Color.LightCoral
                            Else
                                lvwitem.BackColor = Color.White
                            End If
                        ElseIf OpenCommand = "OverSized" Then
                            If IsBackupFolderOverSized(lvwitem.SubItems(1).Text) Then
                                lvwitem.BackColor = Color.LightCoral
                            Else
                                lvwitem.BackColor = Color.White
                            End If
                        End If
                    Else
                        lvwitem.ImageIndex = 1
                        If System.IO.File.Exists(xmlnod.Item(I).SelectSingleNode("BackPath").InnerXml) Then
                            lvwitem.SubItems.Add("Present")
                            Try
                                ' A file's size is taken from FileInfo.Length, passed as a string.
                                ' A folder's size comes from the Scripting FileSystemObject.
                                lvwitem.SubItems.Add(GetSize(New System.IO.FileInfo(xmlnod.Item(I).SelectSingleNode("BackPath").InnerXml).Length.ToString))
                            Catch ex As Exception
                                lvwitem.SubItems.Add("Error")
                            End Try
                        Else
                            lvwitem.SubItems.Add("Removed")
                            lvwitem.SubItems.Add("N/A")
                        End If
                        If OpenCommand = "OverAged" Then
                            If IsBackupFileOverAged(lvwitem.SubItems(1).Text) Then
                                lvwitem.BackColor = Color.LightCoral
                            Else
                                lvwitem.BackColor = Color.White
                            End If
                        ElseIf OpenCommand = "OverSized" Then
                            If IsBackupFileOverSized(lvwitem.SubItems(1).Text) Then
                                lvwitem.BackColor = Color.LightCoral
                            Else
                                lvwitem.BackColor = Color.White
                            End If
                        End If
                    End If
                    ' Made once per form, so reloads share the one font.
                    Static lfont As New Font("Verdana", 7, FontStyle.Regular)
                    lvwitem.Font = lfont
                    ' Alternate striping only happens in Normal mode. With 0-based I, the 2nd, 4th
                    ' and later even-numbered rows are tinted.
                    If OpenCommand = "Normal" Then
                        If I Mod 2 = 1 Then
                            lvwitem.BackColor = Color.FromArgb(200, 210, 227)
                        End If
                    End If
                Catch ex As Exception
                    ' Ignore any error !
                End Try
            Next
        End If
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the message from the fixed column indices. The size is column 7 and the date and time
    ''' are columns 4 and 5.
    ''' </summary>
    Private Sub ConMnu_ShowDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_ShowDetails.Click
        If Me.LVW_Log.SelectedItems.Count > 0 Then
            Dim lvwit As ListViewItem
            lvwit = Me.LVW_Log.SelectedItems.Item(0)
            Dim mstr As String = ""
            mstr = mstr & "BackUp file : " & lvwit.SubItems(1).Text & vbCrLf & vbCrLf
            mstr = mstr & "Source file : " & lvwit.SubItems(2).Text & vbCrLf & vbCrLf
            mstr = mstr & "Type : " & lvwit.SubItems(3).Text & vbCrLf & vbCrLf
            mstr = mstr & "Status : " & lvwit.SubItems(6).Text & vbCrLf & vbCrLf
            mstr = mstr & "Size : " & lvwit.SubItems(7).Text & vbCrLf & vbCrLf
            mstr = mstr & "BackUp Taken on : " & lvwit.SubItems(4).Text & "   " & lvwit.SubItems(5).Text & vbCrLf & vbCrLf
            MsgBox(mstr, MsgBoxStyle.Information, "BackUp Details")
        End If
    End Sub

    ''' <summary>
    ''' For a folder backup, the folder itself is opened in the shell. For a file backup, its parent
    ''' folder from GetFileParent is opened, after both the file and that folder are confirmed to
    ''' exist.
    ''' </summary>
    Private Sub ConMnu_BackupConFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_BackupConFolder.Click
        If Me.LVW_Log.SelectedItems.Count > 0 Then
            Dim lvwit As ListViewItem
            lvwit = Me.LVW_Log.SelectedItems.Item(0)
            Dim shl As New Shell32.Shell
            If lvwit.SubItems(3).Text = "Folder" Then
                If System.IO.Directory.Exists(lvwit.SubItems(1).Text) Then
                    shl.Open(lvwit.SubItems(1).Text)
                Else
                    MsgBox("Folder '" & lvwit.SubItems(1).Text & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "Folder not found !")
                End If
            Else
                If System.IO.File.Exists(lvwit.SubItems(1).Text) Then
                    Dim pathfolder As String = GetFileParent(lvwit.SubItems(1).Text)
                    If System.IO.Directory.Exists(pathfolder) Then
                        shl.Open(pathfolder)
                    Else
                        MsgBox("Folder '" & pathfolder & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "Folder not found !")
                    End If
                Else
                    MsgBox("File '" & lvwit.SubItems(1).Text & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "File not found !")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only opens the source if it exists as a directory. A source recorded as a file path fails
    ''' this test and shows the message instead.
    ''' </summary>
    Private Sub ConMnu_SourceConFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_SourceConFolder.Click
        If Me.LVW_Log.SelectedItems.Count > 0 Then
            Dim lvwit As ListViewItem
            lvwit = Me.LVW_Log.SelectedItems.Item(0)
            If System.IO.Directory.Exists(lvwit.SubItems(2).Text) = True Then
                Dim shl As New Shell32.Shell
                shl.Open(lvwit.SubItems(2).Text)
            Else
                MsgBox("Folder '" & lvwit.SubItems(2).Text & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "Folder not found !")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only rows whose backup is already gone can be dropped from the log. The Tag (the entry's No)
    ''' identifies which node to remove.
    ''' </summary>
    Private Sub ConMnu_DelLogEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_DelLogEntry.Click
        If Me.LVW_Log.SelectedItems.Count > 0 Then
            Dim lvwit As ListViewItem
            lvwit = Me.LVW_Log.SelectedItems.Item(0)
            If lvwit.SubItems(6).Text = "Removed" Then
                RemoveLogEntry(lvwit.Tag)
                Me.LoadLogHistory()
            Else
                MsgBox("Can't Remove Present Entry !", MsgBoxStyle.Exclamation, "Status is Present")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the file from disk rather than using the list. It removes every History node whose
    ''' No equals EntryNo from the first AutoBackUpHistory element, then writes the whole file
    ''' back. The comparison converts the No text to a number, so "7" matches 7.
    ''' </summary>
    Private Sub RemoveLogEntry(ByVal EntryNo As Integer)
        If System.IO.File.Exists(Application.StartupPath & "\Log\AutoBackUpLog" & GetSelectedMonthYearVal() & ".xml") = False Then Exit Sub
        Dim xmldoc As New System.Xml.XmlDocument
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(Application.StartupPath & "\Log\AutoBackUpLog" & GetSelectedMonthYearVal() & ".xml")
        Dim xmlnod As System.Xml.XmlNodeList
        Dim xmlRoot As System.Xml.XmlNodeList
        xmlnod = xmldoc.SelectNodes("AutoBackUpHistory/History")
        xmlRoot = xmldoc.SelectNodes("AutoBackUpHistory")
        Dim I As Integer
        For I = 0 To xmlnod.Count - 1
            If xmlnod.Item(I).SelectSingleNode("No").InnerText = EntryNo Then
                xmlRoot.Item(0).RemoveChild(xmlnod.Item(I))
            End If
        Next
        ' Saved to the file named by the month and year selected now, which is also the one loaded
        ' above.
        xmldoc.Save(Application.StartupPath & "\Log\AutoBackUpLog" & GetSelectedMonthYearVal() & ".xml")
    End Sub

    ''' <summary>
    ''' Only Present rows can be deleted, and only after a Yes answer. The log entry itself is kept.
    ''' After the reload, the row shows Removed and can then be purged with the log-entry menu
    ''' items.
    ''' </summary>
    Private Sub ConMnu_DelFileFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_DelFileFolder.Click
        If Me.LVW_Log.SelectedItems.Count > 0 Then
            Dim lvwit As ListViewItem
            lvwit = Me.LVW_Log.SelectedItems.Item(0)
            If lvwit.SubItems(6).Text = "Present" Then
                If lvwit.SubItems(3).Text = "Folder" Then
                    If System.IO.Directory.Exists(lvwit.SubItems(1).Text) Then
                        If MsgBox("Do you want to delete " & lvwit.SubItems(1).Text & " Backup Folder", MsgBoxStyle.YesNo) = vbYes Then
                            Try
                                ' The second argument deletes the folder's whole contents, not
                                ' just an empty folder.
                                System.IO.Directory.Delete(lvwit.SubItems(1).Text, True)
                                LoadLogHistory()
                                MsgBox("BackUp Deleted !", MsgBoxStyle.Information, "Deletion complete !")
                            Catch ex As Exception
                                MsgBox("There was an error While deleting this Folder..as follows..." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Deletion error")
                            End Try
                        End If
                    Else
                        MsgBox("Folder '" & lvwit.SubItems(1).Text & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "Folder not found !")
                    End If
                Else
                    If System.IO.File.Exists(lvwit.SubItems(1).Text) Then
                        If MsgBox("Do you want to delete " & lvwit.SubItems(1).Text & " Backup File", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Try
                                System.IO.File.Delete(lvwit.SubItems(1).Text)
                                LoadLogHistory()
                                MsgBox("BackUp Deleted !", MsgBoxStyle.Information, "Deletion complete !")
                            Catch ex As Exception
                                MsgBox("There was an error While deleting this File..  as follows..." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Deletion error")
                            End Try
                        End If
                    Else
                        MsgBox("File '" & lvwit.SubItems(1).Text & "' not exists ! " & vbCrLf & "It may Moved Or Deleted !", MsgBoxStyle.Exclamation, "File not found !")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each Removed row triggers its own load and save of the log file. The list is rebuilt once,
    ''' after the loop, so the items being looped over are not changed during iteration.
    ''' </summary>
    Private Sub ConMnu_DelAllLogEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConMnu_DelAllLogEntry.Click
        Dim lvwitem As ListViewItem
        For Each lvwitem In Me.LVW_Log.Items
            If lvwitem.SubItems(6).Text = "Removed" Then
                Me.RemoveLogEntry(lvwitem.Tag)
            End If
        Next
        Me.LoadLogHistory()
    End Sub

    ''' <summary>
    ''' Also fires when Load sets the index, so the list follows every month change.
    ''' </summary>
    Private Sub Cmb_Month_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Month.SelectedIndexChanged
        LoadLogHistory()
    End Sub

    Private Sub Cmb_Year_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Year.SelectedIndexChanged
        LoadLogHistory()
    End Sub

    Private Sub Btn_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Refresh.Click
        LoadLogHistory()
    End Sub

    ''' <summary>
    ''' Updates only the captions; the rows are left as they are until a reload.
    ''' </summary>
    Private Sub frm_AutoBackUpLog_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ApplyOpenFor()
    End Sub
End Class
