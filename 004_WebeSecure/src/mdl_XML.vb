Imports System.Xml
Imports System.IO
Imports System.Windows.Forms

Module mdl_XML
    ''' <summary>
    ''' The procedures in this module neither read nor assign these flags. They start at these
    ''' defaults and hold whatever the rest of the program stores in them, apart from the XML files.
    ''' </summary>
    Public IsAutoBackUp As Boolean = False
    Public IsAutoBackUpZip As Boolean = False
    Public IsAutoSchWAB As Boolean = True
    Public IsAutoSchOutExp As Boolean = True
    Public IsAutoSchMSOut As Boolean = True
    Public IsAutoLogOut As Boolean = False
    ''' <summary>
    ''' LoadFileTypesInArrFileTypes fills this list with lower-case extensions that carry a leading
    ''' dot, one per checked entry, for example ".doc".
    ''' </summary>
    Public ArrFileTypes As New ArrayList
    Public ArrFileTypesDesc As New ArrayList
    Public IsBackupSize As Boolean = False
    Public IsBackupAge As Boolean = False
    ''' <summary>
    ''' Copies each saved Checked flag onto the list view item at the same index. The list view must
    ''' already hold at least as many items as FileTypes.xml has entries, in the same order, or
    ''' indexing past the end throws. Any extra list view items keep their current state.
    ''' </summary>
    Public Sub LoadFileTypesInListView(ByRef LVW As ListView)
        Dim XMLDoc As New XmlDocument
        Dim XMLNodeList As XmlNodeList
        Dim i As Integer

        XMLDoc.Load(Application.StartupPath & "\Config\FileTypes.xml")
        XMLNodeList = XMLDoc.SelectNodes("FileTypes/FileType/Checked")

        For i = 0 To XMLNodeList.Count - 1
            ' The comparison ignores case, so the "True" written by Boolean.ToString in
            ' SaveFileTypes counts as checked. Any other text, including "1", leaves the item
            ' unchecked.
            LVW.Items(i).Checked = IIf(XMLNodeList(i).InnerText.ToLower = "true", True, False)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the extension list from scratch. Clearing it first stops repeated calls from adding
    ''' duplicates.
    ''' </summary>
    Public Sub LoadFileTypesInArrFileTypes()
        Dim XMLDoc As New XmlDocument
        Dim XMLNodeList As XmlNodeList
        Dim i As Integer

        XMLDoc.Load(Application.StartupPath & "\Config\FileTypes.xml")
        XMLNodeList = XMLDoc.SelectNodes("FileTypes/FileType")
        ArrFileTypes.Clear()
        For i = 0 To XMLNodeList.Count - 1
            ' Children are read by position, not by name: child 0 must be Ext and child 1 must be
            ' Checked, which is the order SaveFileTypes writes them. A file edited into another
            ' order would test the wrong element.
            If XMLNodeList.Item(i).ChildNodes.Item(1).InnerText.ToLower = "true" Then
                ' An entry with Ext "DOC" and Checked "True" adds ".doc". The extension is stored
                ' without its dot, so the dot is added here.
                ArrFileTypes.Add("." & XMLNodeList.Item(i).ChildNodes.Item(0).InnerText.ToLower)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rewrites FileTypes.xml from the list view, one FileType element per item in list order. Both
    ''' loaders above depend on that order.
    ''' </summary>
    Public Sub SaveFileTypes(ByRef LVW As ListView)
        Dim i As Integer
        Dim LVWItem As ListViewItem
        If File.Exists(Application.StartupPath & "\Config\FileTypes.xml") Then
            ' A failed delete is swallowed, and File.CreateText below still overwrites any file
            ' that remains.
            Try
                File.Delete(Application.StartupPath & "\Config\FileTypes.xml")
            Catch

            End Try
        End If
        Dim strR As String = ""
        For i = 0 To LVW.Items.Count - 1
            LVWItem = LVW.Items.Item(i)
            If Not LVWItem Is Nothing Then
                strR = strR & "	<FileType>"
                ' Subitem 0 is the item's own text and becomes the extension; subitem 1 is the
                ' details column.
                strR = strR & "		<Ext>" & System.Security.SecurityElement.Escape(LVWItem.SubItems.Item(0).Text) & "</Ext>" & vbNewLine
                ' Boolean.ToString gives "True" or "False", which both loaders compare without
                ' regard to case.
                strR = strR & "		<Checked>" & LVWItem.Checked.ToString & "</Checked>" & vbNewLine
                strR = strR & "		<Details>" & System.Security.SecurityElement.Escape(LVWItem.SubItems.Item(1).Text) & "</Details>" & vbNewLine
                strR = strR & "	</FileType>" & vbNewLine
            End If
        Next
        ' The whole document is built in memory and written in one pass. An empty list view still
        ' produces a root element with no entries.
        Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\FileTypes.xml")
        srrWrite.WriteLine("<FileTypes>" & vbNewLine & strR & "</FileTypes>")
        srrWrite.Close()
    End Sub
    ''' <summary>
    ''' Each Enable procedure overwrites its one-element file with 1 or 0. The matching Load
    ''' function treats exactly "1" as on, so writer and reader must keep this format in step.
    ''' </summary>
    Public Sub EnableAutoBackUp(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUp.xml")
            srrWrite.WriteLine("<IsAutoBackUp>1</IsAutoBackUp>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUp.xml")
            srrWrite.WriteLine("<IsAutoBackUp>0</IsAutoBackUp>")
            srrWrite.Close()
        End If
    End Sub
    Public Sub EnableAutoBackUpZip(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUpZip.xml")
            srrWrite.WriteLine("<IsAutoBackUpZip>1</IsAutoBackUpZip>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUpZip.xml")
            srrWrite.WriteLine("<IsAutoBackUpZip>0</IsAutoBackUpZip>")
            srrWrite.Close()
        End If
    End Sub
    Public Sub EnableAutoSchWAB(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchWAB.xml")
            srrWrite.WriteLine("<IsAutoSchWAB>1</IsAutoSchWAB>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchWAB.xml")
            srrWrite.WriteLine("<IsAutoSchWAB>0</IsAutoSchWAB>")
            srrWrite.Close()
        End If
    End Sub
    Public Sub EnableAutoSchOutExp(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")
            srrWrite.WriteLine("<IsAutoSchOutExp>1</IsAutoSchOutExp>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")
            srrWrite.WriteLine("<IsAutoSchOutExp>0</IsAutoSchOutExp>")
            srrWrite.Close()
        End If
    End Sub
    Public Sub EnableAutoSchMSOut(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
            srrWrite.WriteLine("<IsAutoSchMSOut>1</IsAutoSchMSOut>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
            srrWrite.WriteLine("<IsAutoSchMSOut>0</IsAutoSchMSOut>")
            srrWrite.Close()
        End If
    End Sub
    ''' <summary>
    ''' Values of 30 seconds or less are ignored, leaving both the file and Global_LogOutSeconds as
    ''' they were. For example, 30 changes nothing, while 31 writes 31 and updates the global.
    ''' </summary>
    Public Sub SaveLogOutTime(ByVal LOSeconds As Long)
        If LOSeconds > 30 Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\LogOutTime.xml")
            srrWrite.WriteLine("<LogOutTime>" & LOSeconds & "</LogOutTime>")
            srrWrite.Close()
            ' Keeps the in-memory timeout in step with the file, so a new value takes effect
            ' without reloading LogOutTime.xml.
            Global_LogOutSeconds = LOSeconds
        End If
    End Sub
    Public Sub EnableAutoLogOut(ByVal Enable As Boolean)
        If Enable = True Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoLogOut.xml")
            srrWrite.WriteLine("<IsAutoLogOut>1</IsAutoLogOut>")
            srrWrite.Close()
        Else
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoLogOut.xml")
            srrWrite.WriteLine("<IsAutoLogOut>0</IsAutoLogOut>")
            srrWrite.Close()
        End If
    End Sub
    ''' <summary>
    ''' XmlDocument.InnerText joins all text in the document. Whitespace around the root element is
    ''' dropped on load, so a file written by EnableAutoBackUp reads back as exactly "1" or "0". Any
    ''' other content, such as "true", returns False.
    ''' </summary>
    Public Function LoadAutoBackUpConfig() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoBackUp.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function LoadAutoBackUpConfigZip() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoBackUpZip.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function LoadAutoSchWAB() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoSchWAB.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function LoadAutoSchOutExp() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function LoadAutoSchMSOut() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns a Long rather than a Boolean: -1 when the file holds "1", otherwise 0. Visual Basic
    ''' converts True to -1, so CBool of the result gives the expected flag.
    ''' </summary>
    Public Function LoadAutoLogOutConfig() As Long
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsAutoLogOut.xml")

        If XMLDoc.InnerText = "1" Then
            Return -1
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Val reads the leading number and yields 0 for empty or non-numeric text, so a damaged file
    ''' gives a zero timeout instead of an exception. The Double result is narrowed to Long on
    ''' return, and CheckConfig creates this file holding 0.
    ''' </summary>
    Public Function LoadAutoLogOutTime() As Long
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\LogOutTime.xml")

        Return Val(XMLDoc.InnerText)
    End Function
    ''' <summary>
    ''' Returns the number for the next history entry in the current month's log, one more than the
    ''' largest No found. With entries numbered 1, 3 and 2 it returns 4. With a missing file or no
    ''' entries it returns 1, so numbering starts again in each new monthly file.
    ''' </summary>
    Private Function GetMaxRowNoHistory() As Integer
        Dim XMLDoc As XmlDocument
        Dim XMLNodeList As XmlNodeList
        Dim i, MaxVal As Integer

        MaxVal = 0
        If Not File.Exists(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml") Then
            Return 1
        End If

        XMLDoc = New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")

        XMLNodeList = XMLDoc.SelectNodes("AutoBackUpHistory/History")
        If XMLNodeList.Count > 0 Then
            For i = 0 To XMLNodeList.Count - 1
                ' Val turns a non-numeric No into 0, so such an entry never raises the maximum.
                If Val(XMLNodeList.Item(i).SelectSingleNode("No").InnerXml) > MaxVal Then
                    MaxVal = Val(XMLNodeList.Item(i).SelectSingleNode("No").InnerXml)
                End If
            Next
        End If

        Return MaxVal + 1
    End Function
    ''' <summary>
    ''' Appends one History element to the current month's log, numbered by GetMaxRowNoHistory.
    ''' DateVal and TimeVal are stored as their plain Long text, with no date formatting.
    ''' </summary>
    Public Sub AddNewHistory(ByVal SrcPath As String, ByVal DestPath As String, ByVal IsFolder As Boolean, ByVal DateVal As Long, ByVal TimeVal As Long)
        Dim MaxRowNo As Integer

        ' The number is taken before the file is touched, so it reflects only the entries already
        ' in the log.
        MaxRowNo = GetMaxRowNoHistory()

        If Not File.Exists(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
            srrWrite.WriteLine("<AutoBackUpHistory>")
            srrWrite.WriteLine("</AutoBackUpHistory>")
            srrWrite.Close()
        End If
            Dim XMLDoc As New XmlDocument
            XMLDoc.Load(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
            Dim XMLNodeList As XmlNodeList
            ' The log's root must be named AutoBackUpHistory, as both CheckConfig and the branch
            ' above write it.
            XMLNodeList = XMLDoc.SelectNodes("AutoBackUpHistory")
            Dim XMLNode As XmlNode
            XMLNode = XMLNodeList.Item(0)
            ' The entry is added by re-parsing the root's existing markup plus the new text, so
            ' the whole month's log is rebuilt on each call. Both paths pass through
            ' SecurityElement.Escape, turning characters such as & and < in file names into
            ' entities so they cannot break the document. The other fields are numbers or
            ' True/False and need no escaping.
            XMLNode.InnerXml = XMLNodeList.Item(0).InnerXml & "<History><No>" & MaxRowNo & "</No><Path>" & System.Security.SecurityElement.Escape(SrcPath) & "</Path><BackPath>" & _
            System.Security.SecurityElement.Escape(DestPath) & "</BackPath><IsFolder>" & IsFolder.ToString & "</IsFolder><DateVal>" & DateVal.ToString & "</DateVal><TimeVal>" & TimeVal.ToString & "</TimeVal></History>"
            ' Saving rewrites the entire file, not just the new entry.
            XMLDoc.Save(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
    End Sub
    ''' <summary>
    ''' Creates each missing folder or settings file with its default value and leaves existing ones
    ''' untouched, so user settings survive repeated calls. Folders are created before the files
    ''' inside them, which File.CreateText needs.
    ''' </summary>
    Public Sub CheckConfig()
        ' The AutoBackUp folder under the user's Documents is created here, so the BackPath
        ' default further down normally finds it already present.
        If Not Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\AutoBackUp") Then
            Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\AutoBackUp")
        End If
        If Not Directory.Exists(Application.StartupPath & "\Log") Then
            Directory.CreateDirectory(Application.StartupPath & "\Log")
        End If
        ' The log name includes GetCurrentMonthYearVal, so the first run in a new month creates
        ' that month's empty log.
        If Not File.Exists(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Log\AutoBackUpLog" & GetCurrentMonthYearVal() & ".xml")
            srrWrite.WriteLine("<AutoBackUpHistory>")
            srrWrite.WriteLine("</AutoBackUpHistory>")
            srrWrite.Close()
        End If

        If Not Directory.Exists(Application.StartupPath & "\Config") Then
            Directory.CreateDirectory(Application.StartupPath & "\Config")
        End If
        ' Config.xml starts as an empty Schedules root.
        If Not File.Exists(Application.StartupPath & "\Config\Config.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\Config.xml")
            srrWrite.WriteLine("<Schedules>")
            srrWrite.WriteLine("</Schedules>")
            srrWrite.Close()
        End If

        ' Automatic backup, auto logout and both backup limit checks start off (0), while zipping
        ' starts on (1).
        If Not File.Exists(Application.StartupPath & "\Config\IsAutoBackUp.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUp.xml")
            srrWrite.WriteLine("<IsAutoBackUp>0</IsAutoBackUp>")
            srrWrite.Close()
        End If
        If Not File.Exists(Application.StartupPath & "\Config\IsAutoBackUpZip.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoBackUpZip.xml")
            srrWrite.WriteLine("<IsAutoBackUpZip>1</IsAutoBackUpZip>")
            srrWrite.Close()
        End If
        If Not File.Exists(Application.StartupPath & "\Config\IsAutoLogOut.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoLogOut.xml")
            srrWrite.WriteLine("<IsAutoLogOut>0</IsAutoLogOut>")
            srrWrite.Close()
        End If
        ' LoadBackupFolderCheck reads IsBackUpSize.xml, and LoadBackupAgeCheck reads
        ' IsBackUpAge.xml.
        If Not File.Exists(Application.StartupPath & "\Config\IsBackUpSize.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsBackUpSize.xml")
            srrWrite.WriteLine("<IsBackUpSize>0</IsBackUpSize>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\IsBackUpAge.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsBackUpAge.xml")
            srrWrite.WriteLine("<IsBackUpAge>0</IsBackUpAge>")
            srrWrite.Close()
        End If

        ' Size and age limits start at 0. LoadBackFolderSize and LoadBackAge convert their text
        ' with CInt, so these files must keep a numeric value.
        If Not File.Exists(Application.StartupPath & "\Config\BackUpSize.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\BackUpSize.xml")
            srrWrite.WriteLine("<BackUpSize>0</BackUpSize>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\BackUpAge.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\BackUpAge.xml")
            srrWrite.WriteLine("<BackUpAge>0</BackUpAge>")
            srrWrite.Close()
        End If

        ' LogOutTime starts at 0. SaveLogOutTime never writes a value that low, so the 0 only
        ' lasts until the first accepted save.
        If Not File.Exists(Application.StartupPath & "\Config\LogOutTime.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\LogOutTime.xml")
            srrWrite.WriteLine("<LogOutTime>0</LogOutTime>")
            srrWrite.Close()
        End If
        ' The file starts with no entries, so LoadFileTypesInArrFileTypes yields an empty list and
        ' LoadFileTypesInListView changes nothing until SaveFileTypes runs.
        If Not File.Exists(Application.StartupPath & "\Config\FileTypes.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\FileTypes.xml")
            srrWrite.WriteLine("<FileTypes></FileTypes>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\BackPath.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\BackPath.xml")
            ' Besides writing the file, this sets txt_BackUpPath_Text to the default folder. That
            ' happens only on the run that creates the file; later runs leave the variable
            ' unchanged.
            txt_BackUpPath_Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\AutoBackUp"

            If Not Directory.Exists(txt_BackUpPath_Text) Then
                Directory.CreateDirectory(txt_BackUpPath_Text)
            End If

            srrWrite.WriteLine("<Root><BackUpPath>" & System.Security.SecurityElement.Escape(txt_BackUpPath_Text) & "</BackUpPath></Root>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\AutoBackPath.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\AutoBackPath.xml")
            ' The automatic backup target follows the same pattern, defaulting to an "Office
            ' BackUp" folder under Documents.
            txt_AutoBackUpPath_Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\Office BackUp"

            If Not Directory.Exists(txt_AutoBackUpPath_Text) Then
                Directory.CreateDirectory(txt_AutoBackUpPath_Text)
            End If

            srrWrite.WriteLine("<Root><AutoBackUpPath>" & System.Security.SecurityElement.Escape(txt_AutoBackUpPath_Text) & "</AutoBackUpPath></Root>")
            srrWrite.Close()
        End If

        '\\\Outlook Scheduling

        If Not File.Exists(Application.StartupPath & "\Config\IsAutoSchWAB.xml") Then
            ' The three scheduling flags default to on (1), matching the initial values of
            ' IsAutoSchWAB, IsAutoSchOutExp and IsAutoSchMSOut above.
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchWAB.xml")
            srrWrite.WriteLine("<IsAutoSchWAB>1</IsAutoSchWAB>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\IsAutoSchOutExp.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchOutExp.xml")
            srrWrite.WriteLine("<IsAutoSchOutExp>1</IsAutoSchOutExp>")
            srrWrite.Close()
        End If

        If Not File.Exists(Application.StartupPath & "\Config\IsAutoSchMSOut.xml") Then
            Dim srrWrite As StreamWriter = File.CreateText(Application.StartupPath & "\Config\IsAutoSchMSOut.xml")
            srrWrite.WriteLine("<IsAutoSchMSOut>1</IsAutoSchMSOut>")
            srrWrite.Close()
        End If
    End Sub
    ''' <summary>
    ''' Reads IsBackUpSize.xml and returns true only when its text is exactly "1".
    ''' </summary>
    Public Function LoadBackupFolderCheck() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsBackUpSize.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Applies the same "1 means on" rule to IsBackUpAge.xml.
    ''' </summary>
    Public Function LoadBackupAgeCheck() As Boolean
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\IsBackUpAge.xml")

        If XMLDoc.InnerText = "1" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Stores the value in Global_BackupFolderSize and also returns it. CInt runs first and throws
    ''' on empty or non-numeric text, so the lenient Val only sees text that CInt already accepted.
    ''' For example, "250" sets the global and returns 250.
    ''' </summary>
    Public Function LoadBackFolderSize() As Integer
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\BackUpSize.xml")
        Global_BackupFolderSize = CInt(XMLDoc.InnerText)
        Return Val(XMLDoc.InnerText)
    End Function
    ''' <summary>
    ''' Follows the same pattern for the age limit, storing it in Global_BackupAge. A non-numeric
    ''' BackUpAge.xml throws at CInt before anything is returned.
    ''' </summary>
    Public Function LoadBackAge() As Integer
        Dim XMLDoc As New XmlDocument
        XMLDoc.Load(Application.StartupPath & "\Config\BackUpAge.xml")
        Global_BackupAge = CInt(XMLDoc.InnerText)
        Return Val(XMLDoc.InnerText)
    End Function
End Module
