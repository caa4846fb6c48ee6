' Drives the Outlook-hosted form: it loads saved connection settings, fetches lookup lists from
' the web service on a worker thread, searches records, shows the results in an owner-drawn list
' view and hands the selected mail items to an upload thread. BindListsThread fills shared fields
' such as ModuleData, CountryData and CurrentRecordData and sets ListsBound. EnableDisable reads
' ListsBound together with fSetupDone to decide which controls are usable. Settings saved from the
' settings panel are written to files under SavePath, and other handlers in this file read those
' files back. Worker threads receive copies of control values taken on the UI thread, so they
' never touch the controls directly.
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.ComponentModel.Design
Imports System.Xml

Partial Public Class frmElraVikEmail
    Inherits System.Windows.Forms.Form

#Region "Loading"
    ''' <summary>
    ''' Runs on the thread started by BindLists, so it only writes to shared fields and reports
    ''' progress through StatusUpdate. ListsBound ends at 1 on success and -1 on any failure. It
    ''' stays 0 when the URL does not start with lower-case "http", because then no call is made at
    ''' all.
    ''' </summary>
    Public Sub BindListsThread(ByVal URL As String, ByVal UserName As String, ByVal Password As String)
        Dim wsClient As ElraVikConnector

        DebugGenerator("BindListsThread", "Started", True)

        ListsBound = 0
        ' Stays True until the modules reply looks valid, so the Catch below can tell a connection
        ' failure apart from a later failure of one optional call.
        fWebServiceError = True

        wsClient = New ElraVikConnector(URL, objSettings)

        Try
            If Microsoft.VisualBasic.Left(URL, 4) = "http" Then

                If IsCustomClient(URL, "Brivalin") Then
                    BrivalinCustomisation = True
                End If

                Try

                    StatusUpdate("Connecting to ElraVik...")
                    ModuleData = wsClient.ShowModules(UserName, Password)

                    ' A reply that contains a comma counts as a real module list. Any other reply
                    ' is treated as an error message from the server, with "login failed" checked
                    ' first.
                    If ModuleData.Contains(",") Then

                        fWebServiceError = False

                        CountryData = wsClient.ShowCountry(UserName, Password)
                        CategoryData = wsClient.ShowDocumentCategory(UserName, Password)
                        StatusData = wsClient.ShowStatus(UserName, Password, 7)

                        If EmailMerge Then
                            ' Cleared before the call so that, if the call throws, the empty value
                            ' plus fWebServiceError = False makes the Catch show the
                            ' merge-specific message.
                            MergeTemplateData = ""
                            Try
                                DebugGenerator("ShowMergeTemplates", "Trying", False)
                                MergeTemplateData = wsClient.ShowMergeTemplates(UserName, Password)
                                DebugGenerator("ShowMergeTemplates", "OK", False)
                            Catch
                                DebugGenerator("ShowMergeTemplates", "FAILED", False)
                                ' Rethrown so the whole bind fails and ListsBound becomes -1 when
                                ' merging was requested but the server cannot supply templates.
                                Throw
                            End Try
                        End If
                        ' A failure here is only logged, so the lists still count as bound and
                        ' CurrentRecordData keeps whatever value it had before.
                        Try
                            DebugGenerator("ShowCurrentRecord", "Trying", False)
                            CurrentRecordData = wsClient.ShowCurrentRecord(UserName, Password, CurrentRecordList)
                            DebugGenerator("ShowCurrentRecord", "OK", False)
                        Catch
                            DebugGenerator("ShowCurrentRecord", "FAILED", False)
                        End Try

                        ListsBound = 1

                        DebugGenerator("BindListsThread", "OK", False)

                        Try
                            ' Records the time of the last successful bind as a tick count. A
                            ' failed write is ignored and does not affect the bind result.
                            System.IO.File.WriteAllText(SavePath & "pns.dat", Now.Ticks.ToString)
                        Catch ex As Exception

                        End Try

                    Else
                        If ModuleData.ToLower.Contains("login failed") Then
                            StatusUpdate("Unable to connect to ElraVik. Please check your username/password.")
                            DebugGenerator("BindListsThread", "Login Failed", False)
                        Else
                            StatusUpdate("Unable to connect to ElraVik. Unexpected response from server.")
                            ' The logged reply is cut to its first 49 characters.
                            DebugGenerator("BindListsThread", "Unexpected response: " & Microsoft.VisualBasic.Left(ModuleData, 49), False)
                        End If
                        ListsBound = -1

                    End If
                Catch ex As Exception
                    ListsBound = -1
                    If EmailMerge And MergeTemplateData = "" And Not fWebServiceError Then
                        StatusUpdate("Outlook e-mail marging is not available on this ElraVik server. Please login to ElraVik to use e-mail merging from your browser.")
                    Else
                        StatusUpdate("Unable to connect to ElraVik. Please check your settings.")
                    End If
                    DebugGenerator("BindListsThread", "Error: " & ex.Message, False)
                End Try

            End If
        Finally
            ' Runs on every path, including the early skip for a non-http URL, so the connector
            ' created above is always released.
            If Not wsClient Is Nothing Then
                wsClient.Dispose()
            End If
        End Try

        DebugGenerator("BindListsThread", "Completed", False)
    End Sub

    ''' <summary>
    ''' Fills the settings fields from objSettings and restores two cached values from files. It
    ''' then starts a bind only when URL, user name and password are all present.
    ''' </summary>
    Private Sub frmElraVikEmail_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        DebugGenerator("frmElraVikEmail_Load", "Started", True)

        txtURL.Text = objSettings.SystemLocation
        txtUserName.Text = objSettings.UserName
        ' The password box is filled only when the user chose to save the password. Otherwise
        ' fSetupDone below stays False and the settings panel is shown.
        If objSettings.SavePassword Then txtPassword.Text = objSettings.Password
        chkPassword.Checked = objSettings.SavePassword
        txtCategorize.Text = objSettings.Category

        Try
            ' Read errors are ignored, whether the file is missing or its text is not a number.
            ' UploadRate then keeps its previous value, and the same applies to CurrentRecordList
            ' below.
            UploadRate = CLng(System.IO.File.ReadAllText(SavePath & "uploadrate.dat"))
        Catch
        End Try
        Try
            CurrentRecordList = System.IO.File.ReadAllText(SavePath & "CurrentRecordList.dat")
        Catch
        End Try

        Listviewresults.ListViewItemSorter = ColumnSorter
        MergePanel.Visible = EmailMerge

        fSetupDone = txtURL.Text <> "" And txtUserName.Text <> "" And txtPassword.Text <> ""
        ' Controls start disabled, and the panel reflects the setup state before the background
        ' bind begins.
        EnableDisable(False)
        If fSetupDone Then BindLists()

        Dim thUpdateCheck As New System.Threading.Thread(AddressOf UpdateCheckThread)
        ' As a background thread, the update check cannot keep the process alive after the form's
        ' host exits.
        thUpdateCheck.IsBackground = True
        thUpdateCheck.Start()
    End Sub

    ''' <summary>
    ''' Starts BindListsThread on a new thread so the web calls do not block the form.
    ''' </summary>
    Public Sub BindLists()
        Dim myThread As System.Threading.Thread
        ' The settings are read here, on the UI thread, before the new thread starts.
        Dim strURL As String = txtURL.Text, strUserName As String = txtUserName.Text, strPassword As String = txtPassword.Text
        myThread = New System.Threading.Thread(New System.Threading.ThreadStart(Sub()
                                                                                    BindListsThread(strURL, strUserName, strPassword)
                                                                                End Sub))
        myThread.Start()
    End Sub
#End Region

#Region "Settings"
    ''' <summary>
    ''' A URL box that starts with "config:" is read as a command rather than a system location.
    ''' Recognised commands are proxyserver, debugmode=on or off, debugfile, and a generic
    ''' name=value that writes or deletes SavePath\name.cfg.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click

        If txtURL.Text.ToLower.Trim.StartsWith("config:") Then
            If txtURL.Text.ToLower.Trim.EndsWith(":proxyserver") Then
                If frmProxyCredentials.ShowProxyLogin(objSettings.ProxyAuthType,
                                              objSettings.ProxyServer,
                                              objSettings.ProxyUsername,
                                              objSettings.ProxyPassword,
                                              objSettings.ProxyBypassOnLocal) Then
                    ' Settings are written only when the proxy dialog reports that it was
                    ' accepted.
                    objSettings.SaveToFile(SavePath & "settings.xml")
                    MsgBox("Proxy server settings saved", vbInformation, AppTitle)
                End If
            ElseIf txtURL.Text.ToLower.Trim.Contains(":debugmode=") Then
                If txtURL.Text.ToLower.Trim.EndsWith("=on") Then
                    objSettings.Debug = True
                    objSettings.SaveToFile(SavePath & "settings.xml")
                    MsgBox("Debug mode is on", vbInformation, AppTitle)
                Else
                    objSettings.Debug = False
                    objSettings.SaveToFile(SavePath & "settings.xml")
                    MsgBox("Debug mode is off", vbInformation, AppTitle)
                End If
            ElseIf txtURL.Text.ToLower.Trim.EndsWith(":debugfile") Then
                Dim DebugFileName As String = SavePath & "debug.txt"
                If System.IO.File.Exists(DebugFileName) Then
                    ' Opens the debug log with the program the shell associates with .txt files.
                    Process.Start(DebugFileName)
                Else
                    MsgBox("Debug file does not exist!", vbCritical, AppTitle)
                End If
            Else
                Dim FilenameIn As String
                Dim FileContents As String = "off"
                Try
                    ' Skips the seven characters of "config:". For example "config:SearchBoth=on"
                    ' gives the name "SearchBoth" and the value "on", and writes SearchBoth.cfg,
                    ' the file cmdClear_Click checks.
                    FilenameIn = Mid(txtURL.Text, 8)
                    Dim CommandSplit As String()
                    CommandSplit = Split(FilenameIn, "=")
                    If UBound(CommandSplit) > 0 Then
                        FilenameIn = CommandSplit(0)
                        ' With several "=" signs the last part is the value, so "config:a=b=c"
                        ' writes "c" to a.cfg. With no "=" the value stays "off" and the file is
                        ' deleted.
                        FileContents = CommandSplit(UBound(CommandSplit))
                    End If
                    If FileContents.ToLower = "off" Then
                        System.IO.File.Delete(SavePath & FilenameIn & ".cfg")
                        MsgBox(FilenameIn & " is off", vbInformation, AppTitle)
                    Else
                        System.IO.File.WriteAllText(SavePath & FilenameIn & ".cfg", FileContents)
                        MsgBox(FilenameIn & " is " & FileContents, vbInformation, AppTitle)
                    End If
                Catch ex As Exception
                    MsgBox("The setting could not be saved. " & ex.Message, vbCritical, AppTitle)
                End Try
            End If

            ' Puts the saved location back so the command text is never saved as the URL.
            txtURL.Text = objSettings.SystemLocation

            Exit Sub
        End If

        If txtURL.Text <> "" And txtPassword.Text <> "" And txtUserName.Text <> "" Then
            If Not txtURL.Text.ToLower Like "http[:s][/:]/*" Then
                txtURL.Text = "https://" & txtURL.Text
            End If

            ' Rejected here before any settings change, so an invalid location is never saved.
            If Not Uri.IsWellFormedUriString(txtURL.Text, UriKind.Absolute) Then
                MsgBox("'" & txtURL.Text & "' is not a valid system location.", vbCritical, AppTitle)
                Exit Sub
            End If

            If (txtURL.Text.ToLower.Contains("/pages/") = True Or txtURL.Text.ToLower.Contains("/default.aspx") = True) Then
                If Not MsgBox("Are you sure that '" & txtURL.Text & "' is the correct system location?" & vbLf & vbLf & "Tip: The system location is the web address of your firm's ElraVik system with no page name after it." &
                    vbCrLf & vbCrLf & "EXAMPLES" & " 'https://elravik.yourfirm.com'" & vbCrLf & "'https://www.dorvezo.com/TMWebServices/'" & vbCrLf & vbCrLf & "INCORRECT" &
                    " 'https://elravik.yourfirm.com/Pages/Main/MainMenu.aspx'" & vbCrLf & "'https://www.dorvezo.com/TMWebServices/Default.aspx'.", vbYesNo, AppTitle) = MsgBoxResult.Yes Then
                    Exit Sub
                End If
            End If

            If Not Microsoft.VisualBasic.Left(txtURL.Text, 8) = "https://" Then
                If Not MsgBox("The system location is not a secure (https://) URL. " & vbCrLf &
                          "Information sent over the Internet will not be encrypted." & vbCrLf & vbCrLf &
                          "Do you wish to continue?", vbYesNo, "Warning") = vbYes Then
                    Exit Sub
                End If
            End If

            fSetupDone = True
            ' A new or changed location, compared without regard to case, resets the upload rate
            ' to its default and writes it to uploadrate.dat.
            If objSettings.SystemLocation Is Nothing OrElse txtURL.Text.ToLower.Trim <> objSettings.SystemLocation.ToLower Then
                Try
                    UploadRate = 250000 'Default 250KB/s
                    System.IO.File.WriteAllText(SavePath & "uploadrate.dat", UploadRate.ToString)
                Catch
                End Try

            End If

            Try
                ' Emptied on every save, so the next load sends an empty current-record list.
                System.IO.File.WriteAllText(SavePath & "CurrentRecordList.dat", "")
            Catch

            End Try


            objSettings.SystemLocation = txtURL.Text.Trim
            objSettings.UserName = txtUserName.Text
            objSettings.SavePassword = chkPassword.Checked
            objSettings.Password = txtPassword.Text
            objSettings.Category = txtCategorize.Text

            Try
                ' Certain system locations, matched by substring, relabel the record-reference
                ' field as "GRN". An exception here is ignored.
                If InStr(txtURL.Text, "prinetia.com") > 0 Or _
                    InStr(txtURL.Text, "GaldaLor") > 0 Or _
                    InStr(txtURL.Text, "DORRATIX") > 0 Then
                    lblRecordReference.Text = "GRN"
                End If
            Catch ex As Exception

            End Try

            objSettings.SaveToFile(SavePath & "settings.xml")

            sslblStatus.Text = "Settings Saved"

            ' Lists are rebound with the new values, which BindLists reads from the text boxes.
            BindLists()

        Else
            EnableDisable(False)
            MsgBox("Please enter settings before saving", vbExclamation, AppTitle)
        End If


    End Sub

    ''' <summary>
    ''' fIn is the caller's request to enable input. Search controls also require fSetupDone and
    ''' ListsBound = 2, while the send and merge buttons depend only on the checked rows and the
    ''' selected template. fShowSettings forces the settings panel open even after setup.
    ''' </summary>
    Public Sub EnableDisable(ByVal fIn As Boolean, Optional ByVal fShowSettings As Boolean = False)
        Dim fMultipleSelected As Boolean
        Dim ctrl As Control


        ' fMultipleSelected is True when more than one item is selected; that locks category and
        ' description.
        fMultipleSelected = CurrentSelection.Count > 1

        cmdSearch.Enabled = fIn And fSetupDone And ListsBound = 2
        cboDocumentCategory.Enabled = fIn And fSetupDone And ListsBound = 2 And Not fMultipleSelected
        txtFileDescription.ReadOnly = Not (fIn And fSetupDone And ListsBound = 2 And Not fMultipleSelected)
        chkAgent.Enabled = fIn And fSetupDone And ListsBound = 2
        chkClient.Enabled = fIn And fSetupDone And ListsBound = 2
        cmdSendEmail.Enabled = (Listviewresults.CheckedItems.Count > 0)
        cboMergeTemplate.Enabled = True
        ' Merging needs at least one checked result and a selected template.
        cmdMergeEmail.Enabled = (Listviewresults.CheckedItems.Count > 0) And (cboMergeTemplate.SelectedValue IsNot Nothing)

        If Not fSetupDone Or fShowSettings = True Then
            SettingsPanel.Visible = True
        Else
            SettingsPanel.Visible = False
        End If

        ' The settings button is hidden while the panel is open, and Cancel is offered only once a
        ' setup exists to return to.
        cmdSettings.Visible = fSetupDone And Not fShowSettings
        cmdCancel.Visible = fSetupDone
        If fSetupDone Then
            cmdSave.Text = "Save Settings"
        End If

        ' Every control on the record-search tab follows the same condition as cmdSearch.
        For Each ctrl In tab1recordsearch.Controls
            ctrl.Enabled = fIn And fSetupDone And ListsBound = 2
        Next
    End Sub

