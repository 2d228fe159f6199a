' Stand-in for the Windows shell object Shell32.Shell: Open would show the folder in a window;
' here it says so on the console.
Namespace Shell32

    Public Class Shell
        Public Sub Open(ByVal FolderPath As String)
            Console.WriteLine("Shell: open folder " & FolderPath)
        End Sub
    End Class

End Namespace
