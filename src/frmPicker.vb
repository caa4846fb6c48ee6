' Shows a modal picker over the open Outlook mail item that lists either documents linked to a
' server record or email recipients for it, and applies the user's ticked choices to the message.
' When the form is shown, it reads the record identifiers stored on the message, then a worker
' thread fetches the list from the server. If no identifier was found, the worker resolves the
' current record first. A one-second timer polls LoadComplete and fills the list view on the UI
' thread once data arrives. On OK, recipients are appended to the To, CC or BCC field at once.
' Documents are instead downloaded on another worker thread, and a second timer shows its progress
' and closes the form when it ends.
Imports Microsoft.Office.Interop
Public Class frmPicker
    Private Property objSettings As Settings = Globals.ThisAddIn.objSettings
    Private Property AttachedDocumentData As AttachedDocument()
    Private Property EmailRecipientData As EmailRecipient()
    ''' <summary>
    ''' Set by the worker threads and read by tmrLoadPicker_Tick; the list view is only filled once
    ''' this turns True.
    ''' </summary>
    Private Property LoadComplete As Boolean = False
    ''' <summary>
    ''' Zero means no record is known yet, which makes the worker threads ask the server for the
    ''' current record before fetching data.
    ''' </summary>
    Private Property RecordID As Integer = 0
    Private Property TableID As Integer = 0
    Private Property RecordOwnerID As Integer = 0
    ''' <summary>
    ''' Selects the behaviour throughout the form: "AttachedDocuments", "EmailRecipientsTo",
    ''' "EmailRecipientsCC" or "EmailRecipientsBCC"; any other value leaves the form idle.
    ''' </summary>
    Public Property PickMode As String = ""
    Public Property CurrentMessage As Outlook.MailItem = Nothing
    ''' <summary>
    ''' Written by the download worker and read by tmrDownload_Tick; returning to False is what
    ''' makes the timer close the form.
    ''' </summary>
    Private Property Downloading As Boolean = False
    Private Property DownloadProgress As String = ""
    ''' <summary>
    ''' Expected to end in a backslash, since "tempdocs\" and "settings.xml" are appended to it
    ''' directly.
    ''' </summary>
    Public Property SavePath As String = Globals.ThisAddIn.SavePath

    ''' <summary>
    ''' The Using block disposes the form as soon as ShowDialog returns, so nothing on the form is
    ''' read after the dialog closes.
    ''' </summary>
    Public Shared Sub DisplayPicker(strPickMode As String)
        Using frmPickerForm As New frmPicker
            frmPickerForm.PickMode = strPickMode
            frmPickerForm.ShowDialog()
        End Using
    End Sub

#Region "Get User Data"
    Public Sub GetAttachedDocumentData()
        'Load the attached document data in a separate thread
        Dim objWorker As New System.Threading.Thread(AddressOf GetAttachedDocumentDataThread)
        objWorker.Start()
    End Sub
    Public Sub GetEmailRecipientData()
        'Load the email recipient data in a separate thread
        Dim objWorker As New System.Threading.Thread(AddressOf GetEmailRecipientDataThread)
        objWorker.Start()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread: it disables OK so a second download cannot be started and starts the
    ''' progress timer before handing the list to a worker thread.
    ''' </summary>
    Public Sub DownloadAttachedDocuments(lstAttachedDocuments As List(Of AttachedDocument))
        btnOK.Enabled = False
        lblDownloadProgress.Visible = True
        lblDownloadProgress.Text = ""
        tmrDownload.Interval = 1000

        tmrDownload.Enabled = True

        'Download the attached documents in a separate thread
        Dim objWorker As New System.Threading.Thread(Sub() DownloadAttachedDocumentsThread(lstAttachedDocuments))
        objWorker.Start()

    End Sub
