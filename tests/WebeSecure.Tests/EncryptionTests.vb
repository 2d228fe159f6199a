''' <summary>
''' The shell verbs, started as the shell starts the program, behind the licence check: the token
''' is inserted and logged in, and the login key is saved.
''' </summary>
Public Class EncryptionTests
    Implements IDisposable

    ''' <summary>
    ''' Field initialisers run before the constructor, so the token folder exists and ETOKEN_DIR is
    ''' set before the login flags are.
    ''' </summary>
    Private ReadOnly TokenDir As String = InsertToken()
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "wes-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Work)
        ' The flags are set directly instead of through the login form. RemoveToken clears them in
        ' Dispose.
        LoginOK = True
        RegisteredTokenFound = True
        ' This saves the encrypted form of a fixed key. Tests that need another key call
        ' SaveLoginKey again.
        SaveLoginKey(CODEC.EncryptLoginPass("ActKey01"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveToken(TokenDir)
        Directory.Delete(Work, True)
    End Sub

    Private Shared Function Data() As String
        ' The raw text is searched with Contains and DoesNotContain, so escaped characters appear
        ' here in escaped form.
        Return File.ReadAllText(Application.StartupPath & "/Meta/Data.xml")
    End Function

    <Fact>
    Public Sub EncFileThenDecFileGivesBackTheFileAndItsEntry()
        Dim FileName As String = Path.Combine(Work, "note.txt")
        ' The file is 3 × 4096 + 5 = 12293 bytes: three whole 4096-byte chunks plus a 5-byte
        ' remainder. The values cycle through 0..250.
        Dim Bytes As Byte() = Enumerable.Range(0, 3 * 4096 + 5).Select(Function(I) CByte(I Mod 251)).ToArray()
        File.WriteAllBytes(FileName, Bytes)

        ' Main takes the path, then the verb. EncFile replaces note.txt with note.txt.wes and
        ' records it in Data.xml.
        Main({FileName, "EncFile"})
        Assert.False(File.Exists(FileName))
        Assert.NotEqual(Bytes, File.ReadAllBytes(FileName & ".wes"))
        Assert.Contains("<File>note.txt</File>", Data())
        Assert.Contains("<Path>" & FileName & "</Path>", Data())

        ' DecFile takes the .wes path. It restores the original, deletes the .wes, and drops the
        ' record.
        Main({FileName & ".wes", "DecFile"})
        Assert.Equal(Bytes, File.ReadAllBytes(FileName))
        Assert.False(File.Exists(FileName & ".wes"))
        Assert.DoesNotContain(FileName, Data())
    End Sub

    <Fact>
    Public Sub EncFolderThenDecFolderGivesBackItsFilesAndItsEntry()
        Dim Folder As String = Path.Combine(Work, "docs")
        Directory.CreateDirectory(Path.Combine(Folder, "sub"))
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "first")
        File.WriteAllText(Path.Combine(Folder, "sub", "b.txt"), "second, in a subfolder")

        ' Each file under the folder, subfolders included, becomes name.wes in place, while the
        ' folder keeps its own name.
        Main({Folder, "EncFolder"})
        Assert.False(File.Exists(Path.Combine(Folder, "a.txt")))
        Assert.True(File.Exists(Path.Combine(Folder, "sub", "b.txt.wes")))
        Assert.Contains("<Folder>docs</Folder>", Data())
        Assert.Contains("<Path>" & Folder & "</Path>", Data())

        ' DecFolder takes the folder path itself, not a .wes name.
        Main({Folder, "DecFolder"})
        Assert.Equal("first", File.ReadAllText(Path.Combine(Folder, "a.txt")))
        Assert.Equal("second, in a subfolder", File.ReadAllText(Path.Combine(Folder, "sub", "b.txt")))
        Assert.Empty(Directory.GetFiles(Folder, "*.wes", SearchOption.AllDirectories))
        Assert.DoesNotContain(Folder, Data())
    End Sub

    ''' <summary>
    ''' The File or Folder and Path texts of the Data.xml records of that kind.
    ''' </summary>
    Private Shared Function Records(ByVal Kind As String, ByVal Name As String) As List(Of String)
        Dim Doc As New Xml.XmlDocument
        Doc.Load(Application.StartupPath & "/Meta/Data.xml")
        ' Each record yields "name|path". Kind is ItemFile for files and Item for folders, as the
        ' calls below use it.
        Return Doc.SelectNodes("Enc/" & Kind).Cast(Of Xml.XmlNode).Select(Function(N) N.SelectSingleNode(Name).InnerText & "|" & N.SelectSingleNode("Path").InnerText).ToList()
    End Function

    <Fact>
    Public Sub AFileAndAFolderNamedTomAndJerryAreRecordedAndRemoved()
        Dim FileName As String = Path.Combine(Work, "Tom & Jerry.txt"), Folder As String = Path.Combine(Work, "Tom & Jerry")
        File.WriteAllText(FileName, "first")
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "second")

        Main({FileName, "EncFile"})
        Main({Folder, "EncFolder"})
        ' Reading through the XML API returns unescaped text, so a name with "&" compares exactly
        ' as typed.
        Assert.Contains("Tom & Jerry.txt|" & FileName, Records("ItemFile", "File"))
        Assert.Contains("Tom & Jerry|" & Folder, Records("Item", "Folder"))

        Main({FileName & ".wes", "DecFile"})
        Main({Folder, "DecFolder"})
        Assert.Equal("first", File.ReadAllText(FileName))
        Assert.Equal("second", File.ReadAllText(Path.Combine(Folder, "a.txt")))
        ' Matching on Work catches any record left for this test's items.
        Assert.DoesNotContain(Records("ItemFile", "File"), Function(R) R.Contains(Work))
        Assert.DoesNotContain(Records("Item", "Folder"), Function(R) R.Contains(Work))
    End Sub

    <Fact>
    Public Sub AWrongLoginKeyFailsTheDecryptionAndKeepsTheWes()
        Dim FileName As String = Path.Combine(Work, "secret.txt")
        File.WriteAllText(FileName, "Only the right e-Token opens this.")
        ENC.EncryptTheFile(FileName)
        ' The file was encrypted under ActKey01, so decryption now runs under a different key.
        SaveLoginKey(CODEC.EncryptLoginPass("OtherKey"))

        Dim Done As Boolean = True
        ' Done starts as True, so the assertion shows that DecryptTheFile really returned False.
        Dim Messages As List(Of String) = Answering(Sub() Done = ENC.DecryptTheFile(FileName & ".wes"))
        Assert.False(Done)
        Assert.StartsWith("Decrption failed", Messages.Single())
        Assert.True(File.Exists(FileName & ".wes"))
        Assert.False(File.Exists(FileName))
    End Sub

    <Theory>
    <InlineData(" ActKey01")>
    <InlineData("Key1")>
    <InlineData("Schlüssel")>
    Public Sub EncFileThenDecFileWorksWithALoginKeyWithSpacesShortOrAccented(ByVal LoginKey As String)
        ' The data rows give a key with a leading space, a four-character key, and a key with a
        ' non-ASCII letter.
        SaveLoginKey(CODEC.EncryptLoginPass(LoginKey))
        Dim FileName As String = Path.Combine(Work, "note.txt")
        File.WriteAllText(FileName, "Kept behind the e-Token.")

        Dim Messages As List(Of String) = Answering(Sub()
                                                       Main({FileName, "EncFile"})
                                                       Assert.False(File.Exists(FileName))
                                                       Main({FileName & ".wes", "DecFile"})
                                                   End Sub)
        ' No message box at all means that neither verb reported a failure.
        Assert.Empty(Messages)
        Assert.Equal("Kept behind the e-Token.", File.ReadAllText(FileName))
        Assert.False(File.Exists(FileName & ".wes"))
    End Sub

    <Fact>
    Public Sub AFailedEncryptionIsReportedAndLeavesTheFileAsItWas()
        Dim FileName As String = Path.Combine(Work, "kept.txt")
        File.WriteAllText(FileName, "Not encrypted.")
        ' A directory at the .wes path stops the encrypted output from being written.
        Directory.CreateDirectory(FileName & ".wes")
        Assert.StartsWith("Encryption failed", Answering(Sub() ENC.EncryptTheFile(FileName)).Single())
        Assert.Equal("Not encrypted.", File.ReadAllText(FileName))
        Directory.Delete(FileName & ".wes")

        ' A login key file that holds no saved key gives no key: nothing is decrypted from it.
        SaveLoginKey("Tom & Jerry")
        Assert.StartsWith("Encryption failed", Answering(Sub() ENC.EncryptTheFile(FileName)).Single())
        Assert.Equal("Not encrypted.", File.ReadAllText(FileName))
        ' No .wes file is left behind after the failure.
        Assert.False(File.Exists(FileName & ".wes"))
    End Sub

    <Fact>
    Public Sub AFailedDecryptionIsReportedAndTheWesStaysListed()
        Dim FileName As String = Path.Combine(Work, "listed.txt")
        Dim Folder As String = Path.Combine(Work, "folder")
        File.WriteAllText(FileName, "Still encrypted.")
        Directory.CreateDirectory(Path.Combine(Folder, "sub"))
        File.WriteAllText(Path.Combine(Folder, "sub", "a.txt"), "Also still encrypted.")
        Main({FileName, "EncFile"})
        Main({Folder, "EncFolder"})
        Try
            ' A folder of the file's name stands where the decrypted file would be written.
            Directory.CreateDirectory(FileName)
            ' This is called directly, without Main, so the record in Data.xml stays untouched.
            Assert.False(ENC.DecryptTheFile(FileName & ".wes"))
            Directory.Delete(FileName)

            SaveLoginKey(CODEC.EncryptLoginPass("OtherKey"))
            ' Two boxes are expected, one from each verb that fails under the wrong key.
            Assert.Equal(2, Answering(Sub()
                                          Main({FileName & ".wes", "DecFile"})
                                          Main({Folder, "DecFolder"})
                                      End Sub).Count)
            Assert.True(File.Exists(FileName & ".wes"))
            Assert.Contains("<Path>" & FileName & "</Path>", Data())
            Assert.Contains("<Path>" & Folder & "</Path>", Data())
        Finally
            ' The items stay encrypted, so their records are removed here to keep the shared
            ' Data.xml clean for other tests.
            RemoveEncFile("listed.txt", FileName)
            RemoveEncFolder("folder", Folder, ArrFSW)
        End Try
    End Sub
End Class
