Imports System.Text
Imports System.Xml
Imports System.IO

''' <summary>
''' Lets the user keep two domain lists, restricted and permitted, plus a block-all flag, all read
''' from an XML file in the system folder when the form loads and written back by UpdateSettings.
''' Each row keeps the registration ID of the token that added it in a zero-width third column. Rows
''' from the current token are painted White and rows from other tokens Bisque, and the remove
''' handlers use that color to decide whether removal is allowed. Every edit enables
''' Btn_UpdateSetttings, and FormClosing uses that enabled state to offer a save. The permission
''' controls are usable only while block-all is checked.
''' </summary>
Public Class frm_IERestrict

    ' The stored block-all owner when it is another token; UpdateSettings writes it back.
    Dim BlockAllTokenID As String = ""

    Private Sub frm_IERestrict_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' The designer sets KeyPreview to True, so Escape reaches the form even when a list or
        ' text box has focus.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frm_IERestrict_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DrawFormBackGround(Me, Color.SteelBlue, Color.Black, 90)
        ' Items.Add appends rows, so this runs once per load; a second call would duplicate every
        ' row.
        LoadSettings()
    End Sub

    Private Sub LoadSettings()
        ' When the file is absent nothing is loaded, and the form opens with the designer
        ' defaults: block-all unchecked and the permission controls disabled.
        If File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx11.dll") Then
            Dim XD As XmlDocument
            Dim NL As XmlNodeList
            Dim N As XmlNode
            Dim TokenIDNode As XmlNode
            Dim LVI As ListViewItem
            XD = New XmlDocument
            ' With no resolver, the document cannot pull in external DTDs or entities while it
            ' loads.
            XD.XmlResolver = Nothing
            ' Load sits outside the Try, so a malformed file raises an exception out of the Load
            ' handler.
            XD.Load(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx11.dll")
            Try
                ' If BlockAll or its Value node is missing, N is Nothing and N.InnerText throws;
                ' the empty Catch swallows this and leaves the checkbox as it was.
                N = XD.SelectSingleNode("IE/BlockAll/Value")
                If N.InnerText.ToLower = "true" Then
                    ' Checking the box raises CheckedChanged, which enables Btn_UpdateSetttings
                    ' and calls EnablePermission(True). Nothing is edited yet, so the button is
                    ' turned off again; the token test below can turn the permission controls off.
                    chk_BlockInternet.Checked = True
                    Btn_UpdateSetttings.Enabled = False
                    TokenIDNode = XD.SelectSingleNode("IE/BlockAll/TokenID")
                    ' The stored ID is lowercased before the comparison, but CurrentTokenRegID is
                    ' used as it is.
                    If TokenIDNode.InnerText.ToLower <> Mdl_TokenInfo.CurrentTokenRegID Then
                        chk_BlockInternet.Enabled = False
                        EnablePermission(False)
                        ' When block-all belongs to another token, the checkbox and the permission
                        ' controls are locked, and this label names the owning ID.
                        lbl_InternetRestrictedBy.Text = "Restricted by E-Token of RegID " + TokenIDNode.InnerText.ToLower
                        BlockAllTokenID = TokenIDNode.InnerText
                    End If
                Else
                    chk_BlockInternet.Checked = False
                    chk_BlockInternet.Enabled = True
                End If
            Catch
            End Try
            NL = XD.SelectNodes("IE/Domains")
            For Each N In NL
                ' These loops are outside the Try, so a Domains or PDomains node without NickName,
                ' DomainName or TokenRegID throws here.
                LVI = lvw_Restrictions.Items.Add(N.SelectSingleNode("NickName").InnerText)
                LVI.SubItems.Add(N.SelectSingleNode("DomainName").InnerText)
                LVI.SubItems.Add(N.SelectSingleNode("TokenRegID").InnerText)
                If N.SelectSingleNode("TokenRegID").InnerText <> Mdl_TokenInfo.CurrentTokenRegID Then
                    ' Bisque marks a row owned by another token; its green and blue components are
                    ' below 255, so the remove handlers refuse it.
                    LVI.BackColor = Color.Bisque
                Else
                    LVI.BackColor = Color.White
                End If
            Next
            NL = XD.SelectNodes("IE/PDomains")
            For Each N In NL
                LVI = lvw_Permissions.Items.Add(N.SelectSingleNode("NickName").InnerText)
                LVI.SubItems.Add(N.SelectSingleNode("DomainName").InnerText)
                LVI.SubItems.Add(N.SelectSingleNode("TokenRegID").InnerText)
                If N.SelectSingleNode("TokenRegID").InnerText <> Mdl_TokenInfo.CurrentTokenRegID Then
                    LVI.BackColor = Color.Bisque
                Else
                    LVI.BackColor = Color.White
                End If
            Next
        End If
    End Sub

    Private Sub Btn_UpdateSetttings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_UpdateSetttings.Click
        UpdateSettings()
    End Sub

    Public Sub UpdateSettings()
        Dim XD As New XmlDocument
        Dim SB As New StringBuilder
        Dim SrlNo As Integer
        Dim LVI As ListViewItem

        ' The XML is built as text, with SecurityElement.Escape on every list cell so that
        ' characters such as < or & in a site name stay well formed.
        SB.Append("<IE>")
        SB.Append("<BlockAll>")
        SB.Append("<Value>")
        SB.Append(chk_BlockInternet.Checked.ToString.ToLower)
        SB.Append("</Value>")
        SB.Append("<TokenID>")
        ' Block-all owned by another token keeps that owner; otherwise the current token owns it.
        SB.Append(IIf(BlockAllTokenID <> "", BlockAllTokenID, Mdl_TokenInfo.CurrentTokenRegID))
        SB.Append("</TokenID>")
        SB.Append("</BlockAll>")

        ' Serial restarts at 0 for each list; LoadSettings never reads it back.
        SrlNo = 0
        For Each LVI In lvw_Restrictions.Items
            SB.Append("<Domains>")
            SB.Append("<Serial>" & SrlNo & "</Serial>")
            SB.Append("<NickName>" & System.Security.SecurityElement.Escape(LVI.SubItems(0).Text) & "</NickName>")
            SB.Append("<DomainName>" & System.Security.SecurityElement.Escape(LVI.SubItems(1).Text) & "</DomainName>")
            SB.Append("<TokenRegID>" & System.Security.SecurityElement.Escape(LVI.SubItems(2).Text) & "</TokenRegID>")
            SB.Append("</Domains>")
            SrlNo += 1
        Next

        SrlNo = 0
        For Each LVI In lvw_Permissions.Items
            SB.Append("<PDomains>")
            SB.Append("<Serial>" & SrlNo & "</Serial>")
            SB.Append("<NickName>" & System.Security.SecurityElement.Escape(LVI.SubItems(0).Text) & "</NickName>")
            SB.Append("<DomainName>" & System.Security.SecurityElement.Escape(LVI.SubItems(1).Text) & "</DomainName>")
            SB.Append("<TokenRegID>" & System.Security.SecurityElement.Escape(LVI.SubItems(2).Text) & "</TokenRegID>")
            SB.Append("</PDomains>")
            SrlNo += 1
        Next
        SB.Append("</IE>")

        ' Parsing the built string first means malformed text throws here, before the settings
        ' file is overwritten.
        XD.LoadXml(SB.ToString)

        XD.Save(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\WINSdx11.dll")

        Btn_UpdateSetttings.Enabled = False
        MsgBox("Settings Updated !", MsgBoxStyle.Information, "Restrictions Updated")

    End Sub

    Private Sub Btn_RemoveRestrictions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RemoveRestrictions.Click
        If lvw_Restrictions.SelectedItems.Count > 0 Then
            Dim LVI As ListViewItem
            LVI = lvw_Restrictions.SelectedItems(0)
            ' Only pure White rows, which come from the current token, pass this test.
            ' Color.Bisque, for example (255, 228, 196), fails it.
            If LVI.BackColor.R = 255 And LVI.BackColor.B = 255 And LVI.BackColor.G = 255 Then
                ' With YesNoCancel, only Yes removes the row; No and Cancel both leave it. The
                ' file itself changes only when UpdateSettings runs.
                If MsgBox("Are you sure to remove domain restriction for " + Chr(13) + Chr(10) + LVI.Text + " - " + LVI.SubItems(1).Text + " ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Confirm Restriction Removal !") = MsgBoxResult.Yes Then
                    lvw_Restrictions.Items.Remove(LVI)
                    Btn_UpdateSetttings.Enabled = True
                End If
            Else
                MsgBox("This restriction is created with E-Token of Registration ID " + LVI.SubItems(2).Text + " !" + Chr(13) + Chr(10) + "Please insert that E-Token to remove this Restriction !", MsgBoxStyle.Exclamation, "Authentication not found !")
            End If
        Else
        End If
    End Sub

    Private Sub Btn_AddDirect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddDirect.Click
        If txt_SiteName.Text.Trim.Length <= 0 Then
            MsgBox("Enter Site Name !", MsgBoxStyle.Exclamation, "Site Name not Given !")
            txt_SiteName.Focus()
        ElseIf txt_DomainName.Text.Trim.Length <= 0 Then
            MsgBox("Enter Domain Name !", MsgBoxStyle.Exclamation, "Domain Name not Given !")
            txt_DomainName.Focus()
        Else
            AddDomain(txt_SiteName.Text, txt_DomainName.Text)
            txt_SiteName.Text = ""
            txt_DomainName.Text = ""
            Btn_UpdateSetttings.Enabled = True
        End If
    End Sub

    Private Sub AddDomain(ByVal NickName As String, ByVal Domain As String)
        Dim LVI As ListViewItem
        ' Cells are added in column order: site name, domain, then the owning token ID, which
        ' UpdateSettings reads back by index 0, 1 and 2.
        LVI = lvw_Restrictions.Items.Add(NickName)
        LVI.SubItems.Add(Domain)
        LVI.SubItems.Add(Mdl_TokenInfo.CurrentTokenRegID)
        ' White marks the row as owned by the current token, which is what allows
        ' Btn_RemoveRestrictions_Click to remove it later.
        LVI.BackColor = Color.White
    End Sub

    Private Sub Btn_AddFromTemplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddFromTemplete.Click
        Dim LVI As ListViewItem
        ' Each checked template row is copied, owned by the current token, and then unchecked, so
        ' it can be reused for the permitted list.
        If lvw_Templete.CheckedItems.Count > 0 Then
            For Each LVI In lvw_Templete.CheckedItems
                AddDomain(LVI.Text, LVI.SubItems(1).Text)
                LVI.Checked = False
            Next
            Btn_UpdateSetttings.Enabled = True
        End If
    End Sub

    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    Private Sub lvw_Templete_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvw_Templete.SelectedIndexChanged
        ' Selecting a template row also checks it, so a single click is enough to pick it.
        ' Deselecting a row does not uncheck it.
        If lvw_Templete.SelectedItems.Count > 0 Then
            Dim LVI As ListViewItem
            LVI = lvw_Templete.SelectedItems(0)
            LVI.Checked = True
        End If
    End Sub

    Private Sub Btn_AddPermissionDirect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddPermissionDirect.Click
        If txt_SiteName.Text.Trim.Length <= 0 Then
            MsgBox("Enter Site Name !", MsgBoxStyle.Exclamation, "Site Name not Given !")
            txt_SiteName.Focus()
        ElseIf txt_DomainName.Text.Trim.Length <= 0 Then
            MsgBox("Enter Domain Name !", MsgBoxStyle.Exclamation, "Domain Name not Given !")
            txt_DomainName.Focus()
        Else
            AddPermittedDomain(txt_SiteName.Text, txt_DomainName.Text)
            txt_SiteName.Text = ""
            txt_DomainName.Text = ""
            Btn_UpdateSetttings.Enabled = True
        End If
    End Sub

    Private Sub AddPermittedDomain(ByVal NickName As String, ByVal Domain As String)
        Dim LVI As ListViewItem
        LVI = lvw_Permissions.Items.Add(NickName)
        LVI.SubItems.Add(Domain)
        LVI.SubItems.Add(Mdl_TokenInfo.CurrentTokenRegID)
        ' White marks ownership here too; Btn_RemovePermission_Click tests for it.
        LVI.BackColor = Color.White
    End Sub

    Private Sub Btn_AddPermissionFromTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AddPermissionFromTemplate.Click
        Dim LVI As ListViewItem
        If lvw_Templete.CheckedItems.Count > 0 Then
            For Each LVI In lvw_Templete.CheckedItems
                AddPermittedDomain(LVI.Text, LVI.SubItems(1).Text)
                LVI.Checked = False
            Next
            Btn_UpdateSetttings.Enabled = True
        End If
    End Sub

    Private Sub Btn_RemovePermission_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_RemovePermission.Click
        If lvw_Permissions.SelectedItems.Count > 0 Then
            Dim LVI As ListViewItem
            LVI = lvw_Permissions.SelectedItems(0)
            ' The ownership test is the same as for restrictions: only White rows from the current
            ' token may be removed.
            If LVI.BackColor.R = 255 And LVI.BackColor.B = 255 And LVI.BackColor.G = 255 Then
                If MsgBox("Are you sure to remove domain permission for " + Chr(13) + Chr(10) + LVI.Text + " - " + LVI.SubItems(1).Text + " ?", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, "Confirm Restriction Removal !") = MsgBoxResult.Yes Then
                    lvw_Permissions.Items.Remove(LVI)
                    Btn_UpdateSetttings.Enabled = True
                End If
            Else
                MsgBox("This permission is created with E-Token of Registration ID " + LVI.SubItems(2).Text + " !" + Chr(13) + Chr(10) + "Please insert that E-Token to remove this Permission !", MsgBoxStyle.Exclamation, "Authentication not found !")
            End If
        Else
        End If
    End Sub

    Private Sub frm_IERestrict_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The enabled button is the unsaved-changes signal. Answering No closes without saving,
        ' and there is no option to cancel the close.
        If Btn_UpdateSetttings.Enabled = True Then
            If MsgBox("Settings are not currently saved." + Chr(13) + Chr(10) + "Do you want to save?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Update Settings") = MsgBoxResult.Yes Then
                UpdateSettings()
            End If
        End If
    End Sub

    Private Sub chk_BlockInternet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_BlockInternet.CheckedChanged
        Btn_UpdateSetttings.Enabled = True
        ' Unchecking block-all disables the permission controls, but the permitted rows stay in
        ' the list and are still saved.
        EnablePermission(chk_BlockInternet.Checked)
    End Sub

    ''' <summary>
    ''' Called from CheckedChanged and from LoadSettings; the LoadSettings call locks these controls
    ''' when block-all belongs to another token.
    ''' </summary>
    Public Sub EnablePermission(ByVal Enable As Boolean)
        Btn_AddPermissionDirect.Enabled = Enable
        Btn_AddPermissionFromTemplate.Enabled = Enable
        lvw_Permissions.Enabled = Enable
        Btn_RemovePermission.Enabled = Enable
    End Sub
End Class
