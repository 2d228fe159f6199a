Imports System.Xml
Public Class Frm_DeletedPath

    ''' <summary>
    ''' Rebuilds the list from scratch, so Refresh shows no duplicates. A missing config file leaves
    ''' the list empty, and any error is swallowed, keeping whatever rows were added before it.
    ''' </summary>
    Private Sub LoadData()
        Me.LVW_PathList.Items.Clear()
        Try
            If System.IO.File.Exists(Application.StartupPath & "\Config\Config.xml") = True Then
                Dim XD As New XmlDocument
                XD.Load(Application.StartupPath & "\Config\Config.xml")
                ' Matches every Path under each Schedule of a root Schedules element. For example,
                ' paths C:\A (present) and C:\B (missing) list only C:\B.
                Dim Nodes As XmlNodeList = XD.SelectNodes("Schedules/Schedule/Path")
                Dim i As Integer = 0
                For i = 0 To Nodes.Count - 1
                    ' A path is listed only when neither a folder nor a file stands there; an
                    ' empty path is listed too.
                    If System.IO.Directory.Exists(Nodes.Item(i).InnerText) = False AndAlso System.IO.File.Exists(Nodes.Item(i).InnerText) = False Then
                        Me.LVW_PathList.Items.Add(Nodes.Item(i).InnerText)
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click
        Close()
    End Sub

    Private Sub Frm_DeletedPath_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawFormBackGround(Me, Color.SteelBlue, Color.Gray, 0)
        LoadData()
    End Sub

    ''' <summary>
    ''' Re-reads the config, so edits made since opening are reflected.
    ''' </summary>
    Private Sub Btn_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Refresh.Click
        LoadData()
    End Sub

    Private Sub Frm_DeletedPath_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub
End Class
