Public Class ZipUnzip
    ' Extracts every entry of the package, with its folders, into the given folder.
    Public Shared Sub WebUnZip(ByVal ZipFile As String, ByVal UnzipToFolder As String)
        Dim FZ As New ICSharpCode.SharpZipLib.Zip.FastZip
        FZ.ExtractZip(ZipFile, UnzipToFolder, "")
    End Sub
End Class
