Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class FormTests

    Private Shared Function Yes() As Action(Of Form)
        Return Sub(f) f.DialogResult = DialogResult.Yes
    End Function

    <Fact>
    Public Sub SaveSettings_WritesSettingsConnectsAndFillsTheLists_EmptyFieldsAndAWrongPasswordAreReported()
        Using objServer As ElraVikServer = StartServer()
            Dim strSavePath As String = NewSavePath()
            objApplication.ActiveExplorer.SetSelection(NewMail("Inbox", "Settings"))
            Dim frm As TorteRo.frmElraVikEmail = OpenEmailForm()
            Assert.True(Find(Of Panel)(frm, "SettingsPanel").Visible)

            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            WaitUntil(Function() lstMessages.Count > 0)
            Assert.Equal("Please enter settings before saving", lstMessages(0))

            Find(Of TextBox)(frm, "txtURL").Text = objServer.Url
            Find(Of TextBox)(frm, "txtUserName").Text = "jsmith"
            Find(Of TextBox)(frm, "txtPassword").Text = "wrong"
            lstMessages = OnDialog("MessageBoxForm", Yes())
            Find(Of Button)(frm, "cmdSave").PerformClick()
            Assert.Contains("not a secure", lstMessages.Single())
            WaitUntil(Function() StatusText(frm).Contains("check your username/password"))

            Find(Of TextBox)(frm, "txtPassword").Text = "elravik1"
            OnDialog("MessageBoxForm", Yes())
            Find(Of Button)(frm, "cmdSave").PerformClick()
            WaitUntil(Function() StatusText(frm) = "Connected")

            Dim objSaved As New TorteRo.Settings
            objSaved.LoadFromFile(strSavePath & "settings.xml")
            Assert.Equal(objServer.Url, objSaved.SystemLocation)
            Assert.Equal("jsmith", objSaved.UserName)
            Assert.Equal(13, Find(Of ComboBox)(frm, "cboModule").Items.Count)
            Assert.Equal(11, Find(Of ListBox)(frm, "lbxCountry").Items.Count)
            Assert.NotEqual(-1, Find(Of ComboBox)(frm, "cboDocumentCategory").FindStringExact("Email Sent"))
            Assert.True(Find(Of ComboBox)(frm, "cbostatus").Items.Count > 1)
            frm.Close()
        End Using
    End Sub

    ''' <summary>The form as its button opens it, connected to the server with the saved settings.</summary>
    Private Shared Function ConnectedForm(Optional strButtonId As String = "btnElraVikTab") As TorteRo.frmElraVikEmail
        Dim frm As TorteRo.frmElraVikEmail = OpenEmailForm(strButtonId)
        WaitUntil(Function() StatusText(frm) = "Connected" OrElse StatusText(frm).EndsWith("records found"))
        Return frm
    End Function

    Private Shared Sub Search(frm As Form, intModule As Integer, strTrademark As String)
        Find(Of TabControl)(frm, "MiddlePanel").SelectedIndex = 0
        Find(Of ComboBox)(frm, "cboModule").SelectedValue = intModule
        Find(Of TextBox)(frm, "txttrademark").Text = strTrademark
        Find(Of Button)(frm, "cmdsearchrecords").PerformClick()
    End Sub

    <Fact>
    Public Sub ConfigCommands_SwitchDebugModeAndWriteCfgFiles()
        Using objServer As ElraVikServer = StartServer()
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            Dim txtURL As TextBox = Find(Of TextBox)(frm, "txtURL")
            Find(Of Button)(frm, "cmdSettings").PerformClick()

            txtURL.Text = "config:debugmode=on"
            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            Assert.Equal("Debug mode is on", lstMessages.Single())
            Assert.Equal(objServer.Url, txtURL.Text)
            Find(Of Button)(frm, "cmdCancel").PerformClick()
            Search(frm, 2, "acme")
            Assert.Contains("cmdsearchrecords_Click", File.ReadAllText(objAddIn.SavePath & "debug.txt"))

            Find(Of Button)(frm, "cmdSettings").PerformClick()
            txtURL.Text = "config:SearchBoth=on"
            OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            Assert.Equal("on", File.ReadAllText(objAddIn.SavePath & "SearchBoth.cfg"))
            Find(Of Button)(frm, "cmdCancel").PerformClick()
            Find(Of TabControl)(frm, "MiddlePanel").SelectedIndex = 0
            Find(Of Button)(frm, "cmdClear").PerformClick()
            Assert.True(Find(Of RadioButton)(frm, "radBoth").Checked)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SearchRecords_ListsTheModulesColumnsAndRows_NoHitsSaysSo()
        Using objServer As ElraVikServer = StartServer()
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            Dim lvResults As ListView = Find(Of ListView)(frm, "Listviewresults")

            Search(frm, 2, "acme")
            Assert.Equal({"", "Trademark", "Logo", "Country"}, lvResults.Columns.Cast(Of ColumnHeader).Take(4).Select(Function(c) c.Text))
            Assert.NotEmpty(lvResults.Items)
            Assert.All(lvResults.Items.Cast(Of ListViewItem), Sub(i) Assert.Contains("ACME", i.SubItems(1).Text))
            Assert.Equal(lvResults.Items.Count & " records found", StatusText(frm))

            Search(frm, 2, "no such mark")
            Assert.Empty(lvResults.Items)
            Assert.Equal("No matching records found", StatusText(frm))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SendEmail_UploadsEachSelectedMailToTheCheckedRecord_ThenTheReopenedFormListsItAsACurrentRecord()
        Using objServer As ElraVikServer = StartServer()
            objApplication.ActiveExplorer.Activate()
            objApplication.ActiveExplorer.SetSelection(NewMail("Inbox", "Renewal notice"), NewMail("Sent Items", "Renewal instructions"))
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            Dim lvResults As ListView = Find(Of ListView)(frm, "Listviewresults")

            Search(frm, 2, "bluebird")
            lvResults.Items(0).Checked = True
            Search(frm, 2, "bluebird")
            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSendEmail").PerformClick()
            WaitUntil(Function() lstMessages.Count > 0)
            Assert.Equal("No records selected", lstMessages(0))

            lvResults.Items(0).Checked = True
            lstMessages = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSendEmail").PerformClick()
            WaitUntil(Function() lstMessages.Count > 0)
            Assert.Equal("The selected e-mails have been sent to ElraVik", lstMessages(0))
            Dim lstUploads As String() = Directory.GetFiles(Path.Combine(objServer.UploadFolder, "1002"), "*.msg", SearchOption.AllDirectories)
            Assert.Equal({"Renewal instructions.msg", "Renewal notice.msg"}, lstUploads.Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
            frm.Close()

            frm = ConnectedForm()
            WaitUntil(Function() lvResults.IsDisposed AndAlso Find(Of ListView)(frm, "Listviewresults").Items.Count = 2)
            Dim lstRows = Find(Of ListView)(frm, "Listviewresults").Items.Cast(Of ListViewItem)
            Assert.Equal(Color.GreenYellow, lstRows.Single(Function(i) i.SubItems(1).Text = "ACME").BackColor)
            Assert.NotEqual(Color.GreenYellow, lstRows.Single(Function(i) i.SubItems(1).Text = "BLUEBIRD").BackColor)
            frm.Close()
        End Using
    End Sub

End Class