#End Region

    ''' <summary>
    ''' Each document is cached under tempdocs\&lt;DocumentProfileID&gt;\ and then added to
    ''' CurrentMessage as an attachment. DownloadProgress is cleared after every document, so the
    ''' label restarts with the next message.
    ''' </summary>
    Public Sub DownloadAttachedDocumentsThread(lstAttachedDocuments As List(Of AttachedDocument))
        Downloading = True
        Dim i As Integer = 0
        For Each objAttachedDocument As AttachedDocument In lstAttachedDocuments
            Dim objAttachedDocumentData As New AttachedDocumentData
            i += 1
            DownloadProgress = "Retrieving attached document " & i.ToString & " of " & lstAttachedDocuments.Count.ToString & " from server"
            Dim DocumentFolder As String = SavePath & "tempdocs\" & objAttachedDocument.DocumentProfileID.ToString & "\"
            Dim DocumentPath As String = DocumentFolder & objAttachedDocument.FileName
            ' A file name that resolves outside its own profile folder, such as "..\x.doc", is
            ' logged and skipped without downloading anything.
            If Not IsPathInFolder(DocumentPath, DocumentFolder) Then
                DebugGenerator("DownloadAttachedDocumentsThread", "Error: invalid file name " & objAttachedDocument.FileName, False)
                DownloadProgress = ""
                Continue For
            End If
            Try
                ' A cached copy is reused until the day after its creation has passed. Created
                ' yesterday at 10:00 gives today 10:00, which is not before today's midnight, so
                ' the copy is kept. Created two days ago at 10:00 gives yesterday 10:00, which is
                ' earlier, so the file is fetched again.
                If Not IO.File.Exists(DocumentPath) OrElse DateAdd(DateInterval.Day, 1, IO.File.GetCreationTime(DocumentPath)) < Now.Date Then
                    objAttachedDocumentData.Download(DocumentPath, objAttachedDocument.URI)
                End If
                ' The existence check covers both a fresh download and a reused copy, and also a
                ' download that produced no file.
                If IO.File.Exists(DocumentPath) Then CurrentMessage.Attachments.Add(DocumentPath, , , )
            Catch ex As Exception
                ' An error left on this worker thread would end the host and leave the dialog open,
                ' so it is logged and the next document is taken.
                DebugGenerator("DownloadAttachedDocumentsThread", "Error: " & ex.Message, False)
            End Try
            DownloadProgress = ""
        Next
        Downloading = False
    End Sub

    ''' <summary>
    ''' Both paths are made absolute so that "..", "." and mixed separators are resolved before
    ''' comparing. The folder gets a trailing separator so "12\" cannot match a sibling such as
    ''' "123\". The strict length test rejects a path equal to the folder itself, as from an empty
    ''' file name. Any GetFullPath exception, for example from invalid characters, yields False.
    ''' </summary>
    Private Shared Function IsPathInFolder(strPath As String, strFolder As String) As Boolean
        Try
            Dim strFullFolder As String = IO.Path.GetFullPath(strFolder)
            If Not strFullFolder.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then strFullFolder &= IO.Path.DirectorySeparatorChar
            Dim strFullPath As String = IO.Path.GetFullPath(strPath)
            Return strFullPath.Length > strFullFolder.Length AndAlso strFullPath.StartsWith(strFullFolder, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    Public Sub GetAttachedDocumentDataThread()
        LoadComplete = False
        ' OrElse skips the server lookup when the message already carried a RecordID; otherwise
        ' GetCurrentRecord must succeed, which also sets TableID.
        If RecordID <> 0 OrElse GetCurrentRecord() = True Then
            'Tell routine who called it and that it has started
            DebugGenerator("GetAttachedDocumentDataThread", "Started", True)

            Using objElraVikConnector As New ElraVikConnector(objSettings.SystemLocation, objSettings)
                ' Execute a query only if the first 4 characters of the HTTPReference were http
                If Microsoft.VisualBasic.Left(objSettings.SystemLocation, 4) = "http" Then
                    ' Log the error in the event of an error while getting data
                    Try
                        AttachedDocumentData = objElraVikConnector.GetAttachedDocuments(objSettings.UserName, objSettings.Password, RecordID, TableID)
                        ' Only reached when the call returned without throwing, so a failed query
                        ' leaves LoadComplete False and the timer keeps waiting.
                        LoadComplete = True
                    Catch ex As Exception
                        DebugGenerator("GetAttachedDocumentDataThread", "Error: " & ex.Message, False)
                    End Try
                End If
            End Using

            'Call the action log generator to log completion
            DebugGenerator("GetAttachedDocumentDataThread", "Completed", False)
        End If
    End Sub

    Public Sub GetEmailRecipientDataThread()
        LoadComplete = False
        If RecordID <> 0 OrElse GetCurrentRecord() = True Then
            DebugGenerator("GetEmailRecipientDataThread", "Started", True)
            Using objElraVikConnector As New ElraVikConnector(objSettings.SystemLocation, objSettings)
                ' Execute a query only if the first 4 characters of the HTTPReference were http
                If Microsoft.VisualBasic.Left(objSettings.SystemLocation, 4) = "http" Then
                    ' Log the error in the event of an error while getting data
                    Try
                        EmailRecipientData = objElraVikConnector.GetEmailRecipients(objSettings.UserName, objSettings.Password, RecordID, TableID)
                        LoadComplete = True
                    Catch ex As Exception
                        DebugGenerator("GetEmailRecipientDataThread", "Error: " & ex.Message, False)
                    End Try
                End If
            End Using
        End If
        DebugGenerator("GetEmailRecipientDataThread", "Completed", False)
    End Sub

    ''' <summary>
    ''' Returns True only when the server reports a current record whose recordid, tableid and
    ''' recordownerid are all nonzero. Any exception, including a missing XML node, is logged and
    ''' gives False.
    ''' </summary>
    Public Function GetCurrentRecord() As Boolean
        Dim blnReturn As Boolean = False

        DebugGenerator("GetCurrentRecord", "Started", True)
        Try
            'Try to load the settings from the settings.xml file
            If objSettings.SystemLocation = "" Then
                ' An empty SystemLocation is taken to mean settings were never loaded, so they are
                ' read from settings.xml in SavePath first.
                objSettings.LoadFromFile(SavePath & "settings.xml")
            End If
            If objSettings.SystemLocation <> "" And _
               objSettings.UserName <> "" And _
               objSettings.Password <> "" Then
                Dim strResponseXML As String = ""
                ' Execute a query only if the first 4 characters of the HTTPReference were http
                Using objElraVikConnector As New ElraVikConnector(objSettings.SystemLocation, objSettings)
                    If Microsoft.VisualBasic.Left(objSettings.SystemLocation, 4) = "http" Then
                        strResponseXML = objElraVikConnector.ShowCurrentRecord(objSettings.UserName, objSettings.Password, "")
                        If InStr(strResponseXML, "<record>") > 0 Then
                            Dim XMLDoc As New Xml.XmlDocument
                            ' With no resolver, the XmlDocument does not fetch external DTDs or
                            ' entities referenced by the server's response.
                            XMLDoc.XmlResolver = Nothing
                            XMLDoc.LoadXml(strResponseXML)
                            ' The attribute strings are converted implicitly to Integer; only the
                            ' first record element is used if the response has several.
                            RecordID = XMLDoc.SelectSingleNode("/doc/record[1]/recordid/@value").Value
                            TableID = XMLDoc.SelectSingleNode("/doc/record[1]/tableid/@value").Value
                            RecordOwnerID = XMLDoc.SelectSingleNode("/doc/record[1]/recordownerid/@value").Value
                            If RecordID <> 0 And TableID <> 0 And RecordOwnerID <> 0 Then
                                blnReturn = True
                            End If
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
            DebugGenerator("GetCurrentRecord", "Error: " & ex.Message, False)
        End Try
        DebugGenerator("GetCurrentRecord", "Completed", False)
        Return blnReturn
    End Function

    Public Sub LoadAttachedDocumentList()
        'Add the two Columns on the first Call.
        Dim ColumnFileNameWidth As Integer = CInt(lvPicker.Width * 0.9)
        lvPicker.Columns.Add("File Name", Convert.ToInt32(ColumnFileNameWidth / 100 * 50))
        lvPicker.Columns.Add("Description", Convert.ToInt32(ColumnFileNameWidth / 100 * 50))
        ' Add the retrieved data as a list to the listview
        If Not AttachedDocumentData Is Nothing Then
            For Each objAttachedDocument As AttachedDocument In AttachedDocumentData
                Dim tmpItem As New ListViewItem(New String() {objAttachedDocument.FileName, objAttachedDocument.FileDescription})
                tmpItem.Tag = objAttachedDocument
                lvPicker.Items.Add(tmpItem)
            Next
        End If
    End Sub

    Public Sub LoadEmailRecipientList()
        'Add the three Columns on the first Call.
        Dim ColumnNameWidth As Integer = CInt(lvPicker.Width * 0.9)
        lvPicker.Columns.Add("Name", Convert.ToInt32(ColumnNameWidth / 100 * 40))
        lvPicker.Columns.Add("Role", Convert.ToInt32(ColumnNameWidth / 100 * 20))
        lvPicker.Columns.Add("Email Address", Convert.ToInt32(ColumnNameWidth / 100 * 40))
        ' Add the retrieved data as a list to the listview
        If Not EmailRecipientData Is Nothing Then
            For Each objEmailRecipient As EmailRecipient In EmailRecipientData
                Dim tmpItem As New ListViewItem(New String() {objEmailRecipient.Name, objEmailRecipient.Role, objEmailRecipient.EmailAddress})
                tmpItem.Tag = objEmailRecipient
                lvPicker.Items.Add(tmpItem)
            Next
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Select Case PickMode
            Case "AttachedDocuments"
                ' Keep track of the documents which need to be imported
                Dim lstAttachedDocuments As New List(Of AttachedDocument)
                ' Each item's Tag holds the object it was built from in LoadAttachedDocumentList,
                ' so the checked rows map straight back to documents.
                For Each objItem As ListViewItem In lvPicker.CheckedItems
                    Dim objAttachedDocument As AttachedDocument = objItem.Tag
                    lstAttachedDocuments.Add(objAttachedDocument)
                Next
                ' Retrieve, decompress, import the selected documents
                DownloadAttachedDocuments(lstAttachedDocuments)
            Case "EmailRecipientsTo", "EmailRecipientsCC", "EmailRecipientsBCC"
                Dim strResult As String = ""
                ' The existing field value is kept and the picked recipients are appended to it.
                Select Case PickMode
                    Case "EmailRecipientsTo"
                        strResult = IIf(CurrentMessage.To IsNot Nothing, CurrentMessage.To, "")
                    Case "EmailRecipientsCC"
                        strResult = IIf(CurrentMessage.CC IsNot Nothing, CurrentMessage.CC, "")
                    Case "EmailRecipientsBCC"
                        strResult = IIf(CurrentMessage.BCC IsNot Nothing, CurrentMessage.BCC, "")
                End Select
                For Each objItem As ListViewItem In lvPicker.CheckedItems
                    Dim objEmailRecipient As EmailRecipient = objItem.Tag
                    ' Entries are joined with ";". With To = "a@x" and two rows ticked, the result
                    ' is "a@x;Ann <ann@x>;Bob <bob@x>". With nothing ticked, the field is written
                    ' back unchanged.
                    If strResult <> "" Then strResult &= ";"
                    strResult &= objEmailRecipient.Name & " <" & objEmailRecipient.EmailAddress & ">"
                Next
                Select Case PickMode
                    Case "EmailRecipientsTo"
                        CurrentMessage.To = strResult
                    Case "EmailRecipientsCC"
                        CurrentMessage.CC = strResult
                    Case "EmailRecipientsBCC"
                        CurrentMessage.BCC = strResult
                End Select
                Me.Close()
        End Select
    End Sub

    Private Sub frmPicker_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Initial state
        lblDownloadProgress.Visible = False
        ' The picker always works on the item in the active inspector window, so it expects an
        ' open mail item.
        CurrentMessage = Globals.ThisAddIn.Application.ActiveInspector.CurrentItem
        ' All three reads share one Try, so a failure on RecordID also skips TableID and
        ' RecordOwnerID. RecordID then stays 0 and the worker falls back to GetCurrentRecord.
        Try
            RecordID = CurrentMessage.PropertyAccessor.GetProperty(GetCustomMessageProperty("ElraVik.RecordID"))
            TableID = CurrentMessage.PropertyAccessor.GetProperty(GetCustomMessageProperty("ElraVik.TableID"))
            RecordOwnerID = CurrentMessage.PropertyAccessor.GetProperty(GetCustomMessageProperty("ElraVik.RecordOwnerID"))
        Catch
        End Try

        Select Case PickMode
            Case "AttachedDocuments"
                Me.Text = "Select Attached Documents"
                Me.Icon = My.Resources.attached_documents_icon
                GetAttachedDocumentData()
            Case "EmailRecipientsTo", "EmailRecipientsCC", "EmailRecipientsBCC"
                Me.Text = "Select Email Recipients"
                Me.Icon = My.Resources.email_recipients_icon
                GetEmailRecipientData()
        End Select
        tmrLoadPicker.Interval = 1000
        tmrLoadPicker.Enabled = True
        ' The download timer stays off until OK starts a download; otherwise its tick would see
        ' Downloading False and close the form.
        tmrDownload.Enabled = False
    End Sub

    Private Sub tmrLoadPicker_Tick(sender As Object, e As EventArgs) Handles tmrLoadPicker.Tick
        ' Check if loading is completed
        If LoadComplete = True Then
            ' Stop the timer
            tmrLoadPicker.Enabled = False
            Select Case PickMode
                Case "AttachedDocuments"
                    LoadAttachedDocumentList()
                Case "EmailRecipientsTo", "EmailRecipientsCC", "EmailRecipientsBCC"
                    LoadEmailRecipientList()
            End Select
        End If
    End Sub

    Private Sub tmrDownload_Tick(sender As Object, e As EventArgs) Handles tmrDownload.Tick
        If Downloading Then
            ' While the label still starts with the current message, each tick adds a dot. A new
            ' message replaces the text. An empty DownloadProgress matches any text, so dots keep
            ' being added between documents.
            If Microsoft.VisualBasic.Left(lblDownloadProgress.Text, Len(DownloadProgress)) = DownloadProgress Then
                lblDownloadProgress.Text &= "."
            Else
                lblDownloadProgress.Text = DownloadProgress
            End If
        Else
            ' Downloading returns to False only when the worker has gone through every document,
            ' so the dialog closes by itself after the last attachment.
            tmrDownload.Enabled = False
            Me.Close()
        End If
    End Sub
End Class
