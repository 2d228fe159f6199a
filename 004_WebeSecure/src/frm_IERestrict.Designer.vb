<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_IERestrict
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"GMail", "www.gmail.com"}, -1)
        Dim ListViewItem19 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Google", "www.google.com"}, -1)
        Dim ListViewItem20 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Google India", "www.google.co.in"}, -1)
        Dim ListViewItem21 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Google Maps", "maps.google.com"}, -1)
        Dim ListViewItem22 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Hotmail", "www.hotmail.com"}, -1)
        Dim ListViewItem23 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Income Tax India E-Filing", "www.incometaxindiaefiling.gov.in"}, -1)
        Dim ListViewItem24 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Indian Railways", "www.indianrail.gov.in"}, -1)
        Dim ListViewItem25 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Indiatimes", "in.indiatimes.com"}, -1)
        Dim ListViewItem26 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"MCA", "www.mca.gov.in"}, -1)
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Orkut", "www.orkut.com"}, -1)
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Rediff Mail", "www.rediff.com"}, -1)
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Sify Mail", "www.sify.com"}, -1)
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Wikimapia", "www.wikimapia.org"}, -1)
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Yahoo", "www.yahoo.com"}, -1)
        Dim ListViewItem14 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Yahoo Login", "login.yahoo.com"}, -1)
        Dim ListViewItem15 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Yahoo Mail !", "mail.yahoo.com"}, -1)
        Dim ListViewItem16 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Yahoo Maps", "maps.yahoo.com"}, -1)
        Me.lvw_Restrictions = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.Label1 = New System.Windows.Forms.Label
        Me.lvw_Templete = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txt_DomainName = New System.Windows.Forms.TextBox
        Me.Btn_RemoveRestrictions = New System.Windows.Forms.Button
        Me.Btn_AddFromTemplete = New System.Windows.Forms.Button
        Me.Btn_AddDirect = New System.Windows.Forms.Button
        Me.Btn_UpdateSetttings = New System.Windows.Forms.Button
        Me.Btn_Close = New System.Windows.Forms.Button
        Me.txt_SiteName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chk_BlockInternet = New System.Windows.Forms.CheckBox
        Me.lbl_InternetRestrictedBy = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Btn_AddPermissionDirect = New System.Windows.Forms.Button
        Me.Btn_AddPermissionFromTemplate = New System.Windows.Forms.Button
        Me.Btn_RemovePermission = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.lvw_Permissions = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'lvw_Restrictions
        '
        Me.lvw_Restrictions.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.lvw_Restrictions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvw_Restrictions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvw_Restrictions.FullRowSelect = True
        Me.lvw_Restrictions.Location = New System.Drawing.Point(426, 124)
        Me.lvw_Restrictions.MultiSelect = False
        Me.lvw_Restrictions.Name = "lvw_Restrictions"
        Me.lvw_Restrictions.Size = New System.Drawing.Size(354, 144)
        Me.lvw_Restrictions.TabIndex = 8
        Me.lvw_Restrictions.UseCompatibleStateImageBehavior = False
        Me.lvw_Restrictions.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Site Name"
        Me.ColumnHeader1.Width = 170
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Domain"
        Me.ColumnHeader4.Width = 150
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "TokenRegID"
        Me.ColumnHeader5.Width = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(423, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Restricted Domains"
        '
        'lvw_Templete
        '
        Me.lvw_Templete.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvw_Templete.CheckBoxes = True
        Me.lvw_Templete.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3})
        Me.lvw_Templete.FullRowSelect = True
        ListViewItem1.StateImageIndex = 0
        ListViewItem19.StateImageIndex = 0
        ListViewItem20.StateImageIndex = 0
        ListViewItem21.StateImageIndex = 0
        ListViewItem22.StateImageIndex = 0
        ListViewItem23.StateImageIndex = 0
        ListViewItem24.StateImageIndex = 0
        ListViewItem25.StateImageIndex = 0
        ListViewItem26.StateImageIndex = 0
        ListViewItem9.StateImageIndex = 0
        ListViewItem10.StateImageIndex = 0
        ListViewItem11.StateImageIndex = 0
        ListViewItem12.StateImageIndex = 0
        ListViewItem13.StateImageIndex = 0
        ListViewItem14.StateImageIndex = 0
        ListViewItem15.StateImageIndex = 0
        ListViewItem16.StateImageIndex = 0
        Me.lvw_Templete.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem19, ListViewItem20, ListViewItem21, ListViewItem22, ListViewItem23, ListViewItem24, ListViewItem25, ListViewItem26, ListViewItem9, ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13, ListViewItem14, ListViewItem15, ListViewItem16})
        Me.lvw_Templete.Location = New System.Drawing.Point(7, 124)
        Me.lvw_Templete.MultiSelect = False
        Me.lvw_Templete.Name = "lvw_Templete"
        Me.lvw_Templete.Size = New System.Drawing.Size(328, 356)
        Me.lvw_Templete.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lvw_Templete.TabIndex = 5
        Me.lvw_Templete.UseCompatibleStateImageBehavior = False
        Me.lvw_Templete.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Site Name"
        Me.ColumnHeader2.Width = 150
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Domain"
        Me.ColumnHeader3.Width = 150
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(7, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Select from Domain Templete"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(310, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Domain Name"
        '
        'txt_DomainName
        '
        Me.txt_DomainName.BackColor = System.Drawing.Color.OldLace
        Me.txt_DomainName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DomainName.ForeColor = System.Drawing.Color.Black
        Me.txt_DomainName.Location = New System.Drawing.Point(408, 11)
        Me.txt_DomainName.Name = "txt_DomainName"
        Me.txt_DomainName.Size = New System.Drawing.Size(224, 20)
        Me.txt_DomainName.TabIndex = 1
        '
        'Btn_RemoveRestrictions
        '
        Me.Btn_RemoveRestrictions.BackColor = System.Drawing.Color.White
        Me.Btn_RemoveRestrictions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_RemoveRestrictions.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Btn_RemoveRestrictions.Location = New System.Drawing.Point(636, 267)
        Me.Btn_RemoveRestrictions.Name = "Btn_RemoveRestrictions"
        Me.Btn_RemoveRestrictions.Size = New System.Drawing.Size(144, 23)
        Me.Btn_RemoveRestrictions.TabIndex = 9
        Me.Btn_RemoveRestrictions.Text = "&Remove Restriction"
        Me.Btn_RemoveRestrictions.UseVisualStyleBackColor = False
        '
        'Btn_AddFromTemplete
        '
        Me.Btn_AddFromTemplete.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Btn_AddFromTemplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AddFromTemplete.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_AddFromTemplete.Location = New System.Drawing.Point(347, 186)
        Me.Btn_AddFromTemplete.Name = "Btn_AddFromTemplete"
        Me.Btn_AddFromTemplete.Size = New System.Drawing.Size(76, 23)
        Me.Btn_AddFromTemplete.TabIndex = 6
        Me.Btn_AddFromTemplete.Text = "R&estrict"
        Me.Btn_AddFromTemplete.UseVisualStyleBackColor = False
        '
        'Btn_AddDirect
        '
        Me.Btn_AddDirect.BackColor = System.Drawing.Color.OldLace
        Me.Btn_AddDirect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AddDirect.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Btn_AddDirect.ForeColor = System.Drawing.Color.Black
        Me.Btn_AddDirect.Location = New System.Drawing.Point(638, 9)
        Me.Btn_AddDirect.Name = "Btn_AddDirect"
        Me.Btn_AddDirect.Size = New System.Drawing.Size(142, 23)
        Me.Btn_AddDirect.TabIndex = 2
        Me.Btn_AddDirect.Text = "Restrict this &Domain"
        Me.Btn_AddDirect.UseVisualStyleBackColor = False
        '
        'Btn_UpdateSetttings
        '
        Me.Btn_UpdateSetttings.BackColor = System.Drawing.Color.White
        Me.Btn_UpdateSetttings.Enabled = False
        Me.Btn_UpdateSetttings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UpdateSetttings.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_UpdateSetttings.Location = New System.Drawing.Point(426, 486)
        Me.Btn_UpdateSetttings.Name = "Btn_UpdateSetttings"
        Me.Btn_UpdateSetttings.Size = New System.Drawing.Size(108, 23)
        Me.Btn_UpdateSetttings.TabIndex = 12
        Me.Btn_UpdateSetttings.Text = "&Update Settings"
        Me.Btn_UpdateSetttings.UseVisualStyleBackColor = False
        '
        'Btn_Close
        '
        Me.Btn_Close.BackColor = System.Drawing.Color.White
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_Close.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Close.Location = New System.Drawing.Point(701, 486)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(79, 23)
        Me.Btn_Close.TabIndex = 13
        Me.Btn_Close.Text = "&Close"
        Me.Btn_Close.UseVisualStyleBackColor = False
        '
        'txt_SiteName
        '
        Me.txt_SiteName.BackColor = System.Drawing.Color.OldLace
        Me.txt_SiteName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_SiteName.ForeColor = System.Drawing.Color.Black
        Me.txt_SiteName.Location = New System.Drawing.Point(86, 11)
        Me.txt_SiteName.Name = "txt_SiteName"
        Me.txt_SiteName.Size = New System.Drawing.Size(208, 20)
        Me.txt_SiteName.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(7, 14)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Site Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(83, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(196, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Example :   Nice Wallpapers !"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(408, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(217, 13)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "Example :  www.Wallpapers.com"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(-10, 92)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(900, 1)
        Me.Panel1.TabIndex = 16
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.ForeColor = System.Drawing.Color.Black
        Me.Panel2.Location = New System.Drawing.Point(-54, 65)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(900, 1)
        Me.Panel2.TabIndex = 17
        '
        'chk_BlockInternet
        '
        Me.chk_BlockInternet.AutoSize = True
        Me.chk_BlockInternet.BackColor = System.Drawing.Color.Transparent
        Me.chk_BlockInternet.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk_BlockInternet.ForeColor = System.Drawing.Color.White
        Me.chk_BlockInternet.Location = New System.Drawing.Point(13, 70)
        Me.chk_BlockInternet.Name = "chk_BlockInternet"
        Me.chk_BlockInternet.Size = New System.Drawing.Size(15, 14)
        Me.chk_BlockInternet.TabIndex = 4
        Me.chk_BlockInternet.UseVisualStyleBackColor = False
        '
        'lbl_InternetRestrictedBy
        '
        Me.lbl_InternetRestrictedBy.AutoSize = True
        Me.lbl_InternetRestrictedBy.BackColor = System.Drawing.Color.Transparent
        Me.lbl_InternetRestrictedBy.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_InternetRestrictedBy.ForeColor = System.Drawing.Color.White
        Me.lbl_InternetRestrictedBy.Location = New System.Drawing.Point(423, 73)
        Me.lbl_InternetRestrictedBy.Name = "lbl_InternetRestrictedBy"
        Me.lbl_InternetRestrictedBy.Size = New System.Drawing.Size(0, 13)
        Me.lbl_InternetRestrictedBy.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(34, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(293, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Restrict Internet browsing completely !"
        '
        'Btn_AddPermissionDirect
        '
        Me.Btn_AddPermissionDirect.BackColor = System.Drawing.Color.OldLace
        Me.Btn_AddPermissionDirect.Enabled = False
        Me.Btn_AddPermissionDirect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AddPermissionDirect.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Btn_AddPermissionDirect.ForeColor = System.Drawing.Color.Black
        Me.Btn_AddPermissionDirect.Location = New System.Drawing.Point(638, 34)
        Me.Btn_AddPermissionDirect.Name = "Btn_AddPermissionDirect"
        Me.Btn_AddPermissionDirect.Size = New System.Drawing.Size(142, 23)
        Me.Btn_AddPermissionDirect.TabIndex = 3
        Me.Btn_AddPermissionDirect.Text = "&Permit this Domain"
        Me.Btn_AddPermissionDirect.UseVisualStyleBackColor = False
        '
        'Btn_AddPermissionFromTemplate
        '
        Me.Btn_AddPermissionFromTemplate.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.Btn_AddPermissionFromTemplate.Enabled = False
        Me.Btn_AddPermissionFromTemplate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_AddPermissionFromTemplate.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_AddPermissionFromTemplate.Location = New System.Drawing.Point(347, 377)
        Me.Btn_AddPermissionFromTemplate.Name = "Btn_AddPermissionFromTemplate"
        Me.Btn_AddPermissionFromTemplate.Size = New System.Drawing.Size(76, 23)
        Me.Btn_AddPermissionFromTemplate.TabIndex = 7
        Me.Btn_AddPermissionFromTemplate.Text = "Pe&rmit"
        Me.Btn_AddPermissionFromTemplate.UseVisualStyleBackColor = False
        '
        'Btn_RemovePermission
        '
        Me.Btn_RemovePermission.BackColor = System.Drawing.Color.White
        Me.Btn_RemovePermission.Enabled = False
        Me.Btn_RemovePermission.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_RemovePermission.Font = New System.Drawing.Font("Verdana", 7.0!)
        Me.Btn_RemovePermission.Location = New System.Drawing.Point(636, 456)
        Me.Btn_RemovePermission.Name = "Btn_RemovePermission"
        Me.Btn_RemovePermission.Size = New System.Drawing.Size(144, 23)
        Me.Btn_RemovePermission.TabIndex = 11
        Me.Btn_RemovePermission.Text = "Remove Per&mission"
        Me.Btn_RemovePermission.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(423, 285)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(131, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Permitted Domains"
        '
        'lvw_Permissions
        '
        Me.lvw_Permissions.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.lvw_Permissions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvw_Permissions.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.lvw_Permissions.Enabled = False
        Me.lvw_Permissions.FullRowSelect = True
        Me.lvw_Permissions.Location = New System.Drawing.Point(426, 301)
        Me.lvw_Permissions.MultiSelect = False
        Me.lvw_Permissions.Name = "lvw_Permissions"
        Me.lvw_Permissions.Size = New System.Drawing.Size(354, 156)
        Me.lvw_Permissions.TabIndex = 10
        Me.lvw_Permissions.UseCompatibleStateImageBehavior = False
        Me.lvw_Permissions.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Site Name"
        Me.ColumnHeader6.Width = 170
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Domain"
        Me.ColumnHeader7.Width = 150
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "TokenRegID"
        Me.ColumnHeader8.Width = 0
        '
        'frm_IERestrict
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(792, 566)
        Me.Controls.Add(Me.Btn_AddPermissionFromTemplate)
        Me.Controls.Add(Me.Btn_RemovePermission)
        Me.Controls.Add(Me.lvw_Permissions)
        Me.Controls.Add(Me.Btn_AddPermissionDirect)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lbl_InternetRestrictedBy)
        Me.Controls.Add(Me.chk_BlockInternet)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txt_SiteName)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Btn_Close)
        Me.Controls.Add(Me.Btn_UpdateSetttings)
        Me.Controls.Add(Me.Btn_AddDirect)
        Me.Controls.Add(Me.Btn_AddFromTemplete)
        Me.Controls.Add(Me.Btn_RemoveRestrictions)
        Me.Controls.Add(Me.txt_DomainName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lvw_Templete)
        Me.Controls.Add(Me.lvw_Restrictions)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "frm_IERestrict"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Domain Restrictions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvw_Restrictions As System.Windows.Forms.ListView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvw_Templete As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_DomainName As System.Windows.Forms.TextBox
    Friend WithEvents Btn_RemoveRestrictions As System.Windows.Forms.Button
    Friend WithEvents Btn_AddFromTemplete As System.Windows.Forms.Button
    Friend WithEvents Btn_AddDirect As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Btn_UpdateSetttings As System.Windows.Forms.Button
    Friend WithEvents Btn_Close As System.Windows.Forms.Button
    Friend WithEvents txt_SiteName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chk_BlockInternet As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_InternetRestrictedBy As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Btn_AddPermissionDirect As System.Windows.Forms.Button
    Friend WithEvents Btn_AddPermissionFromTemplate As System.Windows.Forms.Button
    Friend WithEvents Btn_RemovePermission As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lvw_Permissions As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
End Class