#End Region

#Region "Searching etc"

    ''' <summary>
    ''' Toggles the search panels. The form is resized to fit: the top panel plus 100 when
    ''' collapsed, or the top panel plus the span of the search fields plus 210 when expanded.
    ''' </summary>
    Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
        If MiddlePanel.Visible = True Then
            MiddlePanel.Visible = False
            RecMiddlePanel.Visible = False
            RecMiddlePanel.BackColor = Color.Transparent
            Me.Height = TopPanel.Height + 100
        Else
            MiddlePanel.Visible = True
            RecMiddlePanel.Visible = True
            RecMiddlePanel.BackColor = Color.White
            Me.Height = TopPanel.Height + (txtotherparty.Top - txtFileRef.Top) + 210

        End If
        Try
            ' Any error while adapting the form to the selected module is ignored, so the toggle
            ' still completes.
            CustomiseSearchFormForModule(cboModule.SelectedValue)
        Catch

        End Try


    End Sub

    ''' <summary>
    ''' Shows the current-record reply cached by BindListsThread. It does nothing unless the reply
    ''' contains a "&lt;record&gt;" element.
    ''' </summary>
    Private Sub ShowCurrentRecordSvc()
        Dim myResponse As String

        sslblStatus.ForeColor = Color.Black

        myResponse = CurrentRecordData

        If InStr(myResponse, "<record>") > 0 Then

            cmdSearch.PerformClick()
            ' Marks the list as showing the current-record view.
            ActiveModule = 7 'Current Record
            Listviewresults.Items.Clear()
            Listviewresults.Columns.Clear()
            LoadData2(myResponse, Listviewresults, False)

            MiddlePanel.SelectedIndex = 1
            ' No image list is set here, so these rows show no logos.
            Listviewresults.SmallImageList = Nothing

            Listviewresults.RedrawItems(0, Listviewresults.Items.Count - 1, True)
            ApplyShading(Listviewresults)

        End If

    End Sub

    ''' <summary>
    ''' Builds the search filters from the form, runs one remote search and loads the reply into
    ''' Listviewresults. Any failure only updates the status text.
    ''' </summary>
    Private Sub cmdsearchrecords_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdsearchrecords.Click
        Dim strCountryID As String = ""
        Dim strActive As String = ""
        Dim strResponse As String

        DebugGenerator("cmdsearchrecords_Click", "Started", True)

        ' Selected countries are joined as a comma-separated list. For example, values 4 and 9
        ' give "4,9", and a DBNull value is skipped.
        For Each objCountry As DataRowView In lbxCountry.SelectedItems
            If Not IsDBNull(objCountry("Value")) Then
                If strCountryID <> "" Then strCountryID &= ","
                strCountryID &= objCountry("Value").ToString
            End If
        Next
        ' "1" active only, "0" inactive only, "" both.
        If radActive.Checked Then
            strActive = "1"
        ElseIf radInactive.Checked Then
            strActive = "0"
        End If

        Try
            StatusUpdate("Searching ElraVik...")
            Using objSVC As New ElraVikConnector(txtURL.Text, objSettings)
                ' The interpolated strings turn a null SelectedValue into an empty string instead
                ' of passing Nothing.
                strResponse = objSVC.RecordSearchV2(txtUserName.Text, txtPassword.Text, txttrademark.Text, $"{cboModule.SelectedValue}", strCountryID,
                                                    txtFileRef.Text, $"{cbostatus.SelectedValue}", txtowner.Text, txtotherparty.Text, txtapplicationno.Text,
                                                    txtregistrationno.Text, txtintclass.Text, txtRecordReference.Text, txtClient.Text, txtAgent.Text, strActive)
            End Using

            MiddlePanel.SelectedIndex = 1
            Listviewresults.Items.Clear()
            Listviewresults.Columns.Clear()
            ' The blank image list is used when logos are off, which keeps row heights consistent.
            Listviewresults.SmallImageList = If(chkImages.Checked, imglistTMLogo, imglistBlank)
            LoadData2(strResponse, Listviewresults, False)

            ' DrawSubItem draws the logos that are in SavePath\pics\.
            If chkImages.Checked Then
                System.IO.Directory.CreateDirectory(SavePath & "pics\")
                For Each objItem As ListViewItem In Listviewresults.Items
                    Dim objTag As NodeData = objItem.Tag
                    ' A logo is fetched only when the row names one and the file is not already
                    ' cached, so repeated searches reuse the files in pics\.
                    If objTag.TMLogo <> "" AndAlso Not System.IO.File.Exists(SavePath & "pics\" & objTag.TMLogo) Then
                        Dim strLogo As String = GetTMLogo(objTag.RecordID, objTag.TableID)
                        If strLogo <> "" Then System.IO.File.Copy(strLogo, SavePath & "pics\" & objTag.TMLogo)
                    End If
                Next
            End If

            ApplyShading(Listviewresults)
        Catch ex As Exception
            StatusUpdate("Unable to search ElraVik. " & ex.Message)
            DebugGenerator("cmdsearchrecords_Click", "Error: " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Copies every control value and the current selection on the UI thread, then starts
    ''' UploadEmailThread with those copies.
    ''' </summary>
    Private Sub cmdSendEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSendEmail.Click
        Dim fClientPublish As Boolean = chkClient.Checked
        Dim fAgentPublish As Boolean = chkAgent.Checked
        Dim strFileDescription As String = txtFileDescription.Text
        Dim strCategorize As String = txtCategorize.Text
        Dim strURL As String = txtURL.Text
        Dim strUserName As String = txtUserName.Text
        Dim strPassword As String = txtPassword.Text
        ' A copy is passed, so changes to CurrentSelection during the upload do not affect the
        ' items being sent.
        Dim objSelection As New List(Of Object)(CurrentSelection)
        Dim intCategoryID As Integer = 0
        ' -1 when the category is not in the list; UploadEmailThread sends 0 then.
        Dim intSentCategoryID As Integer = cboDocumentCategory.FindString("Email Sent")
        Dim intReceivedCategoryID As Integer = cboDocumentCategory.FindString("Email Received")

        If Not IsDBNull(cboDocumentCategory.SelectedValue) AndAlso cboDocumentCategory.SelectedValue IsNot Nothing Then
            intCategoryID = cboDocumentCategory.SelectedValue
        End If
        ' FindString returns an index, which is replaced here by that row's "Value" field, the
        ' category ID the upload sends.
        If intSentCategoryID >= 0 Then intSentCategoryID = cboDocumentCategory.Items(intSentCategoryID)("Value")
        If intReceivedCategoryID >= 0 Then intReceivedCategoryID = cboDocumentCategory.Items(intReceivedCategoryID)("Value")

        cmdSendEmail.Text = "Sending to ElraVik..."
        IsUploading = True

        thUploadEmail = New System.Threading.Thread(Sub() UploadEmailThread(fClientPublish, fAgentPublish, strFileDescription, intCategoryID, strCategorize,
                                                            intSentCategoryID, intReceivedCategoryID, objSelection, strURL, objSettings, strUserName, strPassword))
        thUploadEmail.Start()
    End Sub

    ''' <summary>
    ''' Opens the settings panel and disables the search controls.
    ''' </summary>
    Private Sub cmdSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSettings.Click
        EnableDisable(False, True)

    End Sub

    ''' <summary>
    ''' Closes the settings panel without saving and re-enables input.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        EnableDisable(True)
    End Sub

    ''' <summary>
    ''' Column 0 gets a drawn "select all" check box whose state is read from the header's Tag.
    ''' Other columns use default drawing.
    ''' </summary>
    Private Sub Listviewresults_DrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs) Handles Listviewresults.DrawColumnHeader

        If e.ColumnIndex = 0 Then
            e.DrawText()
            e.DrawBackground()

            Dim fCheckedAll As Boolean = False
            Try
                ' A Tag that cannot be converted to Boolean leaves the box unchecked.
                fCheckedAll = Convert.ToBoolean(e.Header.Tag)
            Catch ex As Exception

            End Try

            CheckBoxRenderer.DrawCheckBox(e.Graphics, _
                                          New Point(e.Bounds.Left + 4, e.Bounds.Top + 4), _
                                          IIf(fCheckedAll, VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
            e.DrawText(TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        Else
            e.DrawDefault = True
        End If

    End Sub

    ''' <summary>
    ''' Draws a cached logo before the text of the third column. This happens only for rows whose
    ''' TableID is one of the four listed values and whose logo file exists in pics\. Every other
    ''' cell uses default drawing.
    ''' </summary>
    Private Sub Listviewresults_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles Listviewresults.DrawSubItem
        Dim myImage As Drawing.Image
        Dim myTag As NodeData
        Dim ImagePath As String

        ImagePath = SavePath & "pics\"
        myTag = e.Item.Tag

        If e.Item.SubItems(2) Is e.SubItem AndAlso _
            myTag.TMLogo <> "" AndAlso _
            {2, 5, 18, 40}.Contains(myTag.TableID) Then

            If Not System.IO.File.Exists(ImagePath & myTag.TMLogo) Then
                e.DrawDefault = True
            Else
                ' Loading from a copy of the bytes in memory keeps the file on disk free of the
                ' lock that Image.FromFile would hold.
                myImage = Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(ImagePath & myTag.TMLogo)))
                e.DrawDefault = False
                e.DrawBackground()
                e.Graphics.DrawImage(myImage, e.SubItem.Bounds.Location)
                Dim objBrush As New SolidBrush(e.SubItem.ForeColor)
                ' The text starts at the logo's right edge, so the two do not overlap.
                e.Graphics.DrawString(e.SubItem.Text, _
                                      e.SubItem.Font, _
                                      objBrush, _
                                     e.SubItem.Bounds.Location.X + myImage.Width, _
                                      e.SubItem.Bounds.Location.Y)
                objBrush.Dispose()
                myImage.Dispose()
            End If
        Else
            e.DrawDefault = True
        End If
    End Sub

    ''' <summary>
    ''' Colours rows alternately: row 0 PowderBlue, row 1 White, row 2 PowderBlue, and so on. Rows
    ''' whose IsCurrentRecord reads as "1" or "true", in any case, are GreenYellow instead.
    ''' </summary>
    Public Sub ApplyShading(ByRef lvMain As ListView)
        Dim nCount As Integer
        Dim objTag As NodeData
        Dim myColour As Color

        For nCount = 0 To lvMain.Items.Count - 1
            objTag = CType(lvMain.Items(nCount).Tag, NodeData)

            myColour = IIf(nCount Mod 2 > 0, Color.White, Color.PowderBlue)

            If {"1", "true"}.Contains($"{objTag.IsCurrentRecord}".ToLower) Then
                myColour = Color.GreenYellow
            End If

            lvMain.Items(nCount).BackColor = myColour
            ' Each sub-item is coloured explicitly, so the whole row shows the same colour.
            For Each lvsi As ListViewItem.ListViewSubItem In lvMain.Items(nCount).SubItems
                lvsi.BackColor = myColour
            Next

        Next

    End Sub

    ''' <summary>
    ''' Refreshes CurrentSelection from the open inspector or from the explorer selection. For a
    ''' single mail item it fills the description and category. With several items both fields are
    ''' locked.
    ''' </summary>
    Public Sub OutlookSelectionChanged()
        Dim myitem As Outlook.MailItem
        Dim lngSentIndex, lngReceivedIndex As Long

        lngSentIndex = cboDocumentCategory.FindString("Email Sent")
        lngReceivedIndex = cboDocumentCategory.FindString("Email Received")

        cmdSendEmail.Enabled = (Listviewresults.CheckedItems.Count > 0)

        If InInspector Then
            If CurrentSelection.Count = 0 Then
                ' In an inspector the selection is filled only once, with the item being viewed.
                CurrentSelection.Add(Globals.ThisAddIn.Application.ActiveInspector.CurrentItem)
            End If
        Else
            UpdateCurrentSelection()
        End If

        If CurrentSelection.Count > 0 Then
            fMultipleItems = (CurrentSelection.Count > 1)
            If Not fMultipleItems Then
                txtFileDescription.Enabled = True
                cboDocumentCategory.Enabled = True

                If TypeOf CurrentSelection(0) Is Outlook.MailItem Then
                    myitem = CurrentSelection(0)
                    ' strEntryID remembers the last item shown, so repeated events for the same
                    ' mail do not overwrite what the user has typed. A missing EntryID is stored
                    ' as a fixed placeholder.
                    If strEntryID = "" OrElse myitem.EntryID <> strEntryID Then

                        strEntryID = IIf(myitem.EntryID Is Nothing, "BLANK EntryID", myitem.EntryID)
                        txtFileDescription.Text = myitem.Subject
                        ' Mail whose folder path ends in "Sent Items" gets the sent category, and
                        ' all other mail gets the received one. If that category is not in the
                        ' list, the index is -1 and the selection is cleared.
                        If Microsoft.VisualBasic.Right(myitem.Parent.folderpath.ToString, 10) = "Sent Items" Then
                            cboDocumentCategory.SelectedIndex = lngSentIndex
                        Else
                            cboDocumentCategory.SelectedIndex = lngReceivedIndex
                        End If
                    End If
                End If
            Else
                txtFileDescription.Enabled = False
                cboDocumentCategory.Enabled = False
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Repaints the search tab after the form is resized.
    ''' </summary>
    Private Sub frmElraVikEmail_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        tab1recordsearch.Refresh()


    End Sub

    ''' <summary>
    ''' Resets the search fields: text boxes are emptied, combo and list boxes go to their first
    ''' entry, and check boxes are cleared.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClear.Click
        Dim ctrl As Control
        For Each ctrl In tab1recordsearch.Controls
            If TypeOf ctrl Is TextBox Then
                CType(ctrl, TextBox).Text = ""
            ElseIf TypeOf ctrl Is ComboBox Then
                CType(ctrl, ComboBox).SelectedIndex = 0
            ElseIf TypeOf ctrl Is ListBox Then
                CType(ctrl, ListBox).SelectedIndex = 0
            ElseIf TypeOf ctrl Is CheckBox Then
                CType(ctrl, CheckBox).Checked = False
            End If
        Next

        ' A SearchBoth.cfg file, written through the "config:" command in cmdSave_Click, makes the
        ' default filter include both active and inactive records.
        If System.IO.File.Exists(SavePath & "SearchBoth.cfg") Then
            radBoth.Checked = True
        Else
            radActive.Checked = True
        End If

        SetComboValue(cboModule, 2)
    End Sub

    ''' <summary>
    ''' Divides the absolute size by 1024 at least once and repeats until it is under 1024. For
    ''' example, 1536 gives 1.5 with suffix index 1, "1.500KB", and 5,000,000 goes to 4882.8 and
    ''' then 4.768, giving "4.768MB".
    ''' </summary>
    Public Function FormattedFileSize(ByVal sizeInBytes As Long) As String
        Dim strSuffixes As String() = {"Oops", "KB", "MB", "GB", "TB", "PB", "EB", "ZB", "YB", "XX"}
        Dim dblSize As Double = Math.Abs(sizeInBytes)
        Dim nIndex As Integer = 0

        Do
            dblSize /= 1024
            nIndex += 1
        Loop While dblSize >= 1024

        Return Format(dblSize, "###,###,##0.000") & strSuffixes(nIndex)
    End Function
End Class
