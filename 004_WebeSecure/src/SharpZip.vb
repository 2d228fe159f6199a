''' <summary>
''' Zips a backup with SharpZipLib: a whole folder with its subfolders, or one file of a folder.
''' </summary>
Public Class SharpZip
    Public Shared Sub ZipFolder(ByVal FolderPath As String, ByVal ZipPath As String)
        Dim FZ As New ICSharpCode.SharpZipLib.Zip.FastZip
        FZ.CreateZip(ZipPath, FolderPath, True, "")
    End Sub

    Public Shared Sub ZipFile(ByVal FileName As String, ByVal FolderPath As String, ByVal ZipPath As String)
        Using ZF As ICSharpCode.SharpZipLib.Zip.ZipFile = ICSharpCode.SharpZipLib.Zip.ZipFile.Create(ZipPath)
            ZF.BeginUpdate()
            ZF.Add(IO.Path.Combine(FolderPath, FileName), FileName)
            ZF.CommitUpdate()
        End Using
    End Sub
End Class
