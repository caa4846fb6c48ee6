Partial Class frmElraVikEmail
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmElraVikEmail))
        Me.ssStatus = New System.Windows.Forms.StatusStrip()
        Me.sslblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.imglistTMLogo = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdSettings = New System.Windows.Forms.Button()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.cmdSendEmail = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkAgent = New System.Windows.Forms.CheckBox()
        Me.chkClient = New System.Windows.Forms.CheckBox()
        Me.txtFileDescription = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cboDocumentCategory = New System.Windows.Forms.ComboBox()
        Me.SettingsPanel = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblSavePassword = New System.Windows.Forms.Label()
        Me.chkPassword = New System.Windows.Forms.CheckBox()
        Me.txtCategorize = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.txtURL = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.MergePanel = New System.Windows.Forms.Panel()
        Me.cmdMergeEmail = New System.Windows.Forms.Button()
        Me.cboMergeTemplate = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.RecMiddlePanel = New System.Windows.Forms.Panel()
        Me.MiddlePanel = New System.Windows.Forms.TabControl()
        Me.tab1recordsearch = New System.Windows.Forms.TabPage()
        Me.lblotherparty = New System.Windows.Forms.Label()
        Me.lbxCountry = New System.Windows.Forms.ListBox()
        Me.radBoth = New System.Windows.Forms.RadioButton()
        Me.radInactive = New System.Windows.Forms.RadioButton()
        Me.radActive = New System.Windows.Forms.RadioButton()
        Me.lblAgent = New System.Windows.Forms.Label()
        Me.txtAgent = New System.Windows.Forms.TextBox()
        Me.txtClient = New System.Windows.Forms.TextBox()
        Me.lblRecordReference = New System.Windows.Forms.Label()
        Me.txtRecordReference = New System.Windows.Forms.TextBox()
        Me.cmdClear = New System.Windows.Forms.Button()
        Me.chkImages = New System.Windows.Forms.CheckBox()
        Me.cmdsearchrecords = New System.Windows.Forms.Button()
        Me.lblintclass = New System.Windows.Forms.Label()
        Me.txtintclass = New System.Windows.Forms.TextBox()
        Me.lblregistrationno = New System.Windows.Forms.Label()
        Me.txtregistrationno = New System.Windows.Forms.TextBox()
        Me.lblapplicationno = New System.Windows.Forms.Label()
        Me.txtapplicationno = New System.Windows.Forms.TextBox()
        Me.lblstatus = New System.Windows.Forms.Label()
        Me.cbostatus = New System.Windows.Forms.ComboBox()
        Me.lbltrademark = New System.Windows.Forms.Label()
        Me.txttrademark = New System.Windows.Forms.TextBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.txtotherparty = New System.Windows.Forms.TextBox()
        Me.lblowner = New System.Windows.Forms.Label()
        Me.txtowner = New System.Windows.Forms.TextBox()
        Me.lblfileref = New System.Windows.Forms.Label()
        Me.lblModule = New System.Windows.Forms.Label()
        Me.txtFileRef = New System.Windows.Forms.TextBox()
        Me.cboModule = New System.Windows.Forms.ComboBox()
        Me.lblClient = New System.Windows.Forms.Label()
        Me.tab2Searchresult = New System.Windows.Forms.TabPage()
        Me.Listviewresults = New System.Windows.Forms.ListView()
        Me.tmrUpdateStatus = New System.Windows.Forms.Timer(Me.components)
        Me.imglistBlank = New System.Windows.Forms.ImageList(Me.components)
        Me.ssStatus.SuspendLayout()
        Me.SettingsPanel.SuspendLayout()
        Me.TopPanel.SuspendLayout()
        Me.MergePanel.SuspendLayout()
        Me.MiddlePanel.SuspendLayout()
        Me.tab1recordsearch.SuspendLayout()
        Me.tab2Searchresult.SuspendLayout()
        Me.SuspendLayout()
        '
        'ssStatus
        '
        Me.ssStatus.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ssStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sslblStatus})
        Me.ssStatus.Location = New System.Drawing.Point(0, 632)
        Me.ssStatus.Name = "ssStatus"
        Me.ssStatus.Padding = New System.Windows.Forms.Padding(2, 0, 19, 0)
        Me.ssStatus.Size = New System.Drawing.Size(1207, 22)
        Me.ssStatus.TabIndex = 99
        '
        'sslblStatus
        '
        Me.sslblStatus.Name = "sslblStatus"
        Me.sslblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'imglistTMLogo
        '
        Me.imglistTMLogo.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglistTMLogo.ImageSize = New System.Drawing.Size(1, 48)
        Me.imglistTMLogo.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdSettings
        '
        Me.cmdSettings.Location = New System.Drawing.Point(680, 135)
        Me.cmdSettings.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(194, 28)
        Me.cmdSettings.TabIndex = 7
        Me.cmdSettings.Text = "Change Settings"
        Me.cmdSettings.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Location = New System.Drawing.Point(16, 135)
        Me.cmdSearch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(194, 28)
        Me.cmdSearch.TabIndex = 5
        Me.cmdSearch.Text = "Search ElraVik Records"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'cmdSendEmail
        '
        Me.cmdSendEmail.Location = New System.Drawing.Point(254, 135)
        Me.cmdSendEmail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdSendEmail.Name = "cmdSendEmail"
        Me.cmdSendEmail.Size = New System.Drawing.Size(194, 28)
        Me.cmdSendEmail.TabIndex = 6
        Me.cmdSendEmail.Text = "Send Email to ElraVik"
        Me.cmdSendEmail.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(464, 18)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(133, 17)
        Me.Label6.TabIndex = 81
        Me.Label6.Text = "Document Category"
        '
        'chkAgent
        '
        Me.chkAgent.AutoSize = True
        Me.chkAgent.Location = New System.Drawing.Point(158, 85)
        Me.chkAgent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkAgent.Name = "chkAgent"
        Me.chkAgent.Size = New System.Drawing.Size(133, 21)
        Me.chkAgent.TabIndex = 4
        Me.chkAgent.Text = "Publish to Agent"
        Me.chkAgent.UseVisualStyleBackColor = True
        '
        'chkClient
        '
        Me.chkClient.AutoSize = True
        Me.chkClient.Location = New System.Drawing.Point(16, 85)
        Me.chkClient.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkClient.Name = "chkClient"
        Me.chkClient.Size = New System.Drawing.Size(131, 21)
        Me.chkClient.TabIndex = 3
        Me.chkClient.Text = "Publish to Client"
        Me.chkClient.UseVisualStyleBackColor = True
        '
        'txtFileDescription
        '
        Me.txtFileDescription.Location = New System.Drawing.Point(16, 39)
        Me.txtFileDescription.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFileDescription.Name = "txtFileDescription"
        Me.txtFileDescription.Size = New System.Drawing.Size(431, 22)
        Me.txtFileDescription.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(16, 18)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(130, 17)
        Me.Label8.TabIndex = 85
        Me.Label8.Text = "Description/Subject"
        '
        'cboDocumentCategory
        '
        Me.cboDocumentCategory.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboDocumentCategory.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboDocumentCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDocumentCategory.FormattingEnabled = True
        Me.cboDocumentCategory.Location = New System.Drawing.Point(468, 38)
        Me.cboDocumentCategory.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboDocumentCategory.Name = "cboDocumentCategory"
        Me.cboDocumentCategory.Size = New System.Drawing.Size(404, 24)
        Me.cboDocumentCategory.TabIndex = 2
        '
        'SettingsPanel
        '
        Me.SettingsPanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingsPanel.Controls.Add(Me.Label7)
        Me.SettingsPanel.Controls.Add(Me.lblSavePassword)
        Me.SettingsPanel.Controls.Add(Me.chkPassword)
        Me.SettingsPanel.Controls.Add(Me.txtCategorize)
        Me.SettingsPanel.Controls.Add(Me.cmdCancel)
        Me.SettingsPanel.Controls.Add(Me.cmdSave)
        Me.SettingsPanel.Controls.Add(Me.txtPassword)
        Me.SettingsPanel.Controls.Add(Me.txtUserName)
        Me.SettingsPanel.Controls.Add(Me.txtURL)
        Me.SettingsPanel.Controls.Add(Me.Label3)
        Me.SettingsPanel.Controls.Add(Me.Label2)
        Me.SettingsPanel.Controls.Add(Me.Label1)
        Me.SettingsPanel.Location = New System.Drawing.Point(899, -2)
        Me.SettingsPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SettingsPanel.Name = "SettingsPanel"
        Me.SettingsPanel.Size = New System.Drawing.Size(300, 226)
        Me.SettingsPanel.TabIndex = 90
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(4, 135)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(242, 34)
        Me.Label7.TabIndex = 97
        Me.Label7.Text = "Enter name of outlook category to apply to sent messages (optional)"
        '
        'lblSavePassword
        '
        Me.lblSavePassword.AutoSize = True
        Me.lblSavePassword.Location = New System.Drawing.Point(174, 89)
        Me.lblSavePassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSavePassword.Name = "lblSavePassword"
        Me.lblSavePassword.Size = New System.Drawing.Size(40, 17)
        Me.lblSavePassword.TabIndex = 101
        Me.lblSavePassword.Text = "Save"
        '
        'chkPassword
        '
        Me.chkPassword.AutoSize = True
        Me.chkPassword.Location = New System.Drawing.Point(178, 111)
        Me.chkPassword.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkPassword.Name = "chkPassword"
        Me.chkPassword.Size = New System.Drawing.Size(18, 17)
        Me.chkPassword.TabIndex = 100
        Me.chkPassword.UseVisualStyleBackColor = True
        '
        'txtCategorize
        '
        Me.txtCategorize.Location = New System.Drawing.Point(4, 172)
        Me.txtCategorize.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtCategorize.Name = "txtCategorize"
        Me.txtCategorize.Size = New System.Drawing.Size(192, 22)
        Me.txtCategorize.TabIndex = 98
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(178, 198)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(123, 28)
        Me.cmdCancel.TabIndex = 96
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(0, 198)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(123, 28)
        Me.cmdSave.TabIndex = 95
        Me.cmdSave.Text = "Save Settings"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(8, 107)
        Me.txtPassword.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(148, 22)
        Me.txtPassword.TabIndex = 91
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(8, 64)
        Me.txtUserName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(274, 22)
        Me.txtUserName.TabIndex = 90
        '
        'txtURL
        '
        Me.txtURL.Location = New System.Drawing.Point(8, 21)
        Me.txtURL.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtURL.Name = "txtURL"
        Me.txtURL.Size = New System.Drawing.Size(274, 22)
        Me.txtURL.TabIndex = 89
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 89)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 17)
        Me.Label3.TabIndex = 94
        Me.Label3.Text = "Password"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(4, 46)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 17)
        Me.Label2.TabIndex = 93
        Me.Label2.Text = "User Name"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 17)
        Me.Label1.TabIndex = 92
        Me.Label1.Text = "System Location"
        '
        'TopPanel
        '
        Me.TopPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TopPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TopPanel.Controls.Add(Me.MergePanel)
        Me.TopPanel.Controls.Add(Me.SettingsPanel)
        Me.TopPanel.Controls.Add(Me.cboDocumentCategory)
        Me.TopPanel.Controls.Add(Me.Label8)
        Me.TopPanel.Controls.Add(Me.txtFileDescription)
        Me.TopPanel.Controls.Add(Me.chkClient)
        Me.TopPanel.Controls.Add(Me.chkAgent)
        Me.TopPanel.Controls.Add(Me.Label6)
        Me.TopPanel.Controls.Add(Me.cmdSendEmail)
        Me.TopPanel.Controls.Add(Me.cmdSearch)
        Me.TopPanel.Controls.Add(Me.cmdSettings)
        Me.TopPanel.Controls.Add(Me.RecMiddlePanel)
        Me.TopPanel.Location = New System.Drawing.Point(0, 3)
        Me.TopPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(1198, 250)
        Me.TopPanel.TabIndex = 98
        '
        'MergePanel
        '
        Me.MergePanel.Controls.Add(Me.cmdMergeEmail)
        Me.MergePanel.Controls.Add(Me.cboMergeTemplate)
        Me.MergePanel.Controls.Add(Me.Label19)
        Me.MergePanel.Location = New System.Drawing.Point(5, 2)
        Me.MergePanel.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.MergePanel.Name = "MergePanel"
        Me.MergePanel.Size = New System.Drawing.Size(891, 106)
        Me.MergePanel.TabIndex = 92
        '
        'cmdMergeEmail
        '
        Me.cmdMergeEmail.Location = New System.Drawing.Point(675, 34)
        Me.cmdMergeEmail.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdMergeEmail.Name = "cmdMergeEmail"
        Me.cmdMergeEmail.Size = New System.Drawing.Size(194, 28)
        Me.cmdMergeEmail.TabIndex = 91
        Me.cmdMergeEmail.Text = "Merge"
        Me.cmdMergeEmail.UseVisualStyleBackColor = True
        '
        'cboMergeTemplate
        '
        Me.cboMergeTemplate.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboMergeTemplate.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboMergeTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMergeTemplate.DropDownWidth = 338
        Me.cboMergeTemplate.FormattingEnabled = True
        Me.cboMergeTemplate.Location = New System.Drawing.Point(18, 38)
        Me.cboMergeTemplate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboMergeTemplate.Name = "cboMergeTemplate"
        Me.cboMergeTemplate.Size = New System.Drawing.Size(624, 24)
        Me.cboMergeTemplate.TabIndex = 87
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 16)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(67, 17)
        Me.Label19.TabIndex = 88
        Me.Label19.Text = "Template"
        '
        'RecMiddlePanel
        '
        Me.RecMiddlePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RecMiddlePanel.Location = New System.Drawing.Point(5, 114)
        Me.RecMiddlePanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RecMiddlePanel.Name = "RecMiddlePanel"
        Me.RecMiddlePanel.Size = New System.Drawing.Size(219, 73)
        Me.RecMiddlePanel.TabIndex = 91
        '
        'MiddlePanel
        '
        Me.MiddlePanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MiddlePanel.Controls.Add(Me.tab1recordsearch)
        Me.MiddlePanel.Controls.Add(Me.tab2Searchresult)
        Me.MiddlePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MiddlePanel.Location = New System.Drawing.Point(0, 252)
        Me.MiddlePanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MiddlePanel.Name = "MiddlePanel"
        Me.MiddlePanel.SelectedIndex = 0
        Me.MiddlePanel.Size = New System.Drawing.Size(1204, 370)
        Me.MiddlePanel.TabIndex = 100
        Me.MiddlePanel.Visible = False
        '
        'tab1recordsearch
        '
        Me.tab1recordsearch.Controls.Add(Me.lblotherparty)
        Me.tab1recordsearch.Controls.Add(Me.lbxCountry)
        Me.tab1recordsearch.Controls.Add(Me.radBoth)
        Me.tab1recordsearch.Controls.Add(Me.radInactive)
        Me.tab1recordsearch.Controls.Add(Me.radActive)
        Me.tab1recordsearch.Controls.Add(Me.lblAgent)
        Me.tab1recordsearch.Controls.Add(Me.txtAgent)
        Me.tab1recordsearch.Controls.Add(Me.txtClient)
        Me.tab1recordsearch.Controls.Add(Me.lblRecordReference)
        Me.tab1recordsearch.Controls.Add(Me.txtRecordReference)
        Me.tab1recordsearch.Controls.Add(Me.cmdClear)
        Me.tab1recordsearch.Controls.Add(Me.chkImages)
        Me.tab1recordsearch.Controls.Add(Me.cmdsearchrecords)
        Me.tab1recordsearch.Controls.Add(Me.lblintclass)
        Me.tab1recordsearch.Controls.Add(Me.txtintclass)
        Me.tab1recordsearch.Controls.Add(Me.lblregistrationno)
        Me.tab1recordsearch.Controls.Add(Me.txtregistrationno)
        Me.tab1recordsearch.Controls.Add(Me.lblapplicationno)
        Me.tab1recordsearch.Controls.Add(Me.txtapplicationno)
        Me.tab1recordsearch.Controls.Add(Me.lblstatus)
        Me.tab1recordsearch.Controls.Add(Me.cbostatus)
        Me.tab1recordsearch.Controls.Add(Me.lbltrademark)
        Me.tab1recordsearch.Controls.Add(Me.txttrademark)
        Me.tab1recordsearch.Controls.Add(Me.lblCountry)
        Me.tab1recordsearch.Controls.Add(Me.txtotherparty)
        Me.tab1recordsearch.Controls.Add(Me.lblowner)
        Me.tab1recordsearch.Controls.Add(Me.txtowner)
        Me.tab1recordsearch.Controls.Add(Me.lblfileref)
        Me.tab1recordsearch.Controls.Add(Me.lblModule)
        Me.tab1recordsearch.Controls.Add(Me.txtFileRef)
        Me.tab1recordsearch.Controls.Add(Me.cboModule)
        Me.tab1recordsearch.Controls.Add(Me.lblClient)
        Me.tab1recordsearch.Location = New System.Drawing.Point(4, 26)
        Me.tab1recordsearch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab1recordsearch.Name = "tab1recordsearch"
        Me.tab1recordsearch.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab1recordsearch.Size = New System.Drawing.Size(1196, 340)
        Me.tab1recordsearch.TabIndex = 0
        Me.tab1recordsearch.Text = "Search ElraVik Records"
        Me.tab1recordsearch.UseVisualStyleBackColor = True
        '
        'lblotherparty
        '
        Me.lblotherparty.AutoSize = True
        Me.lblotherparty.Location = New System.Drawing.Point(16, 294)
        Me.lblotherparty.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblotherparty.Name = "lblotherparty"
        Me.lblotherparty.Size = New System.Drawing.Size(81, 17)
        Me.lblotherparty.TabIndex = 110
        Me.lblotherparty.Text = "Other Party"
        '
        'lbxCountry
        '
        Me.lbxCountry.FormattingEnabled = True
        Me.lbxCountry.ItemHeight = 17
        Me.lbxCountry.Location = New System.Drawing.Point(405, 30)
        Me.lbxCountry.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.lbxCountry.Name = "lbxCountry"
        Me.lbxCountry.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lbxCountry.Size = New System.Drawing.Size(344, 72)
        Me.lbxCountry.TabIndex = 14
        '
        'radBoth
        '
        Me.radBoth.AutoSize = True
        Me.radBoth.Location = New System.Drawing.Point(956, 197)
        Me.radBoth.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radBoth.Name = "radBoth"
        Me.radBoth.Size = New System.Drawing.Size(58, 21)
        Me.radBoth.TabIndex = 23
        Me.radBoth.TabStop = True
        Me.radBoth.Text = "Both"
        Me.radBoth.UseVisualStyleBackColor = True
        '
        'radInactive
        '
        Me.radInactive.AutoSize = True
        Me.radInactive.Location = New System.Drawing.Point(872, 197)
        Me.radInactive.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radInactive.Name = "radInactive"
        Me.radInactive.Size = New System.Drawing.Size(77, 21)
        Me.radInactive.TabIndex = 22
        Me.radInactive.TabStop = True
        Me.radInactive.Text = "Inactive"
        Me.radInactive.UseVisualStyleBackColor = True
        '
        'radActive
        '
        Me.radActive.AutoSize = True
        Me.radActive.Location = New System.Drawing.Point(790, 197)
        Me.radActive.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.radActive.Name = "radActive"
        Me.radActive.Size = New System.Drawing.Size(67, 21)
        Me.radActive.TabIndex = 21
        Me.radActive.TabStop = True
        Me.radActive.Text = "Active"
        Me.radActive.UseVisualStyleBackColor = True
        '
        'lblAgent
        '
        Me.lblAgent.AutoSize = True
        Me.lblAgent.Location = New System.Drawing.Point(16, 233)
        Me.lblAgent.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAgent.Name = "lblAgent"
        Me.lblAgent.Size = New System.Drawing.Size(45, 17)
        Me.lblAgent.TabIndex = 128
        Me.lblAgent.Text = "Agent"
        '
        'txtAgent
        '
        Me.txtAgent.Location = New System.Drawing.Point(20, 252)
        Me.txtAgent.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtAgent.Name = "txtAgent"
        Me.txtAgent.Size = New System.Drawing.Size(344, 23)
        Me.txtAgent.TabIndex = 12
        '
        'txtClient
        '
        Me.txtClient.Location = New System.Drawing.Point(20, 197)
        Me.txtClient.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtClient.Name = "txtClient"
        Me.txtClient.Size = New System.Drawing.Size(344, 23)
        Me.txtClient.TabIndex = 11
        '
        'lblRecordReference
        '
        Me.lblRecordReference.AutoSize = True
        Me.lblRecordReference.Location = New System.Drawing.Point(779, 64)
        Me.lblRecordReference.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRecordReference.Name = "lblRecordReference"
        Me.lblRecordReference.Size = New System.Drawing.Size(124, 17)
        Me.lblRecordReference.TabIndex = 124
        Me.lblRecordReference.Text = "Record Reference"
        '
        'txtRecordReference
        '
        Me.txtRecordReference.Location = New System.Drawing.Point(782, 84)
        Me.txtRecordReference.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtRecordReference.Name = "txtRecordReference"
        Me.txtRecordReference.Size = New System.Drawing.Size(344, 23)
        Me.txtRecordReference.TabIndex = 20
        '
        'cmdClear
        '
        Me.cmdClear.Location = New System.Drawing.Point(971, 306)
        Me.cmdClear.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdClear.Name = "cmdClear"
        Me.cmdClear.Size = New System.Drawing.Size(163, 28)
        Me.cmdClear.TabIndex = 26
        Me.cmdClear.Text = "Clear"
        Me.cmdClear.UseVisualStyleBackColor = True
        '
        'chkImages
        '
        Me.chkImages.AutoSize = True
        Me.chkImages.Location = New System.Drawing.Point(790, 255)
        Me.chkImages.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkImages.Name = "chkImages"
        Me.chkImages.Size = New System.Drawing.Size(188, 21)
        Me.chkImages.TabIndex = 24
        Me.chkImages.Text = "Show Images on Hit List?"
        Me.chkImages.UseVisualStyleBackColor = True
        '
        'cmdsearchrecords
        '
        Me.cmdsearchrecords.Location = New System.Drawing.Point(790, 306)
        Me.cmdsearchrecords.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdsearchrecords.Name = "cmdsearchrecords"
        Me.cmdsearchrecords.Size = New System.Drawing.Size(163, 28)
        Me.cmdsearchrecords.TabIndex = 25
        Me.cmdsearchrecords.Text = "Search Records"
        Me.cmdsearchrecords.UseVisualStyleBackColor = True
        '
        'lblintclass
        '
        Me.lblintclass.AutoSize = True
        Me.lblintclass.Location = New System.Drawing.Point(779, 10)
        Me.lblintclass.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblintclass.Name = "lblintclass"
        Me.lblintclass.Size = New System.Drawing.Size(65, 17)
        Me.lblintclass.TabIndex = 122
        Me.lblintclass.Text = "Int. Class"
        '
        'txtintclass
        '
        Me.txtintclass.Location = New System.Drawing.Point(782, 30)
        Me.txtintclass.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtintclass.Name = "txtintclass"
        Me.txtintclass.Size = New System.Drawing.Size(344, 23)
        Me.txtintclass.TabIndex = 19
        '
        'lblregistrationno
        '
        Me.lblregistrationno.AutoSize = True
        Me.lblregistrationno.Location = New System.Drawing.Point(404, 294)
        Me.lblregistrationno.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblregistrationno.Name = "lblregistrationno"
        Me.lblregistrationno.Size = New System.Drawing.Size(110, 17)
        Me.lblregistrationno.TabIndex = 120
        Me.lblregistrationno.Text = "Registration No."
        '
        'txtregistrationno
        '
        Me.txtregistrationno.Location = New System.Drawing.Point(406, 315)
        Me.txtregistrationno.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtregistrationno.Name = "txtregistrationno"
        Me.txtregistrationno.Size = New System.Drawing.Size(344, 23)
        Me.txtregistrationno.TabIndex = 18
        '
        'lblapplicationno
        '
        Me.lblapplicationno.AutoSize = True
        Me.lblapplicationno.Location = New System.Drawing.Point(404, 233)
        Me.lblapplicationno.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblapplicationno.Name = "lblapplicationno"
        Me.lblapplicationno.Size = New System.Drawing.Size(103, 17)
        Me.lblapplicationno.TabIndex = 118
        Me.lblapplicationno.Text = "Application No."
        '
        'txtapplicationno
        '
        Me.txtapplicationno.Location = New System.Drawing.Point(408, 254)
        Me.txtapplicationno.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtapplicationno.Name = "txtapplicationno"
        Me.txtapplicationno.Size = New System.Drawing.Size(344, 23)
        Me.txtapplicationno.TabIndex = 17
        '
        'lblstatus
        '
        Me.lblstatus.AutoSize = True
        Me.lblstatus.Location = New System.Drawing.Point(403, 174)
        Me.lblstatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.Size = New System.Drawing.Size(121, 17)
        Me.lblstatus.TabIndex = 116
        Me.lblstatus.Text = "Trademark Status"
        '
        'cbostatus
        '
        Me.cbostatus.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cbostatus.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cbostatus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbostatus.FormattingEnabled = True
        Me.cbostatus.Location = New System.Drawing.Point(408, 194)
        Me.cbostatus.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbostatus.Name = "cbostatus"
        Me.cbostatus.Size = New System.Drawing.Size(344, 25)
        Me.cbostatus.TabIndex = 16
        '
        'lbltrademark
        '
        Me.lbltrademark.AutoSize = True
        Me.lbltrademark.Location = New System.Drawing.Point(404, 120)
        Me.lbltrademark.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbltrademark.Name = "lbltrademark"
        Me.lbltrademark.Size = New System.Drawing.Size(77, 17)
        Me.lbltrademark.TabIndex = 114
        Me.lbltrademark.Text = "Trademark"
        '
        'txttrademark
        '
        Me.txttrademark.Location = New System.Drawing.Point(406, 144)
        Me.txttrademark.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txttrademark.Name = "txttrademark"
        Me.txttrademark.Size = New System.Drawing.Size(344, 23)
        Me.txttrademark.TabIndex = 15
        '
        'lblCountry
        '
        Me.lblCountry.AutoSize = True
        Me.lblCountry.Location = New System.Drawing.Point(404, 10)
        Me.lblCountry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(57, 17)
        Me.lblCountry.TabIndex = 112
        Me.lblCountry.Text = "Country"
        '
        'txtotherparty
        '
        Me.txtotherparty.Location = New System.Drawing.Point(20, 314)
        Me.txtotherparty.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtotherparty.Name = "txtotherparty"
        Me.txtotherparty.Size = New System.Drawing.Size(344, 23)
        Me.txtotherparty.TabIndex = 13
        '
        'lblowner
        '
        Me.lblowner.AutoSize = True
        Me.lblowner.Location = New System.Drawing.Point(16, 123)
        Me.lblowner.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblowner.Name = "lblowner"
        Me.lblowner.Size = New System.Drawing.Size(49, 17)
        Me.lblowner.TabIndex = 108
        Me.lblowner.Text = "Owner"
        '
        'txtowner
        '
        Me.txtowner.Location = New System.Drawing.Point(20, 144)
        Me.txtowner.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtowner.Name = "txtowner"
        Me.txtowner.Size = New System.Drawing.Size(344, 23)
        Me.txtowner.TabIndex = 10
        '
        'lblfileref
        '
        Me.lblfileref.AutoSize = True
        Me.lblfileref.Location = New System.Drawing.Point(16, 10)
        Me.lblfileref.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblfileref.Name = "lblfileref"
        Me.lblfileref.Size = New System.Drawing.Size(100, 17)
        Me.lblfileref.TabIndex = 103
        Me.lblfileref.Text = "File Reference"
        '
        'lblModule
        '
        Me.lblModule.AutoSize = True
        Me.lblModule.Location = New System.Drawing.Point(16, 66)
        Me.lblModule.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblModule.Name = "lblModule"
        Me.lblModule.Size = New System.Drawing.Size(54, 17)
        Me.lblModule.TabIndex = 105
        Me.lblModule.Text = "Module"
        '
        'txtFileRef
        '
        Me.txtFileRef.Location = New System.Drawing.Point(20, 30)
        Me.txtFileRef.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtFileRef.Name = "txtFileRef"
        Me.txtFileRef.Size = New System.Drawing.Size(344, 23)
        Me.txtFileRef.TabIndex = 8
        '
        'cboModule
        '
        Me.cboModule.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboModule.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cboModule.BackColor = System.Drawing.SystemColors.Window
        Me.cboModule.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModule.FormattingEnabled = True
        Me.cboModule.Location = New System.Drawing.Point(20, 86)
        Me.cboModule.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboModule.Name = "cboModule"
        Me.cboModule.Size = New System.Drawing.Size(344, 25)
        Me.cboModule.TabIndex = 9
        '
        'lblClient
        '
        Me.lblClient.AutoSize = True
        Me.lblClient.BackColor = System.Drawing.Color.Transparent
        Me.lblClient.Location = New System.Drawing.Point(16, 178)
        Me.lblClient.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClient.Name = "lblClient"
        Me.lblClient.Size = New System.Drawing.Size(43, 17)
        Me.lblClient.TabIndex = 127
        Me.lblClient.Text = "Client"
        '
        'tab2Searchresult
        '
        Me.tab2Searchresult.Controls.Add(Me.Listviewresults)
        Me.tab2Searchresult.Location = New System.Drawing.Point(4, 26)
        Me.tab2Searchresult.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab2Searchresult.Name = "tab2Searchresult"
        Me.tab2Searchresult.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tab2Searchresult.Size = New System.Drawing.Size(1196, 340)
        Me.tab2Searchresult.TabIndex = 1
        Me.tab2Searchresult.Text = "Search Results"
        Me.tab2Searchresult.UseVisualStyleBackColor = True
        '
        'Listviewresults
        '
        Me.Listviewresults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Listviewresults.AutoArrange = False
        Me.Listviewresults.FullRowSelect = True
        Me.Listviewresults.GridLines = True
        Me.Listviewresults.HideSelection = False
        Me.Listviewresults.Location = New System.Drawing.Point(3, 5)
        Me.Listviewresults.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Listviewresults.Name = "Listviewresults"
        Me.Listviewresults.OwnerDraw = True
        Me.Listviewresults.Size = New System.Drawing.Size(1190, 319)
        Me.Listviewresults.TabIndex = 10
        Me.Listviewresults.UseCompatibleStateImageBehavior = False
        Me.Listviewresults.View = System.Windows.Forms.View.Details
        '
        'tmrUpdateStatus
        '
        Me.tmrUpdateStatus.Enabled = True
        Me.tmrUpdateStatus.Interval = 1000
        '
        'imglistBlank
        '
        Me.imglistBlank.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imglistBlank.ImageSize = New System.Drawing.Size(1, 1)
        Me.imglistBlank.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmElraVikEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1207, 654)
        Me.Controls.Add(Me.ssStatus)
        Me.Controls.Add(Me.MiddlePanel)
        Me.Controls.Add(Me.TopPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "frmElraVikEmail"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "Send Email To ElraVik"
        Me.ssStatus.ResumeLayout(False)
        Me.ssStatus.PerformLayout()
        Me.SettingsPanel.ResumeLayout(False)
        Me.SettingsPanel.PerformLayout()
        Me.TopPanel.ResumeLayout(False)
        Me.TopPanel.PerformLayout()
        Me.MergePanel.ResumeLayout(False)
        Me.MergePanel.PerformLayout()
        Me.MiddlePanel.ResumeLayout(False)
        Me.tab1recordsearch.ResumeLayout(False)
        Me.tab1recordsearch.PerformLayout()
        Me.tab2Searchresult.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
