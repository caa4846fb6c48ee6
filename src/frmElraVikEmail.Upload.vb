' Uploads the selected Outlook items to a remote document service, sending one copy of each mail
' item to every record checked in the results list. UploadEmailThread drives the run. It takes a
' snapshot of the checked records, then turns each selected item into base64 .msg text and reads
' its sender, recipients, date, importance and attachment flag. It then picks a file name,
' description and category and calls SaveDocumentByRecordID once per checked record. Progress goes
' through StatusUpdate and failures collect into one summary box. The run shares form state with
' other code (IsUploading, UploadDuration, UploadFileSize, UploadRate, CurrentRecordList,
' fMultipleItems, SavePath), and the helpers do the item conversion, SMTP lookups and file-name
' cleaning.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class frmElraVikEmail
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    ''' <summary>
    ''' Lets StatusUpdate call itself again through Control.Invoke when it is reached from a thread
    ''' other than the one that owns the status strip.
    ''' </summary>
    Private Delegate Sub StatusUpdateDelegate(ByVal StatusText As String)
    ''' <summary>
    ''' Lets GetCheckedItems be called again on the UI thread through Form.Invoke, with the
    ''' collection coming back as the Invoke result.
    ''' </summary>
    Private Delegate Function GetCheckedItemsDelegate() As ListView.ListViewItemCollection

    'Email Selection

    Public WriteOnly Property SetApp() As Outlook.Application
        Set(value As Outlook.Application)
            ' Keeps the Outlook application handed in by the caller in the olApp field; the
            ' property has no getter.
            olApp = value
        End Set
    End Property
    ''' <summary>
    ''' When called off the UI thread, Invoke blocks until the UI thread has run this same method
    ''' with the same text, which then takes the Else branch.
    ''' </summary>
    Private Sub StatusUpdate(ByVal StatusText As String)
        If Me.ssStatus.InvokeRequired Then
            Dim d As New StatusUpdateDelegate(AddressOf StatusUpdate)
            Me.ssStatus.Invoke(d, New Object() {StatusText})
        Else
            ' Resets the label colour so every status shown through this method is black, whatever
            ' colour the label had before.
            sslblStatus.ForeColor = Color.Black
            sslblStatus.Text = StatusText
            ' Refresh repaints the strip at once instead of waiting for the message loop, so the
            ' text shows while a long upload call is still running.
            ssStatus.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Returns copies of the checked result rows in a collection owned by a new, unattached
    ''' ListView. The upload loop can walk this snapshot without touching the live control again.
    ''' </summary>
    Private Function GetCheckedItems() As ListView.ListViewItemCollection
        Dim CheckedItemCollection As New ListView.ListViewItemCollection(New ListView)
        If Me.Listviewresults.InvokeRequired Then
            Dim d As New GetCheckedItemsDelegate(AddressOf GetCheckedItems)
            ' Off the UI thread the method runs again on the UI thread and its collection is cast
            ' back from the Object that Invoke returns.
            GetCheckedItems = CType(Me.Invoke(d, New Object() {}), ListView.ListViewItemCollection)
        Else
            ' Each item is cloned before Add because a ListViewItem can belong to only one
            ' ListView; adding the original to a second list raises an ArgumentException.
            For Each listviewitm As ListViewItem In Me.Listviewresults.CheckedItems
                CheckedItemCollection.Add(CType(listviewitm.Clone, ListViewItem))
            Next
            GetCheckedItems = CheckedItemCollection
        End If

    End Function
    ''' <summary>
    ''' All user choices arrive as parameters, so the only control this routine reads is the results
    ''' list, through GetCheckedItems. FileDescription is used only when fMultipleItems is False.
    ''' The sent and received category IDs are used only when it is True. Categorize, when not
    ''' empty, is added to the categories of each item after its uploads.
    ''' </summary>
    Private Sub UploadEmailThread(ClientPublish As Boolean, AgentPublish As Boolean, FileDescription As String, DocumentCategoryID As Integer, Categorize As String, SentCategoryID As Integer, ReceivedCategoryID As Integer, Selection As List(Of Object), URL As String, objSettings As Settings, UserName As String, Password As String)
        Dim strBase64 As String = ""
        Dim objSel As Object
        Dim strEmailFrom As String = ""
        Dim strEmailTo As String = ""
        Dim strEmailCC As String = ""
        Dim dtmEmailDate As Date
        Dim lngEmailPriority As Long
        Dim fEmailHasAttachments As Boolean
        Dim strFileName As String = ""
        Dim strFileDescription As String = ""
        Dim listviewmessage As ListViewItem
        Dim itmtag As NodeData
        ' Gets one line per failed upload, conversion or category save; an empty builder at the
        ' end picks the success message instead of the warning.
        Dim failupload As New System.Text.StringBuilder
        ' The checked records are read once, before the loop, so ticking or unticking rows during
        ' the upload does not change where later items go.
        Dim checkeditems As ListView.ListViewItemCollection = GetCheckedItems()


        ' IsUploading marks the run as active; it is cleared after the Using block and in the
        ' outer Catch.
        IsUploading = True

        ' The Using block disposes the connector on every way out of the block, including Exit Sub
        ' and exceptions caught below.
        Using objSVC As New ElraVikConnector(URL, objSettings)
            ' -1 is the value of Timeout.Infinite in .NET, so a large upload call is given no time
            ' limit.
            objSVC.Timeout = -1

            DebugGenerator("SentCategoryID: ", SentCategoryID.ToString, True)
            DebugGenerator("ReceivedCategoryID: ", ReceivedCategoryID.ToString, False)

            ' The run needs either a typed description or the multiple-items mode, where each
            ' subject is used instead; Or evaluates both sides.
            If FileDescription <> "" Or fMultipleItems = True Then
                DebugGenerator("FileDescription: ", FileDescription, False)

                If Microsoft.VisualBasic.Left(URL, 4) = "http" Then

                    DebugGenerator("Microsoft.VisualBasic.Left(strUrl, 4): ", "True", False)
                    DebugGenerator("objSVC.SvcUrl: ", URL, False)

                    Try

                        DebugGenerator("selection As Outlook.Selection = Me.CurrentSelection: ", "Passed", False)

                        ' A Nothing or empty selection ends the run with no message at all.
                        If Not Selection Is Nothing AndAlso Selection.Count > 0 Then

                            ' Without a checked record nothing is uploaded, and the user is told
                            ' so at the Else branch below.
                            If checkeditems.Count > 0 Then

                                ' Selection is a List(Of Object), so indexes run from 0, unlike
                                ' the 1-based Outlook collections used further down.
                                For i As Integer = 0 To Selection.Count - 1

                                    DebugGenerator("Email to Base64 starting: ", "", False)
                                    ' Every item is converted before its type is checked. A failed
                                    ' conversion gives "", which is reported as a base64 failure
                                    ' further down.
                                    strBase64 = EmailToBase64(Selection.Item(i))
                                    DebugGenerator("Email to Base64 return: ", "", True)

                                    '*****************************************************************************************************
                                    ' Getting Outlook.MailItem objects from a selection
                                    '*****************************************************************************************************

                                    Try
                                        ' objSel is the same element just converted; its type
                                        ' decides whether the mail details are gathered.
                                        objSel = Selection.Item(i)
                                        DebugGenerator("objSel selecting saved message: ", "True", False)
                                    Catch ex As Exception
                                        DebugGenerator(ex.ToString & "objSel selecting saved message: ", "FAILED", True)
                                        ' A failure here shows the error and ends the whole run at
                                        ' once, so no summary box is shown for the items before
                                        ' it.
                                        MessageBox.Show(ex.ToString & "Error selecting saved message")
                                        Exit Sub
                                    End Try

                                    ' Only a MailItem has the sender, recipient and date details
                                    ' the upload needs; after this TypeOf test the TryCast below
                                    ' cannot give Nothing.
                                    If TypeOf objSel Is Outlook.MailItem Then

                                        DebugGenerator("objSel is a MailItem: ", "True", False)
                                        Dim mailItem As Outlook.MailItem = TryCast(objSel, Outlook.MailItem)
                                        DebugGenerator("Cast MailItem as Outlook MailItem: ", "True", False)

                                        '*****************************************************************************************************
                                        'Populate Email Details
                                        '*****************************************************************************************************

                                        'Email From, To, CC and Date

                                        ' In the Outlook 2003 object model for a ListItem, the Sender property 
                                        ' returns a Recipient object. Sender does not return a Sender object, 
                                        ' as suggested by the Outlook 2000 object model. For more information about 
                                        ' Property. For more information about Recipient, see Recipient Property 
                                        ' and Recipient Object.

                                        ' The recommended way to get an SMTP address for the Sender of a MailItem 
                                        ' is to perform the following:
                                        '   1. Examine the SenderEmailType property.
                                        '   2. If SenderEmailType = "EX", then use the PropertyAccessor to get the 
                                        '       PR_SMTP_ADDRESS property.
                                        '       Otherwise, call MailItem.SenderEmailAddress.


                                        If mailItem.SenderEmailType = "EX" Then

                                            ' These three logging blocks only write to the debug
                                            ' log; each is wrapped so a property that throws does
                                            ' not stop the upload.
                                            Try
                                                DebugGenerator("mailitem sender is EX: ", mailItem.SenderEmailType.ToString, False)
                                            Catch ex As Exception
                                                DebugGenerator("mailitem mailItem.SenderEmailType.ToString: ", "FAILED", False)
                                            End Try

                                            Try
                                                DebugGenerator("mailitem sender is EX: ", mailItem.SenderEmailAddress.ToString, False)
                                            Catch ex As Exception
                                                DebugGenerator("mailitem mailItem.SenderEmailAddress.ToString: ", "FAILED", False)
                                            End Try

                                            ' After this logging, fOldExchangeLookupMethod decides
                                            ' how the Exchange sender becomes an SMTP address.
                                            ' When set, fnGetSMTPAddress resolves the address
                                            ' string through a new item. Otherwise
                                            ' fnGetSMTPAddress2 reads the item's Sender entry.
                                            Try
                                                DebugGenerator("mailitem sender is EX: ", mailItem.SenderName.ToString, False)
                                            Catch ex As Exception
                                                DebugGenerator("mailitem mailItem.SenderName.ToString: ", "FAILED", False)
                                            End Try

                                            'Bug #45, issue #25. Suitable solution may only be to use one Lookup method based on Exchange Service Pack
                                            If fOldExchangeLookupMethod = True Then
                                                '2003 method.
                                                strEmailFrom = fnGetSMTPAddress(mailItem.SenderEmailAddress.ToString)
                                            Else
                                                'Outlook 2010 method
                                                strEmailFrom = fnGetSMTPAddress2(mailItem)
                                            End If

                                        Else
                                            ' For a sender that is not of type "EX", the stored
                                            ' sender address is used as it is.
                                            Try
                                                DebugGenerator("mailitem sender is NOT EX: ", mailItem.SenderEmailType.ToString, False)
                                            Catch ex As Exception
                                                DebugGenerator("mailitem NOT EX mailItem.SenderEmailType.ToString: ", "FAILED", False)
                                            End Try
                                            Try
                                                DebugGenerator("mailitem sender is something else: ", mailItem.SenderEmailAddress.ToString, False)
                                            Catch ex As Exception
                                                DebugGenerator("mailitem NOT EX mailItem.SenderEmailAddress.ToString: ", "FAILED", False)
                                            End Try
                                            ' If SenderEmailAddress is Nothing, ToString throws,
                                            ' and the sender is sent as "".
                                            Try
                                                strEmailFrom = mailItem.SenderEmailAddress.ToString
                                            Catch ex As Exception
                                                strEmailFrom = ""
                                            End Try
                                        End If

                                        DebugGenerator("strEmailFrom Complete: ", "True", True)

                                        'Retrieve list of email address for TO and CC fields
                                        '----------------------------------------------------------------------------------------------------------------

                                        Dim strRecipientsTo As String = ""
                                        Dim strRecipientsCC As String = ""

                                        ' Recipients are gathered in two layers of Try. A failure
                                        ' for one recipient skips only that recipient, and a
                                        ' failure of the loop itself keeps what was gathered so
                                        ' far.
                                        If Not mailItem.Recipients Is Nothing Then

                                            DebugGenerator("Mail item recipients found: ", "True", False)

                                            'Loop through the items in the Recipients collection.
                                            Try
                                                Dim cptr_i As Integer
                                                ' Outlook's Recipients collection is 1-based, so the
                                                ' loop runs from 1 to Count inclusive.
                                                For cptr_i = 1 To mailItem.Recipients.Count
                                                    DebugGenerator("Mail Recipients.Count: ", mailItem.Recipients.Count.ToString, False)
                                                    Dim recipient As Outlook.Recipient = CType(mailItem.Recipients.Item(cptr_i), Outlook.Recipient)
                                                    DebugGenerator("recipient As Outlook.Recipient: ", "True", False)

                                                    If Not recipient Is Nothing Then

                                                        DebugGenerator("recipient Is Not Nothing: ", "True", False)

                                                        'Get the email address, which is stored as Property Schema PR_ADDRESS_TYPE.

                                                        Try

                                                            ' Only To and CC recipients are kept. A BCC
                                                            ' recipient matches neither test and is left out of
                                                            ' both lists.
                                                            If recipient.Type = Outlook.OlMailRecipientType.olTo Then

                                                                DebugGenerator("recipient.Type = Outlook.OlMailRecipientType.olTo: ", "True", False)

                                                                ' Exchange entries ("EX") need a lookup to give an
                                                                ' SMTP address. Any other entry type uses the
                                                                ' recipient's Address directly.
                                                                If recipient.AddressEntry.Type = "EX" Then

                                                                    DebugGenerator("recipient.AddressEntry.Type: ", "EX", False)

                                                                    If recipient.AddressEntry.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeDistributionListAddressEntry Then

                                                                        Try
                                                                            ' Reads the property that the debug label calls
                                                                            ' PR_SMTP_ADDRESS_W. If it is missing or not a
                                                                            ' string, TryCast gives Nothing,
                                                                            ' strSMTPAddress.ToString throws, and the Catch
                                                                            ' falls back to the distribution list's primary
                                                                            ' address.
                                                                            Dim strSMTPAddress As String = TryCast(recipient.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x39FE001F"), String)
                                                                            DebugGenerator("PR_SMTP_ADDRESS_W (DIST)", strSMTPAddress.ToString, False)
                                                                            strRecipientsTo = strRecipientsTo & strSMTPAddress & "; "
                                                                        Catch ex As Exception
                                                                            DebugGenerator("PR_SMTP_ADDRESS_W (DIST)", "FAILED", False)
                                                                            ' If this fallback throws too, the error passes to
                                                                            ' the Catch around the whole To/CC test, and this
                                                                            ' recipient is skipped.
                                                                            strRecipientsTo = strRecipientsTo & recipient.AddressEntry.GetExchangeDistributionList().PrimarySmtpAddress.ToString & "; "
                                                                            DebugGenerator("strrecipientsto DIST: ", recipient.AddressEntry.GetExchangeDistributionList().PrimarySmtpAddress.ToString, False)
                                                                        End Try
                                                                    Else

                                                                        Try
                                                                            ' Same property read as for a distribution list;
                                                                            ' when it fails, the Catch asks the Exchange user
                                                                            ' entry for its primary SMTP address instead.
                                                                            Dim strSMTPAddress As String = TryCast(recipient.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x39FE001F"), String)
                                                                            DebugGenerator("PR_SMTP_ADDRESS_W", strSMTPAddress.ToString, False)
                                                                            strRecipientsTo = strRecipientsTo & strSMTPAddress & "; "
                                                                        Catch ex As Exception
                                                                            DebugGenerator("PR_SMTP_ADDRESS_W", "FAILED", False)
                                                                            ' GetExchangeUser gives Nothing for an entry that is
                                                                            ' not an Exchange user. PrimarySmtpAddress then
                                                                            ' throws, and the recipient is dropped through the
                                                                            ' Catch around this test.
                                                                            strRecipientsTo = strRecipientsTo & recipient.AddressEntry.GetExchangeUser().PrimarySmtpAddress & "; "
                                                                            DebugGenerator("strrecipientsto: ", recipient.AddressEntry.GetExchangeUser().PrimarySmtpAddress.ToString, False)
                                                                        End Try

                                                                    End If
                                                                Else

                                                                    DebugGenerator("recipient.AddressEntry.Type: ", recipient.AddressEntry.Type.ToString, False)
                                                                    ' Non-Exchange To recipients add their Address as
                                                                    ' stored, for example an SMTP address typed into the
                                                                    ' message.
                                                                    strRecipientsTo = strRecipientsTo & recipient.Address & "; "
                                                                    DebugGenerator("strrecipientsto: ", recipient.Address.ToString, False)
                                                                End If

                                                            ElseIf recipient.Type = Outlook.OlMailRecipientType.olCC Then

                                                                ' Unlike the To path, the CC path does not try the
                                                                ' property accessor first; it goes straight to the
                                                                ' distribution list or Exchange user lookup.
                                                                DebugGenerator("recipient.Type = Outlook.OlMailRecipientType.olCC: ", "True", False)

                                                                If recipient.AddressEntry.Type = "EX" Then

                                                                    DebugGenerator("recipient.AddressEntry.Type: ", "EX", False)

                                                                    If recipient.AddressEntry.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeDistributionListAddressEntry Then
                                                                        ' A distribution list in CC adds the list's primary
                                                                        ' SMTP address, not the addresses of its members.
                                                                        strRecipientsCC = strRecipientsCC & recipient.AddressEntry.GetExchangeDistributionList().PrimarySmtpAddress & "; "
                                                                        DebugGenerator("strrecipientsto DIST: ", recipient.AddressEntry.GetExchangeDistributionList().PrimarySmtpAddress.ToString, False)
                                                                    Else
                                                                        strRecipientsCC = strRecipientsCC & recipient.AddressEntry.GetExchangeUser().PrimarySmtpAddress & "; "
                                                                        DebugGenerator("strrecipientsto: ", recipient.AddressEntry.GetExchangeUser().PrimarySmtpAddress.ToString, False)
                                                                    End If
                                                                Else

                                                                    DebugGenerator("recipient.AddressEntry.Type: ", recipient.AddressEntry.Type.ToString, False)
                                                                    ' Non-Exchange CC recipients add their Address
                                                                    ' unchanged.
                                                                    strRecipientsCC = strRecipientsCC & recipient.Address & "; "
                                                                    DebugGenerator("strrecipientsto: ", recipient.Address.ToString, False)

                                                                End If

                                                            End If

                                                        Catch ex As Exception

                                                            ' Logs the failure and carries on with the next
                                                            ' recipient, so one bad entry costs only that
                                                            ' address.
                                                            DebugGenerator(ex.ToString, "mailItem.Recipients INNER", True)

                                                        End Try

                                                    End If
                                                Next

                                            Catch ex As Exception

                                                ' An error outside a single recipient ends the
                                                ' gathering; the strings keep whatever addresses
                                                ' were added before it.
                                                DebugGenerator(ex.ToString, "mailItem.Recipients OUTER", True)

                                            End Try

                                        End If

                                        ' The two lists go to the service as gathered, trailing
                                        ' separators included; either may be "".
                                        strEmailTo = strRecipientsTo
                                        strEmailCC = strRecipientsCC

                                        DebugGenerator("strEmailTo and CC done", "True", False)

                                        ' The received time is the date sent to the service for
                                        ' the document.
                                        dtmEmailDate = mailItem.ReceivedTime

                                        ' A received time of 4501-01-01 is replaced with today's
                                        ' date at midnight before upload.
                                        If dtmEmailDate = CDate("4501-01-01") Then

                                            dtmEmailDate = Now.Date
                                        End If

                                        ' The log shows the received time as read from the item,
                                        ' not the replaced value.
                                        DebugGenerator("dtmEmailDate", mailItem.ReceivedTime.ToString, False)

                                        ' Importance is kept as its numeric enum value and
                                        ' narrowed with CInt when passed to the service.
                                        lngEmailPriority = mailItem.Importance
                                        DebugGenerator("lngEmailPriority", mailItem.Importance.ToString, False)

                                        ' Only the presence of attachments is sent; their number
                                        ' and content are not read here.
                                        If mailItem.Attachments.Count > 0 Then

                                            DebugGenerator("Attachments: ", "True", False)
                                            fEmailHasAttachments = True

                                        Else

                                            DebugGenerator("Attachments: ", "False", False)
                                            fEmailHasAttachments = False
                                        End If

                                        '*****************************************************************************************************
                                        ' SaveDocumentByRecordID
                                        '*****************************************************************************************************

                                        If fMultipleItems = True Then

                                            'NEW UDT CODE CHANGE 6
                                            If Microsoft.VisualBasic.Right(mailItem.Parent.folderpath.ToString, 10) = "Sent Items" Then

                                                ' The If above compares the last 10 characters of
                                                ' the item's folder path with "Sent Items". A match
                                                ' takes the sent category; any other folder takes
                                                ' the received one.
                                                DebugGenerator("mailItem.Parent.folderpath.ToString: ", mailItem.Parent.folderpath.ToString, False)
                                                ' A negative category ID is clamped to 0; for
                                                ' example -1 becomes 0, while 7 stays 7. In single
                                                ' mode DocumentCategoryID keeps the value passed in
                                                ' for every item.
                                                DocumentCategoryID = If(SentCategoryID < 0, 0, SentCategoryID)

                                            Else

                                                DebugGenerator("mailItem.Parent.folderpath.ToString: ", mailItem.Parent.folderpath.ToString, False)

                                                DocumentCategoryID = If(ReceivedCategoryID < 0, 0, ReceivedCategoryID)
                                            End If
                                        End If

                                        'Build Filename (with extension) and Descriptor
                                        Try

                                            ' In multiple mode each item's subject becomes its
                                            ' description and, with ".msg" added, its file name;
                                            ' an item with no subject gets an empty description
                                            ' and the name ".msg".
                                            If fMultipleItems = True Then
                                                'Return the mailItem's subject
                                                'Otherwise return a blank description
                                                If IsNothing(mailItem.Subject) = False Then
                                                    strFileDescription = mailItem.Subject
                                                    DebugGenerator("mailItem.Subject: ", mailItem.Subject, False)
                                                Else
                                                    strFileDescription = ""
                                                    DebugGenerator("mailItem.Subject: ", "No subject", False)
                                                End If

                                                ' For example the subject "Re: Q3 plan?" gives "Re:
                                                ' Q3 plan?.msg", and cleaning removes ":" and "?" to
                                                ' give "Re Q3 plan.msg", which is under the
                                                ' 50-character limit.
                                                strFileName = CleanFileName(strFileDescription & ".msg", True, 50)

                                                DebugGenerator("strFileName", strFileName, False)

                                            Else
                                                ' In single mode every item gets the same typed
                                                ' description and file name; for example "
                                                ' Contract.msg" gives the description "Contract" and
                                                ' the name "Contract.msg".
                                                SplitDescription(FileDescription, strFileDescription, strFileName)
                                                DebugGenerator("strFileDescription", strFileDescription, False)
                                                strFileName = CleanFileName(strFileName, True, 50)
                                                DebugGenerator("strFileName: ", strFileName, False)

                                            End If

                                        Catch ex As Exception
                                            DebugGenerator("Msg file creation: ", ex.ToString, True)
                                            ' The error is shown, but the item is still uploaded
                                            ' with the file name and description left over from
                                            ' before.
                                            MessageBox.Show(ex.ToString & "Error: Msg file creation")

                                        End Try

                                    Else
                                        ' Only a mail item gives the details an upload needs, so any other
                                        ' item is not sent and is counted as a failure below.
                                        strBase64 = ""
                                    End If

                                    ' An empty base64 string means the item was not a mail item or
                                    ' could not be saved, and the failure is recorded in the Else
                                    ' branch.
                                    If strBase64 <> "" Then

                                        If checkeditems.Count > 0 Then

                                            DebugGenerator("checkeditems.Count: ", checkeditems.Count.ToString, False)

                                            Dim index As Integer = 0

                                            ' CurrentRecordList is rebuilt for each mail item as
                                            ' comma-joined "TableID:RecordID" pairs, for example
                                            ' "3:101,3:205", and written to disk after that item's
                                            ' uploads.
                                            CurrentRecordList = ""

                                            For Each listviewmessage In checkeditems

                                                Dim strPSDoc As String = ""
                                                ' index counts records from 1 for the status and
                                                ' failure messages.
                                                index = index + 1

                                                DebugGenerator("chkitem: ", "True", False)

                                                ' Each checked row's Tag must hold a NodeData; if
                                                ' the cast fails, the exception is outside the inner
                                                ' Try and ends the whole run through the outer
                                                ' Catch.
                                                itmtag = CType(listviewmessage.Tag, NodeData)
                                                If CurrentRecordList <> "" Then CurrentRecordList &= ","
                                                CurrentRecordList &= itmtag.TableID.ToString & ":" & itmtag.RecordID.ToString
                                                Try
                                                    ' Shows, for example, "Uploading e-mail 2 of 3 to
                                                    ' record 1 of 2 (…)…"; the size passed to
                                                    ' FormattedFileSize is the base64 length, about four
                                                    ' thirds of the .msg file's byte count.
                                                    StatusUpdate("Uploading e-mail " & (i + 1).ToString & " of " & Selection.Count.ToString & " to record " & index.ToString & " of " & checkeditems.Count.ToString & " " & "(" & FormattedFileSize(strBase64.Length) & ")...")
                                                    ' UploadDuration is reset and UploadFileSize set
                                                    ' before the call, so the rate worked out after it
                                                    ' covers only this upload.
                                                    UploadDuration = 0
                                                    UploadFileSize = strBase64.Length

                                                    ' The service's reply is kept in strPSDoc; the text
                                                    ' "OK" is the only reply taken as success.
                                                    strPSDoc = objSVC.SaveDocumentByRecordID(
                                                        UserName,
                                                        Password,
                                                        itmtag.RecordID,
                                                        itmtag.TableID,
                                                        strEmailFrom,
                                                        strEmailTo,
                                                        strEmailCC,
                                                        dtmEmailDate,
                                                        CInt(lngEmailPriority),
                                                        fEmailHasAttachments,
                                                        DocumentCategoryID,
                                                        ClientPublish,
                                                        AgentPublish,
                                                        strFileName,
                                                        strFileDescription,
                                                        strBase64)

                                                    ' If UploadDuration is still 0 after the call, the
                                                    ' divisor falls back to 1000; for example 40000
                                                    ' characters then give a rate of 40.
                                                    UploadRate = UploadFileSize / If(UploadDuration = 0, 1000, UploadDuration)
                                                    Try
                                                        ' SavePath is joined by plain concatenation, so it
                                                        ' must already end with a path separator; write
                                                        ' errors are ignored so the upload goes on.
                                                        File.WriteAllText(SavePath & "uploadrate.dat", UploadRate.ToString)
                                                    Catch
                                                    End Try
                                                    ' UploadFileSize is set to -1 once this upload is
                                                    ' finished.
                                                    UploadFileSize = -1

                                                    DebugGenerator("objSVC txtUserName: ", UserName, False)
                                                    ' The password is never written to the log; only a
                                                    ' mask is.
                                                    DebugGenerator("objSVC txtPassword: ", "*******", False)
                                                    DebugGenerator("objSVC itmtag.RecordID: ", itmtag.RecordID.ToString, False)
                                                    DebugGenerator("objSVC itmtag.tableid: ", itmtag.TableID.ToString, False)

                                                Catch ex As Exception
                                                    ' After an exception strPSDoc is still "", so the
                                                    ' check below records this record as a failed
                                                    ' upload.
                                                    DebugGenerator("Error: SaveDocumentByRecordID: ", ex.ToString, True)
                                                End Try

                                                ' Surrounding spaces are ignored, so "OK " also
                                                ' counts as success; any other reply adds a failure
                                                ' line naming the e-mail and record numbers.
                                                If Trim(strPSDoc) <> "OK" Then
                                                    failupload.AppendLine("E-mail " & (i + 1).ToString & " of " & Selection.Count.ToString & " could not be uploaded to record " & index.ToString & " of " & checkeditems.Count.ToString)
                                                End If

                                            Next
                                            Try
                                                ' Written once per mail item, so after the run the
                                                ' file holds the record list of the last item
                                                ' uploaded.
                                                File.WriteAllText(SavePath & "CurrentRecordList.dat", CurrentRecordList)
                                            Catch
                                            End Try

                                            DebugGenerator("Email uploaded: ", (i + 1).ToString, False)

                                            ' The category is added after all of an item's
                                            ' uploads, whether or not each one succeeded.
                                            If Categorize <> "" Then

                                                Try
                                                    ' Categories is read late bound on the selection
                                                    ' element. An empty or DBNull value takes Categorize
                                                    ' alone; otherwise it is joined with a comma, so
                                                    ' "Blue" plus "Filed" gives "Blue,Filed".
                                                    If IsDBNull(Selection.Item(i).categories) OrElse Selection.Item(i).categories = "" Then
                                                        Selection.Item(i).categories = Selection.Item(i).categories & Categorize
                                                    Else
                                                        Selection.Item(i).categories = Selection.Item(i).categories & "," & Categorize
                                                    End If
                                                Catch ex As Exception
                                                    failupload.AppendLine(ex.ToString & "Set category failed for e-mail (" & CStr(i + 1) & ")")
                                                End Try

                                                Try
                                                    ' Save writes the new category back to the item; a
                                                    ' failure here is recorded with the exception text
                                                    ' but does not stop the run.
                                                    Selection.Item(i).save()
                                                Catch ex As Exception
                                                    failupload.AppendLine(ex.ToString & "Saved failed for e-mail (" & CStr(i + 1) & ")")
                                                End Try

                                            End If

                                        End If

                                    Else
                                        ' Reached for non-mail items as well as mail items whose
                                        ' conversion failed, since both leave strBase64 empty.
                                        failupload.AppendLine("Output as Base64 failed for e-mail (" & i + 1 & ")")
                                        DebugGenerator("Email uploaded: ", "Unable to save selected email(" & i + 1 & ") as base 64", True)
                                    End If

                                Next

                                ' Reached after every selected item has been tried; the box below
                                ' reports either all failures collected or success.
                                StatusUpdate("Completed uploading e-mails.")

                                ' Any collected line, whether an upload, conversion, category or
                                ' save failure, turns the summary into a warning.
                                If failupload.ToString() <> "" Then
                                    MessageBox.Show("There were errors sending some or all e-mails to ElraVik. Please see below:" & ControlChars.NewLine & ControlChars.NewLine & failupload.ToString(), "Send to ElraVik Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Else
                                    MessageBox.Show("The selected e-mails have been sent to ElraVik", "Send to ElraVik Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If


                            Else
                                ' The Else of the checked-record test; nothing was uploaded.
                                MessageBox.Show("No records selected")
                                DebugGenerator("No records selected: ", "No records selected", True)
                            End If

                        End If

                    Catch ex As Exception

                        ' The error ends the run; it is shown with the failures collected so far.
                        UploadFileSize = 0
                        ' The outer Catch ends the run: it clears the upload state and shows the
                        ' failures collected before the error, with the error's message added.
                        IsUploading = False

                        DebugGenerator("Error covering whole procedure", ex.Message, True)
                        failupload.AppendLine("Sending stopped: " & ex.Message)
                        MessageBox.Show("There were errors sending some or all e-mails to ElraVik. Please see below:" & ControlChars.NewLine & ControlChars.NewLine & failupload.ToString(), "Send to ElraVik Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    End Try

                End If

            Else

                ' The Else of the description test; the connector is still disposed when the Using
                ' block ends.
                MessageBox.Show("You must enter a file description or check the box to use the subject")
                DebugGenerator("You must enter a file description or check the box to use the subject", "False", True)

            End If

        End Using

        ' Marks the run as finished on the paths that reach the end of the Using block.
        IsUploading = False

    End Sub
#End Region

#Region "Upload helpers"
    ''' <summary>
    ''' Saves the item as a .msg file in the temp folder and returns its bytes in base64, or "" when
    ''' the item cannot be saved or read.
    ''' </summary>
    Public Function EmailToBase64(ByVal objItem As Object) As String
        ' A new GUID in the temp file name keeps separate calls from writing to the same file.
        Dim strTempFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString & ".msg")

        Try
            ' SaveAs is called late bound on Object, so any item with a SaveAs method that accepts
            ' the msg format works; anything else throws and gives "".
            objItem.SaveAs(strTempFile, Outlook.OlSaveAsType.olMSG)
            Return Convert.ToBase64String(File.ReadAllBytes(strTempFile))
        Catch ex As Exception
            DebugGenerator("EmailToBase64", "Error: " & ex.Message, False)
            Return ""
        Finally
            Try
                ' The temp file is deleted in Finally whether reading worked or not; the delete's
                ' own errors are ignored, for example when SaveAs never created the file.
                File.Delete(strTempFile)
            Catch
            End Try
        End Try
    End Function

    ''' <summary>
    ''' The SMTP address of an Exchange address, resolved through a recipient of a new item.
    ''' Returns the address unchanged when it cannot be resolved.
    ''' </summary>
    Public Function fnGetSMTPAddress(ByVal strExchangeAddress As String) As String
        Try
            ' A new mail item is created only to hold a recipient for resolving; it is not saved
            ' or sent here.
            Dim objMail As Outlook.MailItem = Globals.ThisAddIn.Application.CreateItem(Outlook.OlItemType.olMailItem)
            Dim objRecipient As Outlook.Recipient = objMail.Recipients.Add(strExchangeAddress)
            objRecipient.Resolve()
            ' Resolve turns the address into an address entry. GetExchangeUser gives Nothing for
            ' one that is not an Exchange user, and that makes the Catch return the input
            ' unchanged.
            Return objRecipient.AddressEntry.GetExchangeUser().PrimarySmtpAddress
        Catch ex As Exception
            DebugGenerator("fnGetSMTPAddress", "Error: " & ex.Message, False)
            ' The caller then receives the Exchange-form address, not an SMTP one.
            Return strExchangeAddress
        End Try
    End Function

    ''' <summary>
    ''' The SMTP address of the sender: the Exchange user's primary address, otherwise the sender's
    ''' own address. "" when Outlook gives neither.
    ''' </summary>
    Public Function fnGetSMTPAddress2(ByVal objMailItem As Outlook.MailItem) As String
        Try
            ' A Nothing Sender makes the property read below throw, so the function returns "".
            Dim objSender As Outlook.AddressEntry = objMailItem.Sender
            ' Only an Exchange user entry is looked up. A distribution list or any other entry
            ' type falls through to the sender address stored on the item.
            If objSender.AddressEntryUserType = Outlook.OlAddressEntryUserType.olExchangeUserAddressEntry Then
                Return objSender.GetExchangeUser().PrimarySmtpAddress
            End If
            Return objMailItem.SenderEmailAddress
        Catch ex As Exception
            DebugGenerator("fnGetSMTPAddress2", "Error: " & ex.Message, False)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Drops the characters a Windows file name cannot hold and shortens the name to intMaxLength,
    ''' keeping its extension when fKeepExtension is set.
    ''' </summary>
    Public Function CleanFileName(ByVal strFileName As String, ByVal fKeepExtension As Boolean, ByVal intMaxLength As Integer) As String
        ' Keeps characters with code 32 or above that are not one of \ / : * ? " < > |, then
        ' trims; the doubled quote in the literal stands for a single ".
        Dim strClean As String = String.Concat(strFileName.Where(Function(c) AscW(c) >= 32 AndAlso Not "\/:*?""<>|".Contains(c))).Trim

        ' Names at or under the limit come back unchanged; only longer ones are shortened.
        If strClean.Length > intMaxLength Then
            ' Path.GetExtension gives "" for a name without a dot, so the cut below then uses the
            ' whole limit.
            Dim strExtension As String = If(fKeepExtension, Path.GetExtension(strClean), "")
            strClean = Microsoft.VisualBasic.Left(strClean, strClean.Length - strExtension.Length)
            ' For example a 60-character name ending ".msg" with limit 50 loses its extension (56
            ' left), is cut to 46, trimmed, and gets ".msg" back, so the result is at most 50
            ' characters; a limit shorter than the extension makes Left throw.
            strClean = Microsoft.VisualBasic.Left(strClean, intMaxLength - strExtension.Length).Trim & strExtension
        End If

        Return strClean
    End Function

    ''' <summary>
    ''' The description the user typed gives the document's description, and with ".msg" its file
    ''' name; a typed ".msg" is not repeated.
    ''' </summary>
    Public Sub SplitDescription(ByVal strDescription As String, ByRef strFileDescription As String, ByRef strFileName As String)
        ' Trim and EndsWith make " Report.MSG " and "Report" give the same result: description
        ' "Report".
        strFileDescription = strDescription.Trim
        If strFileDescription.ToLower.EndsWith(".msg") Then
            ' Removes the four characters of ".msg" and trims again, so "Report .msg" gives
            ' "Report" and not "Report ".
            strFileDescription = Microsoft.VisualBasic.Left(strFileDescription, strFileDescription.Length - 4).Trim
        End If
        ' The file name always ends in a single ".msg" added here; the caller cleans and shortens
        ' it afterwards.
        strFileName = strFileDescription & ".msg"
    End Sub
#End Region


End Class 'End Class: frmElraVikEmail
