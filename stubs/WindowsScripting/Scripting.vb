' Stand-in for the Windows Script Runtime's Scripting.FileSystemObject and its File, Folder and
' Drive objects: the members the program calls, doing the work through System.IO. Windows paths
' with backslashes are read with this system's separator.
Namespace Scripting

    <Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
    Public Class FileSystemObject

        Friend Shared Function Local(ByVal PathName As String) As String
            Return PathName.Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Function

        Public Function GetFile(ByVal FilePath As String) As File
            Return New File(FilePath)
        End Function

        Public Function GetFolder(ByVal FolderPath As String) As Folder
            Return New Folder(FolderPath)
        End Function

        ' The drive whose root starts with the given name, such as "C:".
        Public Function GetDrive(ByVal DriveSpec As String) As Drive
            For Each D As IO.DriveInfo In IO.DriveInfo.GetDrives()
                If D.Name.StartsWith(Local(DriveSpec), StringComparison.OrdinalIgnoreCase) Then Return New Drive(D)
            Next
            Throw New IO.DriveNotFoundException("Drive not found: " & DriveSpec)
        End Function

        ' A destination ending in a backslash is a folder: the file goes into it under its own name.
        Public Sub CopyFile(ByVal Source As String, ByVal Destination As String, ByVal OverWriteFiles As Boolean)
            Dim Dest As String = Local(Destination)
            If Dest.EndsWith(IO.Path.DirectorySeparatorChar) Then Dest &= IO.Path.GetFileName(Local(Source))
            IO.File.Copy(Local(Source), Dest, OverWriteFiles)
        End Sub

        Public Sub CopyFolder(ByVal Source As String, ByVal Destination As String, ByVal OverWriteFiles As Boolean)
            Dim Dest As String = Local(Destination)
            IO.Directory.CreateDirectory(Dest)
            For Each F As String In IO.Directory.GetFiles(Local(Source))
                IO.File.Copy(F, IO.Path.Combine(Dest, IO.Path.GetFileName(F)), OverWriteFiles)
            Next
            For Each D As String In IO.Directory.GetDirectories(Local(Source))
                CopyFolder(D, IO.Path.Combine(Dest, IO.Path.GetFileName(D)), OverWriteFiles)
            Next
        End Sub

        ' Force also deletes a read-only file.
        Public Sub DeleteFile(ByVal FileSpec As String, ByVal Force As Boolean)
            Dim FilePath As String = GetFile(FileSpec).Path
            If Force Then IO.File.SetAttributes(FilePath, IO.FileAttributes.Normal)
            IO.File.Delete(FilePath)
        End Sub
    End Class

    Public Class File
        Public ReadOnly Property Path As String

        Friend Sub New(ByVal FilePath As String)
            Path = IO.Path.GetFullPath(FileSystemObject.Local(FilePath))
            If Not IO.File.Exists(Path) Then Throw New IO.FileNotFoundException("File not found", FilePath)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Path)
            End Get
        End Property

        ' There are no 8.3 names here, so the short path is the path.
        Public ReadOnly Property ShortPath As String
            Get
                Return Path
            End Get
        End Property

        Public ReadOnly Property Size As Long
            Get
                Return New IO.FileInfo(Path).Length
            End Get
        End Property

        Public ReadOnly Property ParentFolder As Folder
            Get
                Return New Folder(IO.Path.GetDirectoryName(Path))
            End Get
        End Property
    End Class

    Public Class Folder
        Public ReadOnly Property Path As String

        Friend Sub New(ByVal FolderPath As String)
            Path = IO.Path.GetFullPath(FileSystemObject.Local(FolderPath))
            If Path.Length > IO.Path.GetPathRoot(Path).Length Then Path = Path.TrimEnd(IO.Path.DirectorySeparatorChar)
            If Not IO.Directory.Exists(Path) Then Throw New IO.DirectoryNotFoundException("Path not found: " & FolderPath)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Path)
            End Get
        End Property

        ' The bytes of all the files in the folder and its subfolders.
        Public ReadOnly Property Size As Long
            Get
                Dim Total As Long = 0
                For Each F As IO.FileInfo In New IO.DirectoryInfo(Path).GetFiles("*", IO.SearchOption.AllDirectories)
                    Total += F.Length
                Next
                Return Total
            End Get
        End Property
    End Class

    Public Class Drive
        Private ReadOnly Info As IO.DriveInfo

        Friend Sub New(ByVal Info As IO.DriveInfo)
            Me.Info = Info
        End Sub

        ' Like the original, fails for a drive that is not ready.
        Public ReadOnly Property VolumeName As String
            Get
                If Not Info.IsReady Then Throw New IO.IOException("Device unavailable: " & Info.Name)
                Return Info.VolumeLabel
            End Get
        End Property

        ' The scripting codes: 0 unknown, 1 removable, 2 fixed, 3 network, 4 CD-ROM, 5 RAM disk.
        Public ReadOnly Property DriveType As Integer
            Get
                Dim Codes() As IO.DriveType = {IO.DriveType.Unknown, IO.DriveType.Removable, IO.DriveType.Fixed, IO.DriveType.Network, IO.DriveType.CDRom, IO.DriveType.Ram}
                Return Math.Max(0, Array.IndexOf(Codes, Info.DriveType))
            End Get
        End Property
    End Class

End Namespace
