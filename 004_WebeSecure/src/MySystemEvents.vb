''' <summary>
''' Both handlers set the same shared flag when the Windows session is ending or has ended, and
''' nothing here clears it again.
''' </summary>
Public Class MySystemEvents
    Public Shared IsShuttingDown As Boolean = False

    Public Shared Sub OnShuttingdown(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndingEventArgs)
        IsShuttingDown = True
    End Sub

    Public Shared Sub OnShutdown(ByVal sender As Object, ByVal e As Microsoft.Win32.SessionEndedEventArgs)
        IsShuttingDown = True
    End Sub

End Class
