Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Drives frmElraVikEmail the way a user does. Each test starts its own server with a fresh data
''' copy and SavePath, opens the form through a ribbon button, finds controls by name and ends with
''' frm.Close. Dialogs raised by a click are handled by an OnDialog watcher that is started before
''' that click.
''' </summary>
Public Class FormTests

    ''' <summary>An Outlook item that is not a mail, such as a meeting request: it saves itself as a .msg as any item does.</summary>
    Public Class MeetingRequest
        ''' <summary>
        ''' Writes the same calendar text whatever path or type it is given, and has none of a
        ''' mail's members. The send test selects it next to a mail to check that a non-mail item is
        ''' not uploaded.
        ''' </summary>
        Public Sub SaveAs(strPath As String, objType As Object)
            File.WriteAllText(strPath, "BEGIN:VCALENDAR")
        End Sub
    End Class

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, so this answers a question dialog with Yes.
    ''' </summary>
    Private Shared Function Yes() As Action(Of Form)
        Return Sub(f) f.DialogResult = DialogResult.Yes
    End Function

    <Fact>
    Public Sub SaveSettings_WritesSettingsConnectsAndFillsTheLists_EmptyFieldsAndAWrongPasswordAreReported()
        Using objServer As ElraVikServer = StartServer()
            ' Replaces the server settings StartServer wrote with empty ones. That is why the
            ' settings panel shows and the first Save reports missing settings.
            Dim strSavePath As String = NewSavePath()
            objApplication.ActiveExplorer.SetSelection(NewMail("Inbox", "Settings"))
            Dim frm As TorteRo.frmElraVikEmail = OpenEmailForm()
            Assert.True(Find(Of Panel)(frm, "SettingsPanel").Visible)

            ' Without an action, the watcher just closes the box and keeps its text in the
            ' returned list.
            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            WaitUntil(Function() lstMessages.Count > 0)
            Assert.Equal("Please enter settings before saving", lstMessages(0))

            Find(Of TextBox)(frm, "txtURL").Text = objServer.Url
            Find(Of TextBox)(frm, "txtUserName").Text = "jsmith"
            Find(Of TextBox)(frm, "txtPassword").Text = "wrong"
            lstMessages = OnDialog("MessageBoxForm", Yes())
            Find(Of Button)(frm, "cmdSave").PerformClick()
            ' Single is read right after the click with no wait, so the secure-connection question
            ' is shown and answered within the click. The wrong password only shows up later, in
            ' the status text.
            Assert.Contains("not a secure", lstMessages.Single())
            WaitUntil(Function() StatusText(frm).Contains("check your username/password"))

            Find(Of TextBox)(frm, "txtPassword").Text = "elravik1"
            ' Only the Yes answer matters here, so the returned list is dropped.
            OnDialog("MessageBoxForm", Yes())
            Find(Of Button)(frm, "cmdSave").PerformClick()
            WaitUntil(Function() StatusText(frm) = "Connected")

            Dim objSaved As New TorteRo.Settings
            objSaved.LoadFromFile(strSavePath & "settings.xml")
            Assert.Equal(objServer.Url, objSaved.SystemLocation)
            Assert.Equal("jsmith", objSaved.UserName)
            ' These counts come from the elravik-data.xml copy that StartServer serves, and they
            ' change with that file.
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
        ' Either status ends the wait, since a form that has already listed records shows their
        ' count instead of Connected.
        WaitUntil(Function() StatusText(frm) = "Connected" OrElse StatusText(frm).EndsWith("records found"))
        Return frm
    End Function

    Private Shared Sub Search(frm As Form, intModule As Integer, strTrademark As String)
        ' Selects the first tab, where the search controls are. SelectedValue takes a module id: 2
        ' gives the trademark columns, 7 the several-module layout. Callers assert right after
        ' PerformClick, so the search must be done when the click returns.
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

            ' A config: entry in the URL box is a command, not an address; after Save, the box
            ' shows the saved URL again.
            txtURL.Text = "config:debugmode=on"
            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            Assert.Equal("Debug mode is on", lstMessages.Single())
            Assert.Equal(objServer.Url, txtURL.Text)
            Find(Of Button)(frm, "cmdCancel").PerformClick()
            Search(frm, 2, "acme")
            ' With debug mode on, the handler's name is written to debug.txt under SavePath.
            Assert.Contains("cmdsearchrecords_Click", File.ReadAllText(objAddIn.SavePath & "debug.txt"))

            Find(Of Button)(frm, "cmdSettings").PerformClick()
            txtURL.Text = "config:proxyserver"
            Dim intShownIndex As Integer = -1
            ' OnDialog repeats the action each second until the dialog closes, so only the first
            ' run records the starting index. That index is 2, from the NoProxy settings
            ' StartServer saved. Index 1 is then saved as ManualProxy, as asserted below.
            OnDialog("frmProxyCredentials", Sub(f)
                                                 If intShownIndex = -1 Then intShownIndex = Find(Of ComboBox)(f, "cboProxyAuthType").SelectedIndex
                                                 Find(Of ComboBox)(f, "cboProxyAuthType").SelectedIndex = 1
                                                 Find(Of TextBox)(f, "txtProxyServer").Text = "http://127.0.0.1:3128"
                                                 Find(Of Button)(f, "btnProxyOK").PerformClick()
                                             End Sub)
            lstMessages = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            Assert.Equal(2, intShownIndex)
            Assert.Equal("Proxy server settings saved", lstMessages.Single())
            Dim objSaved As New TorteRo.Settings
            objSaved.LoadFromFile(objAddIn.SavePath & "settings.xml")
            Assert.Equal(TorteRo.ProxyAuthTypes.ManualProxy, CType(objSaved.ProxyAuthType, TorteRo.ProxyAuthTypes))
            Assert.Equal("http://127.0.0.1:3128", objSaved.ProxyServer)

            txtURL.Text = "config:SearchBoth=on"
            OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSave").PerformClick()
            ' The file holds the value after the equals sign, and with it Clear leaves radBoth
            ' checked.
            Assert.Equal("on", File.ReadAllText(objAddIn.SavePath & "SearchBoth.cfg"))
            Find(Of Button)(frm, "cmdCancel").PerformClick()
            Find(Of TabControl)(frm, "MiddlePanel").SelectedIndex = 0
            Find(Of Button)(frm, "cmdClear").PerformClick()
            Assert.True(Find(Of RadioButton)(frm, "radBoth").Checked)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SearchRecords_ListsTheModulesColumnsAndRows_SeveralModulesInThePortfolioLayout_NoHitsSaysSo()
        Using objServer As ElraVikServer = StartServer()
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            Dim lvResults As ListView = Find(Of ListView)(frm, "Listviewresults")

            Find(Of CheckBox)(frm, "chkImages").Checked = True
            ' chkImages makes the search fetch logos into the pics folder under SavePath, named
            ' after the mark.
            Search(frm, 2, "acme")
            Assert.True(File.Exists(objAddIn.SavePath & "pics/acme.png"))
            ' The first column has an empty title; its header is the check-all box clicked in the
            ' sorting test.
            Assert.Equal({"", "Trademark", "Logo", "Country"}, lvResults.Columns.Cast(Of ColumnHeader).Take(4).Select(Function(c) c.Text))
            Assert.NotEmpty(lvResults.Items)
            Assert.All(lvResults.Items.Cast(Of ListViewItem), Sub(i) Assert.Contains("ACME", i.SubItems(1).Text))
            ' The status gives the row count; the three acme rows, for example, give "3 records
            ' found".
            Assert.Equal(lvResults.Items.Count & " records found", StatusText(frm))

            Search(frm, 7, "")
            ' Module 7 with an empty term gives the layout whose second column names each row's
            ' module, with patents and trademarks mixed.
            Assert.Equal({"", "Module", "Trademark / Matter"}, lvResults.Columns.Cast(Of ColumnHeader).Take(3).Select(Function(c) c.Text))
            Assert.Contains(lvResults.Items.Cast(Of ListViewItem), Function(i) i.SubItems(1).Text = "Patents")
            Assert.Contains(lvResults.Items.Cast(Of ListViewItem), Function(i) i.SubItems(1).Text = "Trademarks")

            Search(frm, 2, "no such mark")
            Assert.Empty(lvResults.Items)
            Assert.Equal("No matching records found", StatusText(frm))

            ' A record without client, agent and record reference shows them empty, not the previous record's.
            Dim lvRows As New ListView
            ' Fed straight to LoadData2. The second record has no client, agent or recordreference
            ' element, and its intclasses is empty.
            frm.LoadData2("<doc><record><tableid value=""2""/><recordid value=""1""/><recordownerid value=""501""/><trademark value=""ONE""/>" &
                          "<recordreference value=""R1""/><client value=""Client One""/><agent value=""Agent One""/><intclasses value=""9""/></record>" &
                          "<record><tableid value=""18""/><recordid value=""2""/><recordownerid value=""502""/><trademark value=""TWO""/><intclasses value=""""/></record></doc>", lvRows, False)
            Dim objTwo As ListViewItem = lvRows.Items.Cast(Of ListViewItem).Single(Function(i) i.SubItems(2).Text = "TWO")
            Assert.Equal({"Client", "Agent", "Record Ref."}, {lvRows.Columns(7).Text, lvRows.Columns(8).Text, lvRows.Columns(10).Text})
            ' Those cells stay empty for TWO instead of keeping ONE's values. In this list the
            ' trademark is subitem 2, and the checked columns are 7, 8 and 10.
            Assert.Equal({"", "", ""}, {objTwo.SubItems(7).Text, objTwo.SubItems(8).Text, objTwo.SubItems(10).Text})
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub SearchResults_AClickOnAColumnTitleSortsByIt_TheHeadersBoxChecksAndUnchecksAll()
        Using objServer As ElraVikServer = StartServer()
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            Dim lvResults As ListView = Find(Of ListView)(frm, "Listviewresults")
            Search(frm, 2, "acme")
            ' Reads the Country subitems afresh on each call, so it sees the order after a sort.
            Dim lstCountries = Function() lvResults.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text).ToArray()
            Assert.Equal({"Australia", "United Kingdom", "New Zealand"}, lstCountries())

            ' The x value, the first three column widths plus 10, falls 10 pixels inside the
            ' Country header, and y 5 is within the header row. ClickAt sends a real click through
            ' the X server, so the sort runs in the message loop and has to be awaited.
            ClickAt(lvResults, New Point(lvResults.Columns.Cast(Of ColumnHeader).Take(3).Sum(Function(c) c.Width) + 10, 5))
            WaitUntil(Function() lstCountries()(1) = "New Zealand")
            Assert.Equal({"Australia", "New Zealand", "United Kingdom"}, lstCountries())

            ' Point (8, 8) is on the empty-titled first header. One click checks all three rows
            ' and enables sending; the next click unchecks them.
            ClickAt(lvResults, New Point(8, 8))
            WaitUntil(Function() lvResults.CheckedItems.Count = 3)
            Assert.True(Find(Of Button)(frm, "cmdSendEmail").Enabled)
            ClickAt(lvResults, New Point(8, 8))
            WaitUntil(Function() lvResults.CheckedItems.Count = 0)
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

            ' The row is checked and then the search runs again, so the fresh rows come unchecked
            ' and Send must report that no records are selected.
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
            ' Each selected mail is saved as its subject plus .msg under the 1002 folder of the
            ' server's uploads. The names are sorted because upload order is not checked.
            Dim lstUploads As String() = Directory.GetFiles(Path.Combine(objServer.UploadFolder, "1002"), "*.msg", SearchOption.AllDirectories)
            Assert.Equal({"Renewal instructions.msg", "Renewal notice.msg"}, lstUploads.Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))

            ' An item that is not a mail is not sent, and not under the details of the mail before it.
            WaitUntil(Function() Find(Of Button)(frm, "cmdSendEmail").Text = "Send Email to ElraVik")
            objApplication.ActiveExplorer.SetSelection(NewMail("Inbox", "Hearing date"), New MeetingRequest)
            lstMessages = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdSendEmail").PerformClick()
            WaitUntil(Function() lstMessages.Count > 0)
            ' The message names the second item of the selection, the meeting request, and exactly
            ' one Hearing date.msg must exist.
            Assert.Contains("e-mail (2)", lstMessages(0))
            Assert.Single(Directory.GetFiles(Path.Combine(objServer.UploadFolder, "1002"), "Hearing date.msg", SearchOption.AllDirectories))
            frm.Close()

            frm = ConnectedForm()
            ' The wait also requires the old form's list to be disposed, so Find reads the new
            ' form. Its list holds two rows, and only ACME is marked GreenYellow.
            WaitUntil(Function() lvResults.IsDisposed AndAlso Find(Of ListView)(frm, "Listviewresults").Items.Count = 2)
            Dim lstRows = Find(Of ListView)(frm, "Listviewresults").Items.Cast(Of ListViewItem)
            Assert.Equal(Color.GreenYellow, lstRows.Single(Function(i) i.SubItems(1).Text = "ACME").BackColor)
            Assert.NotEqual(Color.GreenYellow, lstRows.Single(Function(i) i.SubItems(1).Text = "BLUEBIRD").BackColor)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Merge_MakesAMailForTheCheckedRecordWithItsDataLogoAndIds_WithoutATemplateSaysSo()
        Using objServer As ElraVikServer = StartServer()
            ' The merge button opens the form with the merge panel showing.
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm("btnElraVikTabMerge")
            Assert.True(Find(Of Panel)(frm, "MergePanel").Visible)
            Search(frm, 2, "acme")
            Dim cboMergeTemplate As ComboBox = Find(Of ComboBox)(frm, "cboMergeTemplate")
            ' After the module 2 search, every template past the first entry must be a Trademarks
            ' one.
            Assert.All(cboMergeTemplate.Items.Cast(Of Object).Skip(1), Sub(t) Assert.StartsWith("Trademarks", cboMergeTemplate.GetItemText(t)))
            Find(Of ListView)(frm, "Listviewresults").Items.Cast(Of ListViewItem).Single(Function(i) CType(i.Tag, TorteRo.NodeData).RecordID = 1001).Checked = True

            Dim lstMessages As List(Of String) = OnDialog("MessageBoxForm")
            Find(Of Button)(frm, "cmdMergeEmail").PerformClick()
            ' Read right after the click, since a missing template is reported within the click.
            Assert.Equal("You must select a template.", lstMessages.Single())

            cboMergeTemplate.SelectedValue = 1
            Find(Of Button)(frm, "cmdMergeEmail").PerformClick()
            ' The merged mail is shown in an inspector, so it is read from ActiveInspector.
            Dim objMail As Outlook.MailItem = objApplication.ActiveInspector.CurrentItem
            Assert.Contains("ACME", objMail.HTMLBody)
            Assert.Contains("<img src=""cid:", objMail.HTMLBody)
            ' The logo goes in as an inline cid image sized 200 by 100, and the ##INLINELOGO
            ' marker must be gone.
            Assert.Contains("width=""200"" height=""100""", objMail.HTMLBody)
            Assert.DoesNotContain("##INLINELOGO", objMail.HTMLBody)
            ' Outlook attachments are numbered from 1, so item 1 is the first one, the logo file.
            Assert.Equal("acme.png", objMail.Attachments(1).FileName)
            ' The checked row's record id 1001 and table id 2 are stored on the mail as custom
            ' properties.
            Assert.Equal(1001, CInt(objMail.PropertyAccessor.GetProperty(TorteRo.GlobalUtils.GetCustomMessageProperty("ElraVik.RecordID"))))
            Assert.Equal(2, CInt(objMail.PropertyAccessor.GetProperty(TorteRo.GlobalUtils.GetCustomMessageProperty("ElraVik.TableID"))))
            objApplication.ActiveInspector.Close()
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateCheck_OffersANewerVersion_DontRemindSkipsIt_StopCheckingIsHonoured()
        Using objServer As ElraVikServer = StartServer()
            ' NewSavePath had turned checks off with updatecheck.cfg. Deleting it turns them back
            ' on, and UpdateCheckURL.cfg points the check at the server's update page.
            File.Delete(objAddIn.SavePath & "updatecheck.cfg")
            File.WriteAllText(objAddIn.SavePath & "UpdateCheckURL.cfg", objServer.Url & "update")
            Dim strOffered As String = ""
            Dim lstDialogs As List(Of String) = OnDialog("frmAutoUpdate", Sub(f)
                                                                               strOffered = Find(Of TextBox)(f, "txtAutoUpdate").Text
                                                                               Find(Of Button)(f, "btnAccept").PerformClick()
                                                                           End Sub)
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()
            ' Accepting the dialog as it opened writes the offered version, 3.3, to
            ' skipversion.dat.
            WaitUntil(Function() File.Exists(objAddIn.SavePath & "skipversion.dat"))
            Assert.Contains("Version 3.3 ", strOffered)
            Assert.Equal("3.3", File.ReadAllText(objAddIn.SavePath & "skipversion.dat"))
            frm.Close()

            ' Raising the served version to 3.4 gets past the skipped 3.3, so the dialog is
            ' offered again.
            File.WriteAllText(objServer.DataFile, File.ReadAllText(objServer.DataFile).Replace("version=""3.3""", "version=""3.4"""))
            OnDialog("frmAutoUpdate", Sub(f)
                                          Find(Of CheckBox)(f, "chkAutoCheck").Checked = True
                                          Find(Of Button)(f, "btnAccept").PerformClick()
                                      End Sub)
            frm = ConnectedForm()
            ' With chkAutoCheck ticked, accepting writes 0 to updatecheck.cfg, the same value
            ' NewSavePath uses to turn checks off.
            WaitUntil(Function() File.Exists(objAddIn.SavePath & "updatecheck.cfg"))
            Assert.Equal("0", File.ReadAllText(objAddIn.SavePath & "updatecheck.cfg"))
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub FormRules_UploadProgressEstimate_FileSizeText_ComboFallback()
        Using objServer As ElraVikServer = StartServer()
            Dim frm As TorteRo.frmElraVikEmail = ConnectedForm()

            ' Sets the upload figures by hand. The progress is added to the status later, so the
            ' new text is awaited and compared with the text from before; these values give "
            ' 50%".
            frm.UploadRate = 100000
            frm.UploadFileSize = 1000000
            frm.UploadDuration = 0
            frm.IsUploading = True
            Dim strBefore As String = StatusText(frm)
            WaitUntil(Function() StatusText(frm) <> strBefore)
            Assert.Equal(strBefore & " 50%", StatusText(frm))
            frm.IsUploading = False

            ' 500 / 1024 gives 0.488 KB, and 1572864 / 1048576 gives 1.5 MB, each with three
            ' decimals; the minus sign of the second does not show.
            Assert.Equal("0.488KB", frm.FormattedFileSize(500))
            Assert.Equal("1.500MB", frm.FormattedFileSize(-1572864))

            Dim cboModule As ComboBox = Find(Of ComboBox)(frm, "cboModule")
            ' A value present in the list (18) gets selected, while a value not present (999)
            ' falls back to the first item, index 0.
            frm.SetComboValue(cboModule, 18)
            Assert.Equal(18, CInt(cboModule.SelectedValue))
            frm.SetComboValue(cboModule, 999)
            Assert.Equal(0, cboModule.SelectedIndex)
            frm.Close()
        End Using
    End Sub

End Class
