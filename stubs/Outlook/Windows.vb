' Stand-in for Outlook: its windows. The explorer lists the mailbox's mails (its multi-selection is
' the Explorer's Selection) under the add-in's explorer ribbon and context menus; an inspector shows
' one item (To, CC, BCC, Subject, body, attachments) under the add-in's read or compose ribbon and
' shows it again after each callback. Activating a window makes it the Application's active window.

Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class ExplorerWindow
    Inherits Form

    Private ReadOnly objApplication As Outlook.Application
    Private ReadOnly objExplorer As Outlook.Explorer
    Private ReadOnly objRibbonHost As RibbonHost
    Private fSelectionPending As Boolean = False

    Public ReadOnly Property Ribbon As RibbonBar
    Public ReadOnly Property MailList As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = True, .HideSelection = False}
    Public ReadOnly Property MailMenu As New ContextMenuStrip

    Public Sub New(objApp As Outlook.Application, objHost As RibbonHost)
        objApplication = objApp
        objExplorer = objApp.ActiveExplorer()
        objRibbonHost = objHost
        Text = "Mailbox - Outlook (stand-in)"
        Size = New Size(1100, 650)

        Dim tlsCommands As New ToolStrip With {.Dock = DockStyle.Top}
        Dim btnNewMail As New ToolStripButton("New Mail") With {.Name = "btnNewMail"}
        AddHandler btnNewMail.Click, Sub() CType(objApplication.CreateItem(Outlook.OlItemType.olMailItem), Outlook.MailItem).Display()
        tlsCommands.Items.Add(btnNewMail)

        Dim xRoot As XElement = objRibbonHost.GetCustomUI("Microsoft.Outlook.Explorer")
        Ribbon = New RibbonBar(objRibbonHost, xRoot, objExplorer)
        AddHandler Ribbon.AfterAction, AddressOf RefreshMails

        For Each strColumn As String In {"From", "Subject", "Received", "Folder", "Categories", "Attachments"}
            MailList.Columns.Add(strColumn, If(strColumn = "Subject", 360, 150))
        Next
        AddHandler MailList.SelectedIndexChanged, AddressOf MailList_SelectedIndexChanged
        AddHandler MailList.DoubleClick, Sub() OpenSelected()

        Dim mnuOpen As New ToolStripMenuItem("Open")
        AddHandler mnuOpen.Click, Sub() OpenSelected()
        MailMenu.Items.Add(mnuOpen)
        If xRoot IsNot Nothing Then
            For Each xMenu As XElement In RibbonHost.ElementsNamed(xRoot, "contextMenu")
                For Each xButton As XElement In RibbonHost.ButtonsOf(xMenu)
                    Dim mnuItem As New ToolStripMenuItem(objRibbonHost.LabelOf(xButton, objExplorer), objRibbonHost.ImageOf(xButton, objExplorer, 16)) With {.Name = CStr(xButton.Attribute("id")), .Tag = xButton}
                    AddHandler mnuItem.Click, Sub() Ribbon.RunAction(xButton)
                    MailMenu.Items.Add(mnuItem)
                Next
            Next
        End If
        AddHandler MailMenu.Opening, AddressOf MailMenu_Opening
        MailList.ContextMenuStrip = MailMenu

        Controls.Add(MailList)
        Controls.Add(Ribbon)
        Controls.Add(tlsCommands)
        RefreshMails()
    End Sub

    ''' <summary>Adds mails new in the folders and shows each one's fields again; the selection is left as it is.</summary>
    Public Sub RefreshMails()
        Dim dicShown As New Dictionary(Of Object, ListViewItem)
        For Each lviItem As ListViewItem In MailList.Items
            dicShown(lviItem.Tag) = lviItem
        Next
        For Each objFolder As Outlook.Folder In objApplication.Folders
            ' Only MailItem objects get a row in this stub. Outlook's explorer also lists a
            ' folder's other items, such as meeting requests.
            For Each objMail As Outlook.MailItem In objFolder.Items.OfType(Of Outlook.MailItem)()
                Dim lviItem As ListViewItem = Nothing
                If Not dicShown.TryGetValue(objMail, lviItem) Then
                    lviItem = New ListViewItem(New String() {"", "", "", "", "", ""}) With {.Tag = objMail}
                    MailList.Items.Add(lviItem)
                End If
                lviItem.SubItems(0).Text = objMail.SenderName
                lviItem.SubItems(1).Text = objMail.Subject
                lviItem.SubItems(2).Text = If(objMail.ReceivedTime = #1/1/4501#, "", objMail.ReceivedTime.ToString("yyyy-MM-dd HH:mm"))
                lviItem.SubItems(3).Text = objFolder.Name
                lviItem.SubItems(4).Text = objMail.Categories
                lviItem.SubItems(5).Text = If(objMail.Attachments.Count > 0, objMail.Attachments.Count.ToString(), "")
            Next
        Next
    End Sub

    Private Function SelectedMails() As Object()
        Return MailList.SelectedItems.Cast(Of ListViewItem)().Select(Function(lvi) lvi.Tag).ToArray()
    End Function

    Private Sub OpenSelected()
        For Each objMail As Outlook.MailItem In SelectedMails()
            objMail.Display()
        Next
    End Sub

    ''' <summary>One SelectionChange for a burst of list changes (a shift-click changes several rows).</summary>
    Private Sub MailList_SelectedIndexChanged(sender As Object, e As EventArgs)
        If fSelectionPending Then Exit Sub
        fSelectionPending = True
        BeginInvoke(New MethodInvoker(Sub()
                                          fSelectionPending = False
                                          objExplorer.SetSelection(SelectedMails())
                                      End Sub))
    End Sub

    ''' <summary>Shows the entries of the context menu that fits the selection (one mail, or several) with their current labels and images.</summary>
    Private Sub MailMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim intCount As Integer = MailList.SelectedItems.Count
        If intCount = 0 Then
            e.Cancel = True
            Exit Sub
        End If
        For Each mnuItem As ToolStripItem In MailMenu.Items
            Dim xButton As XElement = TryCast(mnuItem.Tag, XElement)
            If xButton Is Nothing Then Continue For
            ' In this stub, buttons of any contextMenu other than ContextMenuMailItem and
            ' ContextMenuMultipleItems show on every mail selection. Outlook shows such a menu's
            ' entries only where that menu opens, for example ContextMenuFolder on a folder.
            Select Case CStr(xButton.Parent.Attribute("idMso"))
                Case "ContextMenuMailItem" : mnuItem.Visible = (intCount = 1)
                Case "ContextMenuMultipleItems" : mnuItem.Visible = (intCount > 1)
                Case Else : mnuItem.Visible = True
            End Select
            If mnuItem.Visible Then
                mnuItem.Text = objRibbonHost.LabelOf(xButton, objExplorer)
                mnuItem.Image = objRibbonHost.ImageOf(xButton, objExplorer, 16)
            End If
        Next
    End Sub

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        objExplorer.Activate()
        RefreshMails()
    End Sub
End Class

Public Class InspectorWindow
    Inherits Form

    Private ReadOnly objInspector As Outlook.Inspector
    Private ReadOnly objMail As Outlook.MailItem
    Private ReadOnly fCompose As Boolean
    Private fBodyEdited As Boolean = False

    Public ReadOnly Property Ribbon As RibbonBar
    Public ReadOnly Property txtFrom As New TextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
    Public ReadOnly Property txtTo As New TextBox With {.Dock = DockStyle.Fill}
    Public ReadOnly Property txtCC As New TextBox With {.Dock = DockStyle.Fill}
    Public ReadOnly Property txtBCC As New TextBox With {.Dock = DockStyle.Fill}
    Public ReadOnly Property txtSubject As New TextBox With {.Dock = DockStyle.Fill}
    Public ReadOnly Property lstAttachments As New ListBox With {.Dock = DockStyle.Fill, .Height = 48}
    Public ReadOnly Property txtBody As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Both}

    Public Sub New(objWindow As Outlook.Inspector, objHost As RibbonHost)
        objInspector = objWindow
        objMail = TryCast(objWindow.CurrentItem, Outlook.MailItem)
        fCompose = objMail IsNot Nothing AndAlso Not objMail.Sent
        Size = New Size(900, 650)

        Dim tlsCommands As New ToolStrip With {.Dock = DockStyle.Top}
        If fCompose Then
            Dim btnSave As New ToolStripButton("Save") With {.Name = "btnSave"}
            AddHandler btnSave.Click, Sub()
                                          PushEdits()
                                          objMail.Save()
                                          ShowItem()
                                      End Sub
            tlsCommands.Items.Add(btnSave)
        End If
        Dim btnClose As New ToolStripButton("Close") With {.Name = "btnClose"}
        AddHandler btnClose.Click, Sub() Close()
        tlsCommands.Items.Add(btnClose)
        Dim xRoot As XElement = objHost.GetCustomUI(If(fCompose, "Microsoft.Outlook.Mail.Compose", "Microsoft.Outlook.Mail.Read"))
        Ribbon = New RibbonBar(objHost, xRoot, objInspector)
        AddHandler Ribbon.BeforeAction, AddressOf PushEdits
        AddHandler Ribbon.AfterAction, AddressOf ShowItem

        For Each txtField As TextBox In {txtTo, txtCC, txtBCC, txtSubject, txtBody}
            txtField.ReadOnly = Not fCompose
        Next
        AddHandler txtBody.TextChanged, Sub() If txtBody.Focused Then fBodyEdited = True

        Dim tblHeader As New TableLayoutPanel With {.Dock = DockStyle.Top, .ColumnCount = 2, .AutoSize = True}
        tblHeader.ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
        tblHeader.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
        For Each pair In {Tuple.Create("From", CType(txtFrom, Control)), Tuple.Create("To", CType(txtTo, Control)),
                          Tuple.Create("CC", CType(txtCC, Control)), Tuple.Create("BCC", CType(txtBCC, Control)),
                          Tuple.Create("Subject", CType(txtSubject, Control)), Tuple.Create("Attachments", CType(lstAttachments, Control))}
            tblHeader.Controls.Add(New Label With {.Text = pair.Item1, .AutoSize = True, .Anchor = AnchorStyles.Left})
            tblHeader.Controls.Add(pair.Item2)
        Next

        Controls.Add(txtBody)
        Controls.Add(tblHeader)
        Controls.Add(Ribbon)
        Controls.Add(tlsCommands)
        ShowItem()
    End Sub

    ''' <summary>Shows the item's fields as they are now.</summary>
    Public Sub ShowItem()
        If objMail Is Nothing Then
            Text = "Item - Outlook (stand-in)"
            Exit Sub
        End If
        Text = If(objMail.Subject = "", "Untitled", objMail.Subject) & If(fCompose, " - Message", " - Read") & " - Outlook (stand-in)"
        txtFrom.Text = If(objMail.SenderEmailAddress = "", objMail.SenderName, objMail.SenderName & " <" & objMail.SenderEmailAddress & ">")
        txtTo.Text = objMail.To
        txtCC.Text = objMail.CC
        txtBCC.Text = objMail.BCC
        txtSubject.Text = objMail.Subject
        txtBody.Text = objMail.Body.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        txtBody.Select(0, 0)
        fBodyEdited = False
        lstAttachments.Items.Clear()
        For Each objAttachment As Outlook.Attachment In objMail.Attachments
            lstAttachments.Items.Add(objAttachment.DisplayName & " (" & objAttachment.Size & " bytes)")
        Next
    End Sub

    ''' <summary>Hands what the user typed in a compose window to the item.</summary>
    Private Sub PushEdits()
        If Not fCompose Then Exit Sub
        If txtTo.Text <> objMail.To Then objMail.To = txtTo.Text
        If txtCC.Text <> objMail.CC Then objMail.CC = txtCC.Text
        If txtBCC.Text <> objMail.BCC Then objMail.BCC = txtBCC.Text
        objMail.Subject = txtSubject.Text
        If fBodyEdited Then objMail.Body = txtBody.Text
        fBodyEdited = False
    End Sub

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        objInspector.Activate()
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        PushEdits()
        objInspector.Close()
        Ribbon.Dispose()
        MyBase.OnFormClosed(e)
    End Sub
End Class
