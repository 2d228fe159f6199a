' Stand-in for WindowsController, which ends the Windows session: here the log off is reported on
' the console and the program goes on.
Public Enum RestartOptions
    LogOff
End Enum

Public Class WindowsController
    Public Shared Sub ExitWindows(ByVal Method As RestartOptions, ByVal Force As Boolean)
        Console.WriteLine("Windows: " & Method.ToString() & If(Force, " (forced)", "") & " of the current session")
    End Sub
End Class
