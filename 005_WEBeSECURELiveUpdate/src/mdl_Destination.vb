Module mdl_Destination
    ' Where the update comes from: "NET" with the update server's address, or "LOCAL" with a folder that holds LiveUpdate\.
    Public Destination As String = "NET"
    Public DestinationPath As String = ""

    Public Sub DetectDestination()
        DestinationPath = My.Settings.LiveUpdateServer
        If System.IO.Directory.Exists(DestinationPath & "/LiveUpdate") Then
            Destination = "LOCAL"
        Else
            Destination = "NET"
        End If
    End Sub
End Module
