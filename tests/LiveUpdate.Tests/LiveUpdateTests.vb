''' <summary>
''' The updater as it runs: the program folder comes from HKCU\WEB-e-SECURE\ApplicationPath and the
''' update source from the LiveUpdateServer setting, here a test folder holding LiveUpdate\.
''' </summary>
Public Class LiveUpdateTests
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own work folder under the temp path, named with a fresh GUID, so
    ''' runs never share files; Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "liveupdate-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ProgramFolder As String = Path.Combine(Work, "program")
    Private ReadOnly Source As String = Path.Combine(Work, "source")
    ''' <summary>
    ''' The ApplicationPath value found before the test, or Nothing when there was none, so Dispose
    ''' can put the registry back as it was.
    ''' </summary>
    Private ReadOnly OldProgramPath As Object

    Public Sub New()
        Directory.CreateDirectory(ProgramFolder)
        Directory.CreateDirectory(Path.Combine(Source, "LiveUpdate"))
        ' CreateSubKey opens the key or creates it, so setup works where the program was never
        ' installed.
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey("WEB-e-SECURE")
        OldProgramPath = Key.GetValue("ApplicationPath")
        Key.SetValue("ApplicationPath", ProgramFolder)
        ' With this setting, DetectDestination finds Source/LiveUpdate and chooses "LOCAL", so no
        ' test needs a server unless it overrides the setting again.
        WEBeSECURELiveUpdate.My.MySettings.Default("LiveUpdateServer") = Source
        CL = New Net.WebClient
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Key As RegistryKey = Registry.CurrentUser.CreateSubKey("WEB-e-SECURE")
        ' DeleteValue with False raises nothing if the value is already gone. The registry is
        ' restored before the folder is deleted, so a failing delete still leaves it restored.
        If OldProgramPath Is Nothing Then Key.DeleteValue("ApplicationPath", False) Else Key.SetValue("ApplicationPath", OldProgramPath)
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' Builds the list file with plain concatenation, so each argument must already be valid XML
    ''' text. Updates is placed inside the Updates element as it stands.
    ''' </summary>
    Private Sub WriteList(ByVal RevNo As String, ByVal Token As String, ByVal Updates As String)
        File.WriteAllText(Path.Combine(Source, "LiveUpdate", "WEBeSECURELiveUpdate.xml"),
                          "<LiveUpdate><RevNo>" & RevNo & "</RevNo><Token>" & Token & "</Token><Updates>" & Updates & "</Updates></LiveUpdate>")
    End Sub

    <Fact>
    Public Sub AnUpdateFromALocalFolderInstallsThePackageAndKeepsTheOldCopy()
        ' The copy that LocalCopy must save in Backup before CopyFiles overwrites it; the second
        ' assert checks for it.
        File.WriteAllText(Path.Combine(ProgramFolder, "Notes.txt"), "old notes")
        ' 3000 bytes stored at level 0 keep the package above the 1000-byte limit.
        Dim NewNotes As New String("n"c, 3000)
        ' Stored, not compressed: the updater takes a package of 1000 bytes or less for no update.
        Using Zip As New ZipOutputStream(File.Create(Path.Combine(Source, "LiveUpdate", "WEBeSECURE.zip")))
            Zip.SetLevel(0)
            Zip.PutNextEntry(New ZipEntry("Notes.txt"))
            Zip.Write(Text.Encoding.ASCII.GetBytes(NewNotes), 0, NewNotes.Length)
        End Using
        ' The steps depend on their order: CreateFolder makes Backup, LocalCopy saves the current
        ' Notes.txt there, then CopyFiles puts the packaged one in the program root, since
        ' FilePath is empty.
        WriteList("2", "1", "<CreateFolder><FolderPath>\Backup</FolderPath></CreateFolder>" &
                  "<LocalCopy><FileName>Notes.txt</FileName><FilePath>Backup</FilePath></LocalCopy>" &
                  "<CopyFiles><FileName>Notes.txt</FileName><FilePath></FilePath></CopyFiles>")

        Dim Updater As New Form1
        ' Closes the form after 30 seconds if the updater has not closed itself, so
        ' Application.Run always returns.
        Dim Guard As New Timer With {.Interval = 30000, .Enabled = True}
        AddHandler Guard.Tick, Sub() Updater.Close()
        Application.Run(Updater)
        Guard.Dispose()

        Assert.Equal(NewNotes, File.ReadAllText(Path.Combine(ProgramFolder, "Notes.txt")))
        Assert.Equal("old notes", File.ReadAllText(Path.Combine(ProgramFolder, "Backup", "Notes.txt")))
        Assert.EndsWith("Update Complete !", Updater.txt_Report.Text)
    End Sub

    ' Runs the updater until it closes itself or shows a failure (30 seconds at most).
    Private Function RunUpdater() As Form1
        Dim Updater As New Form1
        Dim Ticks As Integer = 0
        ' 100 ms ticks with a limit of 300 give the 30-second ceiling.
        Dim Guard As New Timer With {.Interval = 100, .Enabled = True}
        AddHandler Guard.Tick, Sub()
                                   Ticks += 1
                                   If Updater.lbl_Caption.Text = "Update Failed !" OrElse Ticks > 300 Then Updater.Close()
                               End Sub
        Application.Run(Updater)
        Guard.Dispose()
        Return Updater
    End Function

    <Fact>
    Public Sub AFileMissingFromThePackageIsReportedAsAFailure()
        Using Zip As New ZipOutputStream(File.Create(Path.Combine(Source, "LiveUpdate", "WEBeSECURE.zip")))
            Zip.SetLevel(0)
            Zip.PutNextEntry(New ZipEntry("Notes.txt"))
            ' 3000 zero bytes pass the size limit, but the list asks for Guide.txt, which the
            ' package lacks.
            Zip.Write(New Byte(2999) {}, 0, 3000)
        End Using
        WriteList("2", "1", "<CopyFiles><FileName>Guide.txt</FileName><FilePath></FilePath></CopyFiles>")
        Assert.EndsWith("Update Failed !", RunUpdater().txt_Report.Text)
    End Sub

    ' A package written where the writer can't go back: each entry's size follows its data, not its header.
    Private Class UnseekableStream
        Inherits MemoryStream
        Public Overrides ReadOnly Property CanSeek As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    <Fact>
    Public Sub AnEntryOfUnknownSizeIsInstalledWithItsContent()
        Dim Guide As String = ""
        ' 100 GUIDs are 3600 characters of random hex, which compress poorly, so the compressed
        ' package stays above 1000 bytes.
        For i As Integer = 1 To 100 : Guide &= Guid.NewGuid().ToString() : Next
        Dim Package As New UnseekableStream
        Using Zip As New ZipOutputStream(Package)
            Zip.PutNextEntry(New ZipEntry("Guide.txt"))
            Zip.Write(Text.Encoding.ASCII.GetBytes(Guide), 0, Guide.Length)
        End Using
        ' MemoryStream.ToArray still works after the ZipOutputStream has closed it.
        File.WriteAllBytes(Path.Combine(Source, "LiveUpdate", "WEBeSECURE.zip"), Package.ToArray())
        WriteList("2", "1", "<CopyFiles><FileName>Guide.txt</FileName><FilePath></FilePath></CopyFiles>")
        RunUpdater()
        Assert.Equal(Guide, File.ReadAllText(Path.Combine(ProgramFolder, "Guide.txt")))
    End Sub

    <Fact>
    Public Sub WithTheServerDownNoUpdatesAreAvailable()
        ' No update server answers at this loopback port.
        WEBeSECURELiveUpdate.My.MySettings.Default("LiveUpdateServer") = "http://127.0.0.1:9"
        Dim Updater As New Form1
        Updater.Show()
        Try
            Assert.Equal("Updates are not available at this time !", Updater.lbl_Caption.Text)
        Finally
            Updater.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StopDownloadNowCanBeClickedTwice()
        WEBeSECURELiveUpdate.My.MySettings.Default("LiveUpdateServer") = "http://127.0.0.1:9"
        Dim Updater As New Form1
        Updater.Show()
        Try
            ' The test passes if neither click throws.
            Updater.Button1.PerformClick()
            Updater.Button1.PerformClick()
        Finally
            Updater.Close()
        End Try
    End Sub

    <Fact>
    Public Sub IfCurrentVersionIsOldComparesRevNoThenToken()
        ' The list publishes RevNo 2 and Token 5.
        WriteList("2", "5", "")
        Dim IsOld = Function(RevNo As Integer, TokenNo As Integer)
                        Glb_Pub_RevNo = RevNo
                        Glb_Pub_TokenNo = TokenNo
                        Return IfCurrentVersionIsOld()
                    End Function
        ' (1,9) is old because RevNo 1 < 2 whatever the token. (2,4) is old on the token, and
        ' (2,5) is equal, so not old. (3,0) is newer on RevNo, even with token 0.
        Assert.True(IsOld(1, 9))
        Assert.True(IsOld(2, 4))
        Assert.False(IsOld(2, 5))
        Assert.False(IsOld(3, 0))
    End Sub
End Class
