' Downloads and applies an update. On load it measures the update archive, over the web or at a
' file path, and if the size is above 1000 bytes it shows the progress controls and hands
' ProcessCommands to the form's thread. ProcessCommands fetches an XML list, downloads the archive
' into a temp folder, then works through the list's sections in a fixed order: create folders,
' back up, extract, register, run, and finally start the main program and close. Meanwhile
' Tmr_DownFile polls the archive's size on disk and Timer1 turns it into a bar width and
' percentage. InProgramFolder confines list paths to the program folder and Unzip pulls one named
' entry from the archive.
Imports System.ComponentModel
Imports System.IO.Path
Imports System.Threading.Thread
Imports System.Text
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Xml
Public Class Form1
    ''' <summary>
    ''' Shared result flag: set by GetFileHeaders on the web route or by the local size lookup in
    ''' Form1_Load, and read by Timer1 and GetURIsize.
    ''' </summary>
    Dim Success As Boolean = False
    ''' <summary>
    ''' Read from the XML list in ProcessCommands and shown in the window title as revision dot
    ''' token.
    ''' </summary>
    Dim RevNo, TokenNo As String
    Dim LiveUpdateThread As New  System.Threading.Thread(AddressOf LiveUpdateNow)
    ' The commands write to the form's controls, so the thread hands them to the form's own thread.
    Dim ProcessCommandThread As New Threading.Thread(Sub() Me.BeginInvoke(New MethodInvoker(AddressOf ProcessCommands)))
    ''' <summary>
    ''' Expected archive size in bytes from Form1_Load; the divisor for Timer1's progress ratio.
    ''' </summary>
    Dim Glb_Total_Size As Long = 1
    ''' <summary>
    ''' Bytes of the temp archive currently on disk, refreshed by Tmr_DownFile.
    ''' </summary>
    Dim Glb_Downloaded_Size As Long = 1
    ''' <summary>
    ''' Set once the command thread starts; until then neither timer shows progress text.
    ''' </summary>
    Dim DownloadStarted As Boolean = False
    ''' <summary>
    ''' Paints two stacked gradients into one bitmap: the top half runs Color2 to Color1 and the
    ''' bottom half Color1 to Color2, so the colours mirror about the middle. With Height 31,
    ''' PicHeight is CInt(15.5) = 16, and the bottom rectangle starts at 16 with height 16; its last
    ''' row falls outside the bitmap and is clipped.
    ''' </summary>
    Public Sub DrawPictureBoxBackGround(ByRef PIC As PictureBox, ByVal Color1 As Color, ByVal Color2 As System.Drawing.Color, ByVal Angle As Integer)
        Dim PicHeight As Integer = CInt(PIC.Height / 2)
        Dim b1 As New Bitmap(PIC.Width, PIC.Height)
        Dim Brush1 As New  System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, 0, PIC.Width, PicHeight), Color2, Color1, Angle)
        Dim g1 As Graphics = Graphics.FromImage(b1)
        Dim Brush2 As New  System.Drawing.Drawing2D.LinearGradientBrush(New Rectangle(0, PicHeight, PIC.Width, PicHeight), Color1, Color2, Angle)
        Dim g2 As Graphics = Graphics.FromImage(b1)
        g1.FillRectangle(Brush1, New Rectangle(0, 0, PIC.Width, PicHeight))
        g2.FillRectangle(Brush2, New Rectangle(0, PicHeight, PIC.Width, PicHeight))
        PIC.BackgroundImage = b1
    End Sub

    ''' <summary>
    ''' Decides whether an update exists by the archive's size, then either starts the command
    ''' thread or shows the not-available message.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DrawPictureBoxBackGround(PictureBox1, Color.FromArgb(149, 187, 244), Color.FromArgb(0, 64, 128), 90)
        mdl_DownloadPath = GetProgramPath()
        DetectDestination()
        ' An old temp archive is removed so Tmr_DownFile's polled size starts from this download,
        ' not a leftover file.
        If System.IO.File.Exists(mdl_DownloadPath & "/temp/WEBeSECURE.zip") Then
            System.IO.File.Delete(mdl_DownloadPath & "/temp/WEBeSECURE.zip")
        End If
        If Destination = "NET" Then
            ' GetURIsize returns 0 when the request fails, which falls below the 1000-byte
            ' threshold and leads to the not-available branch.
            Glb_Total_Size = GetURIsize(DestinationPath & "/LiveUpdate/WEBeSECURE.zip")
        Else
            Try
                ' A missing file throws here, leaving Success False so Timer1 stays idle.
                Glb_Total_Size = New System.IO.FileInfo(DestinationPath & "/LiveUpdate/WEBeSECURE.zip").Length
                Success = True
            Catch
                Success = False
            End Try
        End If
        ' Any size of 1000 bytes or less, including 0 from a failed lookup, counts as no update.
        If Glb_Total_Size > 1000 Then
            ' Running processes named IEXPLORE are killed after the message is dismissed, before
            ' any files are replaced.
            Dim IEProcesses() As Process = Process.GetProcessesByName("IEXPLORE")
            If IEProcesses.Length > 0 Then
                MsgBox("Please close all Open Internet Explorer Windows and Folder Windows before continue !", MsgBoxStyle.Information, "WEB-e-SECURE Live Update !")
                For Each p As Process In IEProcesses
                    p.Kill()
                Next
            End If

            lbl_DownloadingFrom.Text = "Downloading from WebServer : " & DestinationPath
            PictureBox1.Visible = True
            PictureBox3.Visible = True
            Label1.Visible = True
            lbl_Percent.Visible = True
            txt_Report.AppendText("Scannning Program Path...." & vbCrLf)
            lbl_Caption.Text = "Scannning Program Path...."
            txt_Report.AppendText(mdl_DownloadPath & vbCrLf & vbCrLf)
            lbl_Caption.Text = mdl_DownloadPath
            ' The thread only posts ProcessCommands back to the form, so the whole update runs on
            ' the form's thread.
            ProcessCommandThread.Start()
            DownloadStarted = True
        Else
            PictureBox1.Visible = False
            PictureBox3.Visible = False
            Label1.Visible = False
            lbl_Percent.Visible = False
            txt_Report.AppendText("Updates are not available at this time !" & vbCrLf)
            txt_Report.AppendText("Please try later !")
            lbl_Caption.Text = "Updates are not available at this time !"
        End If
    End Sub

    ''' <summary>
    ''' Progress is the downloaded share of the total: with 250000 of 1000000 bytes the bar is
    ''' Int(400 * 0.25) = 100 pixels wide and the label reads 25%.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Success = True Then
            If DownloadStarted = True Then
                PictureBox1.Width = Int(400 * (Glb_Downloaded_Size / Glb_Total_Size))
                lbl_Percent.Text = Int(100 * (Glb_Downloaded_Size / Glb_Total_Size)) & "% Complete..."
                Me.Text = Int(100 * (Glb_Downloaded_Size / Glb_Total_Size)) & "% - WEB-e-SECURE Live Update! Rev. No. " & RevNo & "." & TokenNo
            End If
            ' Stops polling once the bytes on disk equal the expected size exactly.
            If Glb_Total_Size = Glb_Downloaded_Size Then
                Timer1.Enabled = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Aborts and clears the command thread.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If ProcessCommandThread IsNot Nothing Then ProcessCommandThread.Abort()
        ProcessCommandThread = Nothing
    End Sub

    Private Sub LiveUpdateNow()
        CL.DownloadFile(My.Settings.LiveUpdateServer & "/LiveUpdate/WEBeSECURE.zip", mdl_DownloadPath & "/WebeSECURELive.zip")
        CL = Nothing
        lbl_Caption.Text = "Download Complete !!"
        Unzip(mdl_DownloadPath & "/WebeSECURELive.zip", mdl_DownloadPath, "WEBeSECURE.exe")
        ZipUnzip.WebUnZip(mdl_DownloadPath & "/WebeSECURELive.zip", mdl_DownloadPath)
        LiveUpdateThread.Abort()
    End Sub

    ''' <summary>
    ''' Runs the update list's sections in order, backing up before installing and registering only
    ''' after installing, so each step works on the files the previous one left.
    ''' </summary>
    Private Sub ProcessCommands()
        If System.IO.Directory.Exists(mdl_DownloadPath & "/temp") = False Then
            System.IO.Directory.CreateDirectory(mdl_DownloadPath & "/temp")
        End If
        txt_Report.AppendText("Downloading the List Of Updates.." & vbCrLf)
        lbl_Caption.Text = "Downloading the List Of Updates.."
        ' If the list can't be fetched, the local copy is deleted so the Exists test below skips
        ' the entire update.
        Try
            CL.DownloadFile(DestinationPath & "/LiveUpdate/WEBeSECURELiveUpdate.xml", mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
        Catch
            txt_Report.AppendText("Error Connencting Server..." & vbCrLf)
            lbl_Caption.Text = "Error Connencting Server..."
            System.IO.File.Delete(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
        End Try

        If System.IO.File.Exists(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml") Then
            Dim xmldoc As New XmlDocument
            Dim xmlnode As XmlNodeList
            Dim FileNode, PathNode As XmlNode
            Dim ind As Integer
            ' The list's root element is LiveUpdate; sections are read from LiveUpdate/Updates by
            ' name.
            xmldoc.Load(mdl_DownloadPath & "/WEBeSECURELiveUpdate.xml")
            RevNo = xmldoc.SelectSingleNode("LiveUpdate/RevNo").InnerText
            TokenNo = xmldoc.SelectSingleNode("LiveUpdate/Token").InnerText
            Me.Text = "WEB-e-SECURE Live Update! Rev. No. " & RevNo & "." & TokenNo
            txt_Report.AppendText(vbCrLf & vbCrLf & "Downloading Updates.." & vbCrLf)
            lbl_Caption.Text = "Downloading Updates.."
            ' This download writes the temp archive whose growing size Tmr_DownFile reports as
            ' progress.
            CL.DownloadFile(DestinationPath & "/LiveUpdate/WEBeSECURE.zip", mdl_DownloadPath & "/temp/WEBeSECURE.zip")
            CL = Nothing
            txt_Report.AppendText(vbCrLf & "Downloading Complete ! " & vbCrLf)
            lbl_Caption.Text = "Downloading Complete ! "
            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/CreateFolder/FolderPath")
            txt_Report.AppendText("Creating Folders.." & vbCrLf & vbCrLf)
            lbl_Caption.Text = "Creating Folders.."

            ' List paths are appended directly to the program path, so they are expected to begin
            ' with a separator; a folder is only created if missing and inside the program folder.
            For ind = 0 To xmlnode.Count - 1
                If System.IO.Directory.Exists(mdl_DownloadPath & xmlnode(ind).InnerText) = False AndAlso InProgramFolder(mdl_DownloadPath & xmlnode(ind).InnerText) Then
                    txt_Report.AppendText(mdl_DownloadPath & xmlnode(ind).InnerText & vbCrLf)
                    lbl_Caption.Text = mdl_DownloadPath & xmlnode(ind).InnerText
                    System.IO.Directory.CreateDirectory(mdl_DownloadPath & xmlnode(ind).InnerText)
                End If
            Next

            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/LocalCopy")
            txt_Report.AppendText(vbCrLf & "Taking BackUp Of Previous Files.." & vbCrLf)
            lbl_Caption.Text = "Taking BackUp Of Previous Files.."
            ' Each backup copies FileName from the program folder's root into its FilePath
            ' subfolder, overwriting; a failure, including a path outside the folder, skips that
            ' entry only.
            For ind = 0 To xmlnode.Count - 1
                PathNode = xmlnode.Item(ind).SelectSingleNode("FilePath")
                FileNode = xmlnode.Item(ind).SelectSingleNode("FileName")
                Try
                    txt_Report.AppendText(vbCrLf & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & vbCrLf)
                    lbl_Caption.Text = mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText
                    If Not InProgramFolder(mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText) Then Throw New System.IO.IOException("Outside the program folder")
                    System.IO.File.Copy(mdl_DownloadPath & "\" & FileNode.InnerText, mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText, True)
                Catch
                End Try
            Next

            txt_Report.AppendText(vbCrLf & vbCrLf & "Installing New Files .. " & vbCrLf)
            lbl_Caption.Text = "Updating Files .. "
            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/CopyFiles")
            ' Each entry extracts the archive entry named FileName into FilePath; a missing entry
            ' or a path outside the program folder aborts the update.
            For ind = 0 To xmlnode.Count - 1
                PathNode = xmlnode.Item(ind).SelectSingleNode("FilePath")
                FileNode = xmlnode.Item(ind).SelectSingleNode("FileName")
                Try
                    txt_Report.AppendText(vbCrLf & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & vbCrLf)
                    lbl_Caption.Text = "Updating File  " & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText
                    If Not InProgramFolder(mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText) Then Throw New System.IO.IOException("Outside the program folder")
                    Unzip(mdl_DownloadPath & "\temp\WEBeSECURE.zip", mdl_DownloadPath & "\" & PathNode.InnerText, FileNode.InnerText)
                Catch
                    ' A file that can't be installed stops the update: nothing more is registered or run, and the program is not started half-updated.
                    txt_Report.AppendText(vbCrLf & "Update Failed !")
                    lbl_Caption.Text = "Update Failed !"
                    Exit Sub
                End Try
            Next
            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/RegAsm")
            Dim WindowsPath As String = System.Environment.GetEnvironmentVariable("windir")
            Dim Kmd As String = ""
            ' Each entry is registered with the framework's Regasm tool, run hidden, and waited
            ' for; any failure skips only that entry.
            For ind = 0 To xmlnode.Count - 1
                PathNode = xmlnode.Item(ind).SelectSingleNode("FilePath")
                FileNode = xmlnode.Item(ind).SelectSingleNode("FileName")
                Try
                    txt_Report.AppendText(vbCrLf & "Registering " & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & vbCrLf)
                    lbl_Caption.Text = "Registering File  " & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText
                    ' Regasm is started by itself; the list's folder and file name are only its quoted argument (a file name holds no quote).
                    Kmd = """" & (mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText).Replace("""", "") & """ /codebase"
                    ' Collapses doubled separators from joining, e.g. a path ending in a backslash
                    ' plus the added one: C:\App\\bin becomes C:\App\bin.
                    Kmd = Kmd.Replace("\\", "\")
                    Try
                        Process.Start(New ProcessStartInfo(WindowsPath & "\Microsoft.NET\Framework\v2.0.50727\Regasm.exe", Kmd) With {.WindowStyle = ProcessWindowStyle.Hidden}).WaitForExit()
                    Catch
                    End Try
                Catch
                End Try
            Next
            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/RunProcess")
            ' Entries with an empty Process are skipped; otherwise Process is the program started,
            ' with the joined path and Param as its arguments.
            For ind = 0 To xmlnode.Count - 1
                Dim ProcessNode As XmlNode = xmlnode.Item(ind).SelectSingleNode("Process")
                If ProcessNode.InnerText.Trim.Length > 0 Then
                    PathNode = xmlnode.Item(ind).SelectSingleNode("FilePath")
                    FileNode = xmlnode.Item(ind).SelectSingleNode("FileName")
                    Dim ParamNode As XmlNode = xmlnode.Item(ind).SelectSingleNode("Param")
                    ' This first string is only for the report; the program name is left out of
                    ' the arguments built below.
                    Kmd = ProcessNode.InnerText & " " & mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & " " & ParamNode.InnerText
                    Kmd = Kmd.Replace("\\", "\")
                    Try
                        txt_Report.AppendText(vbCrLf & "Executing " & Kmd)
                        lbl_Caption.Text = "Executing " & Kmd
                        Dim p As New Process
                        p.StartInfo.FileName = ProcessNode.InnerText
                        Kmd = mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & " " & ParamNode.InnerText
                        Kmd = Kmd.Replace("\\", "\")
                        p.StartInfo.Arguments = Kmd
                        ' Started without waiting, so later entries and the final launch don't
                        ' block on it.
                        p.Start()
                    Catch
                    End Try
                End If
            Next
            xmlnode = xmldoc.SelectNodes("LiveUpdate/Updates/Run")
            ' Each Run entry starts the joined FilePath and FileName itself with Param as
            ' arguments; an empty FileName skips the entry.
            For ind = 0 To xmlnode.Count - 1
                FileNode = xmlnode.Item(ind).SelectSingleNode("FileName")
                If FileNode.InnerText.Trim.Length > 0 Then
                    PathNode = xmlnode.Item(ind).SelectSingleNode("FilePath")
                    Dim ParamNode As XmlNode = xmlnode.Item(ind).SelectSingleNode("Param")
                    Kmd = mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText & " " & ParamNode.InnerText
                    Kmd = Kmd.Replace("\\", "\")
                    Try
                        txt_Report.AppendText(vbCrLf & "Executing " & Kmd)
                        lbl_Caption.Text = "Executing " & Kmd
                        Dim p As New Process
                        Kmd = mdl_DownloadPath & "\" & PathNode.InnerText & "\" & FileNode.InnerText
                        Kmd = Kmd.Replace("\\", "\")
                        p.StartInfo.FileName = Kmd
                        p.StartInfo.Arguments = ParamNode.InnerText
                        p.Start()
                    Catch
                    End Try
                End If
            Next
            txt_Report.AppendText(vbCrLf & "Update Complete !")
            lbl_Caption.Text = "Update Complete !"
            Try
                ' Starts the main program without waiting, then the updater closes.
                Shell("""" & mdl_DownloadPath & "/Web-e-Secure.exe""", AppWinStyle.NormalFocus, False)
            Catch

            End Try
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns a three-item result: the success flag, the response or Nothing, and the caught web
    ''' exception or Nothing; it also sets the shared Success flag.
    ''' </summary>
    Private Function GetFileHeaders(ByVal URL As String) As Array
        Dim hReq As System.Net.HttpWebRequest
        Dim hRes As System.Net.HttpWebResponse = Nothing
        Dim WebEx As System.Net.WebException = Nothing
        Try
            hReq = System.Net.WebRequest.Create(URL)
            hRes = hReq.GetResponse
            Success = True
        Catch ex As System.Net.WebException
            lbl_Caption.Text = "Error Connecting Server !"
            txt_Report.AppendText("Error Connecting Server !")
            Success = False
            WebEx = ex
        End Try
        Dim Result(3) As Object
        Result(0) = Success
        Result(1) = hRes
        Result(2) = WebEx
        Return Result
    End Function

    ''' <summary>
    ''' Returns the response's ContentLength as the archive size; a failed request returns 0, and a
    ''' negative length shows a message and falls through to the function's default of 0.
    ''' </summary>
    Private Function GetURIsize(ByVal URIstr As String) As Long
        Dim arr As Array = GetFileHeaders(URIstr)

        If Success = False Then
            Return 0
        ElseIf Not arr(0) Then
            Dim msg As String = CStr(arr(2).Message)
            Dim CodeStart As Integer = InStr(msg, "(") + 1
            Dim CodeEnd As Integer = InStr(msg, ")")

            Dim StatusCode As Integer = Mid$(msg, CodeStart, CodeEnd - CodeStart)
            Select Case StatusCode
                Case 400
                    MsgBox("The Server retutned an error 400, Bad Request")
                Case 401
                    MsgBox("The Server retutned an error 401, Unauthorized")
                Case 402
                    MsgBox("The Server retutned an error 402, Payment Required")
                Case 403
                    MsgBox("The Server retutned an error 403, Forbidden")
                Case 404
                    MsgBox("The Server retutned an error 404, Not Found")
                Case 500
                    MsgBox("The Server retutned an error 500, Internal Server Error")
                Case 501
                    MsgBox("The Server retutned an error 501, Not Implimented")
                Case 502
                    MsgBox("The Server retutned an error 502, Server Overloaded")
                Case 503
                    MsgBox("The Server retutned an error 503, Server Timeout")
            End Select
        ElseIf arr(1).ContentLength < 0 Then
            MsgBox("The URL entered does not appear to lead to a downloadable file," & vbCrLf & "Please check the URL and try again.", MsgBoxStyle.Information, " Invalid URL")
        Else
            Return arr(1).ContentLength
        End If
    End Function

    ''' <summary>
    ''' Size on disk of the given file, or 0 before the file exists.
    ''' </summary>
    Private Function GetCurrentFileSize(ByVal FilePath As String) As Long
        Dim TFile As New System.IO.FileInfo(FilePath)
        If TFile.Exists = False Then
            Return 0
        Else
            Return TFile.Length()
        End If
    End Function

    ''' <summary>
    ''' Polls the temp archive's length as download progress, since this code reads no progress from
    ''' the download call itself.
    ''' </summary>
    Private Sub Tmr_DownFile_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tmr_DownFile.Tick
        Glb_Downloaded_Size = GetCurrentFileSize(mdl_DownloadPath & "/temp/WEBeSECURE.zip")
        If DownloadStarted = True Then
            Label1.Text = Glb_Downloaded_Size & " Bytes Downloaded"
        End If
    End Sub

    ''' <summary>
    ''' Stops the command thread on close; an exception, e.g. when Button1 has already set it to
    ''' Nothing, is ignored.
    ''' </summary>
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ProcessCommandThread.Abort()
            ProcessCommandThread = Nothing
        Catch

        End Try
    End Sub
    ''' <summary>
    ''' Reads entries in order until one's name equals Extract_File exactly, then writes its data
    ''' under that name's file part into UnzipToFolder. A name not in the archive ends in an
    ''' exception, which the CopyFiles loop in ProcessCommands turns into a failed update.
    ''' </summary>
    Public Sub Unzip(ByVal ZipFile As String, ByVal UnzipToFolder As String, ByVal Extract_File As String)
        Dim s As New ICSharpCode.SharpZipLib.Zip.ZipInputStream(System.IO.File.OpenRead(ZipFile))
        Dim theEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry
        Do
            theEntry = s.GetNextEntry()
            If theEntry.Name = Extract_File Then
                Exit Do
            End If
        Loop
        Dim size As Integer = theEntry.Size
        Dim data(2048) As Byte
        ' Any existing copy is deleted first so the new file is written fresh.
        If System.IO.File.Exists(System.IO.Path.Combine(UnzipToFolder, System.IO.Path.GetFileName(theEntry.Name))) = True Then
            IO.File.Delete(System.IO.Path.Combine(UnzipToFolder, System.IO.Path.GetFileName(theEntry.Name)))
        End If
        Dim streamWriter As IO.FileStream = New IO.FileStream(System.IO.Path.Combine(UnzipToFolder, System.IO.Path.GetFileName(theEntry.Name)), IO.FileMode.Create)
        Dim binaryWriter As IO.BinaryWriter = New IO.BinaryWriter(streamWriter, System.Text.Encoding.ASCII)
        ' A size below 0 is unknown: the entry is read to its end all the same.
        Do While size <> 0
            ' Read returns 0 at the entry's end, which ends the loop after a final zero-length
            ' write.
            size = s.Read(data, 0, data.Length)
            binaryWriter.Write(data, 0, size)
        Loop
        s.Close()
        binaryWriter.Close()
        streamWriter.Close()
    End Sub

    ' Whether a path named by the update list stays inside the program folder.
    Private Function InProgramFolder(ByVal ListPath As String) As Boolean
        ' The folder gets a trailing separator so a sibling like C:\AppX does not pass as inside
        ' C:\App.
        Dim Folder As String = GetFullPath((mdl_DownloadPath & "\").Replace("\"c, DirectorySeparatorChar)).TrimEnd(DirectorySeparatorChar) & DirectorySeparatorChar
        ' The checked path gets a separator too, so the folder itself passes. Example: with
        ' C:\App, C:\App\..\Other\x.dll resolves to C:\Other\x.dll\ and fails the ordinal prefix
        ' test.
        Return (GetFullPath(ListPath.Replace("\"c, DirectorySeparatorChar)) & DirectorySeparatorChar).StartsWith(Folder, StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' After each change, places a one-character selection just before the end of the report text.
    ''' </summary>
    Private Sub txt_Report_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Report.TextChanged
        If txt_Report.Text.Length > 0 Then
            txt_Report.SelectionStart = txt_Report.Text.Length - 2
            txt_Report.SelectionLength = 1
        End If
    End Sub
End Class
