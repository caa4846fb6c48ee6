' Runs the ElraVik e-mail form's background polling, its result-list check and sort handling, mail
' merging into Outlook drafts, and the per-module relabelling of the record search tab. A
' repeating timer reports upload progress and finishes setup once ListsBound reaches 1 by building
' the lookup lists and filters. It also shows any newer version that UpdateCheckThread has passed
' over through UpdateFound and objUpdateInfo. Merging calls ElraVikConnector.MergeEmail for each
' checked record and replaces each ##INLINELOGO placeholder with an embedded logo, which GetTMLogo
' caches under SavePath\tempdocs and GetTMLogoSize sizes. The tempdocs cache is deleted when the
' form closes. Choosing a module runs CustomiseSearchFormForModule, which refilters statuses and
' decides which search fields can be used.
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class frmElraVikEmail
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Timer tick that polls shared flags set elsewhere, so upload progress, list setup and update
    ''' prompts all happen on the UI thread. Nothing except the update check runs until fSetupDone
    ''' is set.
    ''' </summary>
    Private Sub tmrUpdateStatus_Tick(sender As Object, e As EventArgs) Handles tmrUpdateStatus.Tick

        If fSetupDone Then
            If IsUploading Then
                ' A negative UploadFileSize means no size is known, so no percentage is shown for
                ' that upload.
                If UploadFileSize > -1 Then
                    If UploadDuration = 0 Then
                        ' On the first tick of an upload, store the current status text as a base,
                        ' so later ticks append one percentage to it instead of stacking several.
                        StatusText = sslblStatus.Text
                    End If

                    ' The interval is in milliseconds, so this adds the elapsed seconds: 0.5 for a
                    ' 500 ms interval, or 5 once the connected state below has set it to 5000.
                    UploadDuration += tmrUpdateStatus.Interval / 1000

                    ' Estimated progress is elapsed time over expected time (size / rate). For
                    ' example, 1,000,000 bytes at a rate of 100,000 per second is expected to take
                    ' 10 s, so after 4 s this gives 40.
                    Dim dblProgress As Double = Math.Round((UploadDuration / (UploadFileSize / UploadRate)) * 100)
                    ' Capped at 99 so the estimate never claims completion before the upload
                    ' actually ends.
                    If dblProgress > 99 Then dblProgress = 99

                    sslblStatus.Text = StatusText + " " + dblProgress.ToString + "%"

                End If
            Else
                ' Restores the caption once no upload is running. Listviewresults_ItemCheck only
                ' updates the buttons while the caption has exactly this text.
                If Not cmdSendEmail.Text = "Send Email to ElraVik" Then cmdSendEmail.Text = "Send Email to ElraVik"
            End If

            ' ListsBound works as a small state flag: -1 means binding failed, 1 means the lists
            ' are ready to build, and 2 means setup is finished, so the build below runs only
            ' once.
            Select Case ListsBound
                Case -1
                    ' Clearing fSetupDone stops all further setup and progress handling in this
                    ' tick handler.
                    fSetupDone = False
                    EnableDisable(True, False)
                Case 1

                    ' These run while ListsBound is still 1. FilterMergeTemplates and FilterStatus
                    ' only do work when ListsBound > 0, so they must come before the flag moves to
                    ' 2.
                    BuildModulesSvc()
                    BuildCountrySvc()
                    BuildCategorySvc()
                    BuildStatusSvc("")
                    FilterMergeTemplates()
                    FilterStatus()

                    ' Moving to 2 makes every later tick fall through to Case Else, so the lists
                    ' are not rebuilt.
                    ListsBound = 2
                    EnableDisable(True, False)

                    ShowCurrentRecordSvc()
                    sslblStatus.Text = "Connected"
                    ' After setup the tick only needs to poll occasionally, so it slows to every 5
                    ' seconds. This also makes each later upload tick add 5 seconds.
                    tmrUpdateStatus.Interval = 5000

                    OutlookSelectionChanged()

                Case Else
            End Select
        End If

        'Check for new versions of ElraVik For Outlook
        If UpdateFound Then
            ' Reset first so the prompt is shown once for each update that UpdateCheckThread
            ' reports.
            UpdateFound = False

            ' If skipversion.dat is missing or unreadable, the catch leaves this at "0", so any
            ' reported version is offered.
            Dim VersionNo As String = "0"
            Try
                VersionNo = System.IO.File.ReadAllText(SavePath & "skipversion.dat").Trim
            Catch

            End Try

            ' A version the user chose to skip is stored in skipversion.dat, so only versions
            ' beyond it reach the dialog.
            If objUpdateInfo.VersionNo > VersionNo Then
                Dim intResult As Integer = frmAutoUpdate.DisplayUpdateInfo(objUpdateInfo, "ElraVik for Outlook")
                ' The result decides what is saved: -1 writes 0 to updatecheck.cfg, which makes
                ' UpdateCheckThread exit at once from then on. A result of 0 records this version
                ' as skipped. Any other result saves nothing.
                If intResult = -1 Then
                    'Don't check again
                    System.IO.File.WriteAllText(SavePath & "updatecheck.cfg", 0)
                ElseIf intResult = 0 Then
                    'Will update manually
                    System.IO.File.WriteAllText(SavePath & "skipversion.dat", objUpdateInfo.VersionNo)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the update page unless SavePath\updatecheck.cfg holds 0. A version newer than the one in
    ''' AppTitle is handed to tmrUpdateStatus_Tick through objUpdateInfo and UpdateFound.
    ''' </summary>
    Private Sub UpdateCheckThread()
        Try
            ' A config file holding 0 turns update checks off completely. The file is written by
            ' tmrUpdateStatus_Tick when the user declines further checks.
            If File.Exists(SavePath & "updatecheck.cfg") AndAlso File.ReadAllText(SavePath & "updatecheck.cfg").Trim = "0" Then Exit Sub

            Dim objAutoUpdate As New AutoUpdate
            If File.Exists(SavePath & "UpdateCheckURL.cfg") Then
                ' An optional URL in UpdateCheckURL.cfg replaces the checker's default source.
                objAutoUpdate.UpdateCheckURL = File.ReadAllText(SavePath & "UpdateCheckURL.cfg").Trim
            End If

            Dim objInfo As UpdateInfo = objAutoUpdate.Check(objSettings)
            ' The current version is the text after the last "v" in AppTitle, so a title ending "
            ' v2.1" gives "2.1". With no "v", InStrRev returns 0 and the whole title is compared.
            If objInfo IsNot Nothing AndAlso objInfo.VersionNo > Mid(AppTitle, InStrRev(AppTitle, "v") + 1) Then
                ' objUpdateInfo is set before UpdateFound, so the timer never sees the flag
                ' without the data it needs.
                objUpdateInfo = objInfo
                UpdateFound = True
            End If
        Catch ex As Exception
            ' Failures are only logged, and no update is reported for this run.
            DebugGenerator("UpdateCheckThread", "Error: " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the item's checked state changes, so CheckedItems still holds the old
    ''' count and PlusMinus adjusts it. For example, unchecking the only checked item gives 1 + -1 =
    ''' 0, which disables both buttons.
    ''' </summary>
    Private Sub Listviewresults_ItemCheck(Sender As Object, e As ItemCheckEventArgs) Handles Listviewresults.ItemCheck
        If cmdSendEmail.Text = "Send Email to ElraVik" Then
            Dim PlusMinus As Integer
            If e.NewValue = CheckState.Checked Then
                PlusMinus = 1
            Else
                PlusMinus = -1
            End If

            cmdSendEmail.Enabled = Listviewresults.CheckedItems.Count + PlusMinus > 0
            ' Merging also needs a chosen template, while plain sending only needs a checked
            ' record.
            cmdMergeEmail.Enabled = Listviewresults.CheckedItems.Count + PlusMinus > 0 And cboMergeTemplate.SelectedValue IsNot Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds CurrentSelection from the items currently selected in Outlook's active explorer,
    ''' replacing whatever it held before.
    ''' </summary>
    Public Sub UpdateCurrentSelection()
        Dim oSelection As Outlook.Selection = Globals.ThisAddIn.Application.ActiveExplorer.Selection
        CurrentSelection.Clear()


        For Each oItem As Object In oSelection
            CurrentSelection.Add(oItem)
        Next

    End Sub

    Public Sub FilterMergeTemplates()
        ' Does nothing until the lists have been bound (ListsBound 1 or 2).
        If ListsBound > 0 Then
            'Get module from form and call BuildMergeTemplateSvc
            Dim strModule As String = ""
            ' Any failure reading the selection is ignored, and an empty module name is passed
            ' instead.
            Try
                If cboModule.SelectedItem IsNot Nothing Then
                    strModule = cboModule.GetItemText(cboModule.SelectedItem)
                End If
            Catch

            End Try

            ' Passes the module's display text, not its value, to choose which merge templates are
            ' listed.
            BuildMergeTemplateSvc(strModule)

        End If
    End Sub

    Public Sub FilterStatus()
        If ListsBound > 0 Then
            'Get module from form and call BuildStatusSvc
            Dim strModule As String = ""
            Try
                If cboModule.SelectedItem IsNot Nothing Then
                    ' Module value 7 is handled the same as no selection, so BuildStatusSvc gets
                    ' an empty module name. That is the module CustomiseSearchFormForModule treats
                    ' as Matters.
                    If cboModule.SelectedValue <> 7 Then
                        strModule = cboModule.GetItemText(cboModule.SelectedItem)
                    End If
                End If
            Catch

            End Try

            BuildStatusSvc(strModule)

        End If
    End Sub

    ''' <summary>
    ''' Creates one Outlook draft for each checked record from the chosen merge template. Records
    ''' that fail are collected into a single message shown at the end rather than stopping the
    ''' loop.
    ''' </summary>
    Private Sub cmdMergeEmail_Click(sender As Object, e As EventArgs) Handles cmdMergeEmail.Click
        Dim strErrorTotal As String = ""

        If Listviewresults.CheckedItems.Count < 1 Then
            MsgBox("You must select at least one record.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, AppTitle)
            Exit Sub
        End If

        ' The template's SelectedValue is the template key later passed to MergeEmail, so it must
        ' be present and non-empty.
        If cboMergeTemplate.SelectedValue Is Nothing OrElse cboMergeTemplate.SelectedValue.ToString = "" Then
            MsgBox("You must select a template.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, AppTitle)
            Exit Sub
        End If

        StatusUpdate("Generating merged emails...")

        For Each lvItem As ListViewItem In Listviewresults.CheckedItems

            'Do the merge...
            Dim mergedEmail As MergedEmail
            ' Each list item's Tag carries the record, table and owner IDs that the merge needs.
            Dim NodeDetails As NodeData = lvItem.Tag

            ' A new connector is opened and disposed for each record, using the URL and
            ' credentials currently on the form.
            Using objSVC As New ElraVikConnector(txtURL.Text, objSettings)
                mergedEmail = objSVC.MergeEmail(txtUserName.Text, txtPassword.Text, NodeDetails.RecordID, NodeDetails.TableID, NodeDetails.RecordOwnerID, cboMergeTemplate.SelectedValue)
            End Using

            If mergedEmail.Success Then
                'Create mail and display to user.
                Dim objMail As Outlook.MailItem = olApp.Application.CreateItem(Outlook.OlItemType.olMailItem)


                'with attachments and inline pictures
                objMail.Subject = mergedEmail.Subject
                ' The merged body may contain ##INLINELOGO placeholders. The loop below replaces
                ' them one at a time, either with an embedded logo or with nothing.
                objMail.HTMLBody = mergedEmail.Body

                ' The logo is fetched once per record, before the loop, and reused for every
                ' placeholder. An empty result means no image is embedded.
                Dim strFileName As String = GetTMLogo(NodeDetails.RecordID, NodeDetails.TableID)

                'attach the file to the Outlook e-mail and set the Content Id on the attachment
                Dim NextInstance As Integer = InStr(objMail.HTMLBody, "##INLINELOGO", CompareMethod.Text)
                ' Counter caps the loop at 50 passes. This also ends it if a pass leaves the text
                ' found by InStr in the body.
                Dim Counter As Integer = 0

                Do While NextInstance > 0 And Counter < 50
                    ' "##INLINELOGO" is 12 characters long, so the search for the closing "##"
                    ' starts just after it.
                    Dim NextImagePlaceholderEnd As Integer = InStr(NextInstance + 12, objMail.HTMLBody, "##", CompareMethod.Text)
                    Dim ImagePlaceHolder As String = "##INLINELOGO##"
                    ' The default longest side in pixels, used when the placeholder gives no
                    ' usable size.
                    Dim MaxSize As Integer = 200
                    ' A closing "##" within 30 characters marks a sized placeholder. Otherwise the
                    ' plain "##INLINELOGO##" text is what gets replaced.
                    If NextImagePlaceholderEnd > NextInstance And NextImagePlaceholderEnd - (NextInstance + 12) < 30 Then
                        ' Takes the whole placeholder, including the closing "##". For
                        ' "##INLINELOGO150##" at position 1, the end is found at 16, so the length
                        ' is 16 - 1 + 2 = 17.
                        ImagePlaceHolder = Mid(objMail.HTMLBody, NextInstance, NextImagePlaceholderEnd - NextInstance + 2)

                        ' Drops the 12-character prefix and the 2-character suffix. From the
                        ' 17-character example this takes 3 characters, "150".
                        Dim strSize As String = Mid(ImagePlaceHolder, 13, Len(ImagePlaceHolder) - 14)
                        ' Keeps digits only, so "##INLINELOGO:150##" also gives 150.
                        strSize = Trim$(Regex.Replace(strSize, "[^0-9]", ""))

                        ' TryParse sets MaxSize to 0 when it fails, so the default is put back
                        ' explicitly.
                        If Not Integer.TryParse(strSize, MaxSize) Then MaxSize = 200
                    End If

                    ' A logo is embedded only for table IDs 2, 5, 18, 26 and 40, and only when
                    ' GetTMLogo returned a file. For any other table the placeholder is simply
                    ' removed.
                    If {2, 5, 18, 26, 40}.Contains(NodeDetails.TableID) AndAlso strFileName <> "" Then

                        ' Each placeholder gets a new GUID content ID and its own attachment, so
                        ' two placeholders embed the same file twice.
                        Dim cid As String = System.Guid.NewGuid().ToString()

                        objMail.Attachments.Add(strFileName, Outlook.OlAttachmentType.olEmbeddeditem, _
                                                            objMail.Body.Length, Type.Missing)
                        ' The newest attachment is the one just added. Setting the MAPI attachment
                        ' content-ID property to the GUID lets the cid: image source below resolve
                        ' to it.
                        objMail.Attachments(objMail.Attachments.Count).PropertyAccessor.SetProperty _
                                  ("http://schemas.microsoft.com/mapi/proptag/0x3712001E", cid)


                        'replace the placeholder with an <IMG> that points to the Content Id value
                        Dim strImg As String = "<img src=""cid:" & cid & """ " & GetTMLogoSize(strFileName, MaxSize) & ">"

                        ' Start 1 and Count 1 replace only the first case-insensitive match, so
                        ' each pass of the loop consumes exactly one placeholder.
                        objMail.HTMLBody = Replace(objMail.HTMLBody, ImagePlaceHolder, strImg, 1, 1, CompareMethod.Text)

                    Else
                        objMail.HTMLBody = Replace(objMail.HTMLBody, ImagePlaceHolder, "", 1, 1, CompareMethod.Text)

                    End If

                    ' The body has changed, so the search starts again from the beginning.
                    NextInstance = InStr(objMail.HTMLBody, "##INLINELOGO", CompareMethod.Text)
                    Counter += 1
                Loop

                objMail.Importance = Outlook.OlImportance.olImportanceNormal

                ' Stores the record's IDs on the message as properties named through
                ' GetCustomMessageProperty.
                objMail.PropertyAccessor.SetProperty(GetCustomMessageProperty("ElraVik.RecordID"), NodeDetails.RecordID)
                objMail.PropertyAccessor.SetProperty(GetCustomMessageProperty("ElraVik.TableID"), NodeDetails.TableID)
                objMail.PropertyAccessor.SetProperty(GetCustomMessageProperty("ElraVik.RecordOwnerID"), NodeDetails.RecordOwnerID)

                ' Displayed without a modal wait, so the loop goes on and several drafts can be
                ' open at once.
                objMail.Display(False)

                ' A failure to activate the ribbon tab is ignored, and the draft stays open.
                Try
                    Globals.ThisAddIn.SolutionRibbon.ActivateTab("tabElraVik")
                Catch
                End Try

            Else
                If strErrorTotal <> "" Then
                    strErrorTotal += vbCrLf & vbCrLf
                End If
                ' lvItem.Index is the item's zero-based position in the whole list, while the
                ' total is the number of checked items.
                strErrorTotal += "Could not merge selected record " & lvItem.Index.ToString & " of " & Listviewresults.CheckedItems.Count.ToString() & vbCrLf
                strErrorTotal += "ERROR: " & mergedEmail.ErrorMsg

            End If
        Next

        ' This status is set even when some records failed. Those failures are reported in the
        ' message box that follows.
        StatusUpdate("Merged emails have been generated")

        If strErrorTotal <> "" Then
            strErrorTotal = "Some records were not merged successfully:" & vbCrLf & vbCrLf & strErrorTotal
            MsgBox(strErrorTotal, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, AppTitle)

        End If
    End Sub

    ''' <summary>
    ''' Returns the local path of a record's logo document, downloading it into SavePath\tempdocs
    ''' when needed. It returns an empty string when the system location is not http-based, no
    ''' suitable document exists, the path check fails or any error occurs.
    ''' </summary>
    Public Function GetTMLogo(RecordID As Integer, TableID As Integer) As String
        DebugGenerator("GetTMLogo", "Starting", True)

        Dim strFileName As String = ""

        Using objSVC As New ElraVikConnector(objSettings.SystemLocation, objSettings)
            If Microsoft.VisualBasic.Left(objSettings.SystemLocation, 4) = "http" Then
                Try
                    Dim strUploadedFileName As String = ""
                    Dim AttachedDocs As AttachedDocument() = objSVC.GetAttachedDocuments(objSettings.UserName, objSettings.Password, RecordID, TableID)

                    ' Only the first document with DocumentProfileID 0 is used. The loop exits
                    ' after it whether or not a file results.
                    For Each myDoc As AttachedDocument In AttachedDocs

                        If myDoc.DocumentProfileID = 0 Then
                            Dim strBaseFolder As String = Path.GetFullPath(SavePath & "tempdocs\" & myDoc.DocumentProfileID.ToString & "\")
                            ' GetFullPath resolves any "..", so the prefix check below sees the
                            ' real target folder.
                            Dim strDocumentFile As String = Path.GetFullPath(strBaseFolder & myDoc.FileName.Replace("/", "\"))

                            ' Stops with an empty result if the document's file name would resolve
                            ' outside tempdocs\0.
                            If Not strDocumentFile.StartsWith(strBaseFolder, StringComparison.OrdinalIgnoreCase) Then
                                DebugGenerator("GetTMLogo", "Error: document file name is outside the documents folder", False)
                                Exit For
                            End If

                            'Process the file
                            If Not File.Exists(strDocumentFile) OrElse DateAdd(DateInterval.Day, 1, File.GetCreationTime(strDocumentFile)) < Now.Date Then
                                'Start by Downloading
                                Dim objAttachedDocument As New AttachedDocumentData
                                ' A cached copy is reused until the day after it was created has
                                ' passed. A file created at 10:00 on day D gives D+1 10:00, which
                                ' is only earlier than Now.Date from day D+2, so it is downloaded
                                ' again then.
                                objAttachedDocument.Download(strDocumentFile, myDoc.URI)
                            End If

                            ' The path is returned only if the file exists after any download
                            ' attempt.
                            If File.Exists(strDocumentFile) Then
                                strFileName = strDocumentFile
                            End If
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    ' Errors are logged and an empty path is returned. An empty path makes
                    ' cmdMergeEmail_Click remove the placeholder.
                    DebugGenerator("GetTMLogo", "Error: " & ex.Message, False)
                End Try

            End If
        End Using

        Return strFileName
    End Function

    ''' <summary>
    ''' Builds HTML width and height attributes that scale the image so its longer side equals
    ''' MaxSize, keeping the aspect ratio. It returns an empty string if the file cannot be loaded
    ''' as a bitmap.
    ''' </summary>
    Public Function GetTMLogoSize(FileName As String, MaxSize As Integer) As String
        Dim strSizeAttributes As String = ""
        Try
            Dim img As New System.Drawing.Bitmap(FileName)
            Dim ratio As Double = 0.0F

            ' A square image takes the Height branch. Either branch gives the same ratio.
            If img.Width > img.Height Then
                ratio = MaxSize / img.Width
            Else
                ratio = MaxSize / img.Height
            End If

            ' Int truncates the result. For example, a 400×100 image with MaxSize 150 gives ratio
            ' 0.375, so 150×37.5 becomes width 150 and height 37. A smaller image is scaled up,
            ' since the ratio can be above 1.
            Dim width As Integer = Int(img.Width * ratio)
            Dim height As Integer = Int(img.Height * ratio)
            ' Disposed before returning, so the file is not held open while Outlook attaches it.
            img.Dispose()

            strSizeAttributes = "width=""" & width.ToString() & """ height=""" & height.ToString() & """"

        Catch ex As Exception

        End Try

        Return strSizeAttributes
    End Function

    ''' <summary>
    ''' Applies one module's search-form layout. ActiveModule is taken from the combo box itself,
    ''' not from the argument.
    ''' </summary>
    Sub CustomiseSearchFormForModule(intModuleID As Integer)

        ActiveModule = cboModule.SelectedValue

        ' Statuses are refiltered before the layout changes, so the status list matches the new
        ' module.
        FilterStatus()

        ' Each case sets every label caption and enabled state, so switching modules fully
        ' replaces the previous layout.
        Select Case intModuleID
            Case 1
                'Companies
                lblowner.Text = "Owner"
                txtowner.Enabled = False

                lblClient.Text = "Client"
                txtClient.Enabled = False

                lblAgent.Text = "Agent"
                txtAgent.Enabled = False

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Company Name"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Company Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 2
                'Trademarks
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Trademark"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = True

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = True

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = True

            Case 3
                'Licensing
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = True

                lblCountry.Text = "Primary Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Trademark"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = False

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "Territory"
                txtintclass.Enabled = True

            Case 4
                'Correspondence
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "IP Rights in Dispute/Trademark"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Opposition Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 5
                'Trademark Searches
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Search Service"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Trademark Searched"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = False

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 7
                'Matters
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Trademark / Matter"
                txttrademark.Enabled = True

                lblstatus.Text = "Status"
                cbostatus.Enabled = True

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = True

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = True

            Case 9
                'Others
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Matter"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 18
                'Patent
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Title"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Serial Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Patent Number"
                txtregistrationno.Enabled = True

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 23
                'Domain Names
                lblowner.Text = "Registrant"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Registrar"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Domain Name"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = False

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 26
                'Designs
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Registered Design"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = True

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 37
                'Customs Recordals
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country of Recordation"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Matter/Trademark"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Recordation Number"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

            Case 40
                'Copyrights
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = False

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Title of Work"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "ISBN"
                txtapplicationno.Enabled = True

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False


            ' Any module ID without its own case gets this layout.
            Case Else
                'Use Trademark Presets
                lblowner.Text = "Owner"
                txtowner.Enabled = True

                lblClient.Text = "Client"
                txtClient.Enabled = True

                lblAgent.Text = "Agent"
                txtAgent.Enabled = True

                lblotherparty.Text = "Other Party"
                txtotherparty.Enabled = True

                lblCountry.Text = "Country"
                lbxCountry.Enabled = True

                lbltrademark.Text = "Matter/Trademark"
                txttrademark.Enabled = True

                lblstatus.Text = "Trademark Status"
                cbostatus.Enabled = False

                lblapplicationno.Text = "Application Number"
                txtapplicationno.Enabled = False

                lblregistrationno.Text = "Registration Number"
                txtregistrationno.Enabled = False

                lblintclass.Text = "International Classes"
                txtintclass.Enabled = False

        End Select

        ' Only the direct children of the tab are checked. Each TextBox's label is then searched
        ' for recursively.
        For Each oControl As Control In tab1recordsearch.Controls

            ' Only TextBox controls are matched, so labels of other control types keep the state
            ' set above.
            If TypeOf (oControl) Is Windows.Forms.TextBox Then
                Dim oTextbox As TextBox = oControl
                ' The label name comes from replacing the first three characters of the TextBox
                ' name with "lbl". For example, txtowner maps to lblowner.
                Dim strLabel As String = "lbl" & Mid(oTextbox.Name, 4)
                Dim oLabels() As Control = tab1recordsearch.Controls.Find(strLabel, True)
                If oLabels.Length > 0 Then
                    If oTextbox.Enabled Then
                        oLabels(0).Enabled = True
                        oLabels(0).ForeColor = Drawing.SystemColors.ControlText
                    Else
                        oLabels(0).Enabled = False
                        oLabels(0).ForeColor = Drawing.SystemColors.ControlDark
                    End If
                End If
            End If
        Next

        ' Only whether SearchBoth.cfg exists matters. Its contents are never read.
        If File.Exists(SavePath & "SearchBoth.cfg") Then
            radBoth.Checked = True
        Else
            radActive.Checked = True
        End If

    End Sub

    Private Sub cboModule_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboModule.SelectedValueChanged
        Try
            ' Any failure converting the value or applying the layout is ignored, leaving the form
            ' as it was.
            CustomiseSearchFormForModule(CInt(cboModule.SelectedValue))
        Catch
            'Do nothing
        End Try
    End Sub

    Private Sub Listviewresults_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles Listviewresults.ColumnClick

        ' A click on column 0 toggles check-all instead of sorting.
        If e.Column = 0 Then

            Dim fCheckedAll As Boolean
            Try
                ' The column Tag holds the last check-all state. On the first click the Tag is
                ' Nothing, Convert.ToBoolean returns False, and every item gets checked.
                fCheckedAll = Convert.ToBoolean(Listviewresults.Columns(e.Column).Tag)
            Catch ex As Exception

            End Try
            Listviewresults.Columns(e.Column).Tag = (Not fCheckedAll)

            ' Each change here raises Listviewresults_ItemCheck, which keeps the send and merge
            ' buttons in step.
            For Each oListItem As ListViewItem In Listviewresults.Items
                oListItem.Checked = (Not fCheckedAll)
            Next

            Listviewresults.Invalidate()

        Else
            ' Determine if clicked column is already the column that is being sorted.
            If (e.Column = ColumnSorter.Column) Then
                ' Reverse the current sort direction for this column.
                If (ColumnSorter.Order = SortOrder.Ascending) Then
                    ColumnSorter.Order = SortOrder.Descending
                Else
                    ColumnSorter.Order = SortOrder.Ascending
                End If
            Else
                ' Set the column number that is to be sorted; default to ascending.
                ColumnSorter.Column = e.Column
                ColumnSorter.Order = SortOrder.Ascending
            End If

            ' Perform the sort with these new sort options.
            Listviewresults.Sort()
        End If
    End Sub

    Private Sub Listviewresults_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles Listviewresults.DrawItem
    End Sub

    Private Sub frmElraVikEmail_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Deletes the logo cache recursively, so GetTMLogo downloads again in the next
            ' session. Failures are ignored, for example when the folder was never created.
            System.IO.Directory.Delete(SavePath & "tempdocs", True)
        Catch
        End Try
    End Sub

End Class
