Imports System.Xml

''' <summary>
''' Rows in lvw_Exclude carry the domain as item text and the owning token's registration ID in a
''' hidden second column. The enabled state of Btn_UpdateSetttings serves as the unsaved-changes
''' flag.
''' </summary>
Public Class frm_ExcludeDomainAutoLogin

    Private Sub Btn_AddDirect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddDirect.Click

        If txt_DomainName.Text.Trim().Length <= 0 Then
            MsgBox("Enter Domain Name !", MsgBoxStyle.Exclamation, "Domain Name not Given !")
            txt_DomainName.Focus()
            Exit Sub
        End If

        ' The trim is used only for this emptiness check, so the domain is stored as typed, with
        ' any surrounding spaces.
        AddExcludedDomain(txt_DomainName.Text)

        txt_DomainName.Text = ""
        Btn_UpdateSetttings.Enabled = True

    End Sub

    ''' <summary>
    ''' SubItems(1) holds the ID of the token in use at add time. Removal and saving both read it by
    ''' index, so this column order must be kept.
    ''' </summary>
    Private Sub AddExcludedDomain(ByVal Domain As String)
        Dim lv As ListViewItem = lvw_Exclude.Items.Add(Domain)
        lv.SubItems.Add(Mdl_TokenInfo.CurrentTokenRegID)

    End Sub

    Private Sub Btn_RemoveExclude_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RemoveExclude.Click
        If lvw_Exclude.SelectedItems.Count > 0 Then
            Dim lvi As ListViewItem = lvw_Exclude.SelectedItems(0)

            ' Only rows loaded with a different token's ID are painted Bisque, and those fail this
            ' test. Rows added this session keep the default back colour and can be removed.
            If lvi.BackColor.R = 255 And lvi.BackColor.B = 255 And lvi.BackColor.G = 255 Then
                If MsgBox("Are you sure to remove domain " & vbCrLf & lvi.Text & " ?", _
                          MsgBoxStyle.Question + _
                          MsgBoxStyle.YesNoCancel, "Confirm Restriction Removal !") = MsgBoxResult.Yes Then

                    lvw_Exclude.Items.Remove(lvi)
                    ' Only a removal enables the button; No or Cancel leave the list unchanged.
                    Btn_UpdateSetttings.Enabled = True
                End If

            Else
                MsgBox("This excluded domain is created with E-Token of Registration ID " & _
                        lvi.SubItems(1).Text & " !" & vbCrLf & _
                        "Please insert that E-Token to remove this domain !", MsgBoxStyle.Exclamation, _
                        "Authentication not found !")
            End If
        Else
            MsgBox("Please Select a Domain Name.", MsgBoxStyle.Information, "Remove Domain !")
        End If
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub Btn_UpdateSetttings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_UpdateSetttings.Click
        UpdateSettings()
    End Sub

    ''' <summary>
    ''' The whole file is rewritten from the list each time. Serial is the zero-based row index. The
    ''' XML is built as text, with SecurityElement.Escape on each cell, so a domain containing &amp;
    ''' or &lt; is stored as it was typed.
    ''' </summary>
    Public Sub UpdateSettings()
        Dim xmlDoc As New XmlDocument

        Dim xmlContent As New Text.StringBuilder

        xmlContent.Append("<IE>")

        Dim ctr As Integer = 0
        For Each lvi As ListViewItem In lvw_Exclude.Items
            xmlContent.Append("<Domains>")
            xmlContent.Append("<Serial>" & ctr & "</Serial>")
            xmlContent.Append("<DomainName>" & System.Security.SecurityElement.Escape(lvi.Text) & "</DomainName>")
            xmlContent.Append("<TokenRegID>" & System.Security.SecurityElement.Escape(lvi.SubItems(1).Text) & "</TokenRegID>")

            xmlContent.Append("</Domains>")

            ctr += 1
        Next

        xmlContent.Append("</IE>")

        xmlDoc.LoadXml(xmlContent.ToString)

        xmlDoc.Save(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSax12.dll")

        ' This clears the unsaved flag that FormClosing checks.
        Btn_UpdateSetttings.Enabled = False
        MsgBox("Settings Updated !", MsgBoxStyle.Information, "Excluded List Updated")
    End Sub

    Private Sub frm_ExcludeDomainAutoLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mdl_Global.DrawFormBackGround(Me, Color.SteelBlue, Color.Black, 90)
        ' LoadSettings appends to lvw_Exclude without clearing it, so it relies on running once
        ' against the empty designer list.
        LoadSettings()
    End Sub

    Private Sub LoadSettings()

        If IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSax12.dll") Then

            Dim xmlDoc As New XmlDocument
            xmlDoc.Load(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSax12.dll")

            ' Serial is never read back, and rows load in document order.
            Dim Domains As XmlNodeList = xmlDoc.SelectNodes("IE/Domains")
            Dim domain As XmlNode

            Dim lvi As ListViewItem
            For Each domain In Domains
                lvi = lvw_Exclude.Items.Add(domain.SelectSingleNode("DomainName").InnerText)
                lvi.SubItems.Add(domain.SelectSingleNode("TokenRegID").InnerText)

                ' The ID comparison is exact and case-sensitive. Any mismatch locks the row
                ' against removal until that token is current.
                If domain.SelectSingleNode("TokenRegID").InnerText <> Mdl_TokenInfo.CurrentTokenRegID Then
                    lvi.BackColor = Color.Bisque
                End If
            Next

        Else 'File does not exist then create

            ' Writing an empty IE root means the next load finds a parseable file with zero
            ' Domains nodes.
            Dim xmlDoc As New XmlDocument
            Dim xmlContent As New Text.StringBuilder

            xmlContent.Append("<IE>")

            xmlContent.Append("</IE>")

            xmlDoc.LoadXml(xmlContent.ToString)

            xmlDoc.Save(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSax12.dll")
        End If

    End Sub

    Private Sub frm_ExcludeDomainAutoLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A Yes answer saves before the form closes, and No discards the changes. Neither answer
        ' cancels the close.
        If Btn_UpdateSetttings.Enabled Then
            If MsgBox("Settings are not currently saved." & vbCrLf & "Do you want to save?", _
                      MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Update Settings") = MsgBoxResult.Yes Then
                UpdateSettings()

            End If
        End If
    End Sub

    Private Sub frm_ExcludeDomainAutoLogin_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

End Class
