Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>Jobs 9 and 10: the compose window's pickers, through ContextMenu's callbacks, against the server stand-in.</summary>
Public Class PickerTests

    ''' <summary>Opens the mail in an inspector and runs the ribbon callback; in the picker it shows, checks the item whose first column is strCheck and clicks OK. Returns the first column of the listed items.</summary>
    Private Shared Function Pick(objMail As Outlook.MailItem, fnCallback As Action(Of TorteRo.ContextMenu), strCheck As String) As List(Of String)
        ' Filled by the dialog handler while the ribbon callback runs, so it reflects what the
        ' picker actually listed rather than anything read after the form has closed.
        Dim lstListed As New List(Of String)
        objApplication.OpenInspector(objMail)
        OnDialog("frmPicker",
                 Sub(f)
                     ' Clearing first means that if the handler runs more than once, only the
                     ' final listing is returned.
                     lstListed.Clear()
                     For Each objItem As ListViewItem In Find(Of ListView)(f, "lvPicker").Items
                         lstListed.Add(objItem.Text)
                         ' Exactly one item, the one whose text equals strCheck, ends up checked;
                         ' passing Nothing leaves every item unchecked, which the plain-mail case
                         ' relies on.
                         objItem.Checked = (objItem.Text = strCheck)
                     Next
                     Find(Of Button)(f, "btnOK").PerformClick()
                 End Sub,
                 Function(f) Find(Of ListView)(f, "lvPicker").Items.Count > 0)
        fnCallback(objAddIn.GetRibbonExtensibility())
        ' Once the callback returns, no frmPicker may remain open, so clicking OK must have closed
        ' it.
        Assert.Null(OpenForm(Of TorteRo.frmPicker)())
        Return lstListed
    End Function

    <Fact>
    Public Sub AttachedDocuments_ListsTheMailsRecordElseTheCurrentRecord_OKAttachesTheCheckedDocument()
        Using objServer As ElraVikServer = StartServer()
            Dim objMail As Outlook.MailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
            ' These three custom properties tie the mail to record 1101 of table 18, so the picker
            ' lists that record's documents; the plain mail below has none and gets a different
            ' list beginning with acme.png.
            objMail.PropertyAccessor.SetProperty(TorteRo.GlobalUtils.GetCustomMessageProperty("ElraVik.RecordID"), 1101)
            objMail.PropertyAccessor.SetProperty(TorteRo.GlobalUtils.GetCustomMessageProperty("ElraVik.TableID"), 18)
            objMail.PropertyAccessor.SetProperty(TorteRo.GlobalUtils.GetCustomMessageProperty("ElraVik.RecordOwnerID"), 501)
            Assert.Equal({"filter-drawing.png", "registration-certificate.pdf", "filing-receipt.pdf"},
                         Pick(objMail, Sub(m) m.DoElraVikDisplayAttachedDocumentsAction(New RibbonControl("btnAttachedDocuments")), "filing-receipt.pdf"))
            Assert.Equal(1, objMail.Attachments.Count)
            Assert.Equal("filing-receipt.pdf", objMail.Attachments(1).FileName)
            ' The attachment's bytes must match the copy of the file placed in the test's output
            ' folder.
            Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "filing-receipt.pdf")), objMail.Attachments(1).Data)

            Dim objPlain As Outlook.MailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
            Assert.Equal({"acme.png", "registration-certificate.pdf", "filing-receipt.pdf"},
                         Pick(objPlain, Sub(m) m.DoElraVikDisplayAttachedDocumentsAction(New RibbonControl("btnAttachedDocuments")), Nothing))
            ' With nothing checked, OK attaches nothing.
            Assert.Equal(0, objPlain.Attachments.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EmailRecipientsTo_AppendsTheCheckedContact_KeepingTheAddressAlreadyThere()
        Using objServer As ElraVikServer = StartServer()
            Dim objMail As Outlook.MailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
            ' The existing address must survive, and the checked contact is appended after a
            ' semicolon in "Name <address>" form.
            objMail.To = "bob@example.com"
            Assert.Equal({"Jane Acme", "Peter Lodge", "Acme Legal"},
                         Pick(objMail, Sub(m) m.DoElraVikDisplayEmailRecipientsToAction(New RibbonControl("btnEmailRecipientsTo")), "Peter Lodge"))
            Assert.Equal("bob@example.com;Peter Lodge <p.lodge@lodge-partners.example>", objMail.To)
        End Using
    End Sub

    <Fact>
    Public Sub Download_AnswersFalseAndLeavesNoFile_OnWrongCredentials()
        ' The server is started with this user and password pair, so the credentials the add-in
        ' sends do not match and the download must fail.
        Using objServer As ElraVikServer = StartServer("jsmith", "wrong")
            Dim strFile As String = objAddIn.SavePath & "tempdocs\7\registration-certificate.pdf"
            Assert.False(New TorteRo.AttachedDocumentData().Download(strFile, "/Documents/7/registration-certificate.pdf"))
            ' A failed download must not leave a partial or empty file at the target path.
            Assert.False(File.Exists(strFile))
        End Using
    End Sub

End Class
