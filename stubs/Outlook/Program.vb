' Stand-in for Outlook: the host that loads the add-in. It builds the stand-in Application from
' mailbox.xml, constructs ThisAddIn as VSTO does, starts it, asks it for its ribbon object and shows
' an explorer window; an item the add-in (or the user) displays opens in an inspector window.

Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Main loads the mailbox named by the first argument, or else mailbox.xml beside the program, and
''' hooks ItemDisplay before the add-in starts. It shuts the add-in down only after the explorer
''' window's message loop ends. Application_ItemDisplay keeps one window per Inspector; it replaces
''' a disposed window and drops the entry when that window closes. LoadMailbox reads address-book
''' entries before any folder, so senders and recipients resolve against them. It writes each
''' attachment's text to a file in a fresh temporary folder, under a subfolder named by the folder's
''' item count at that point.
''' </summary>
Public Module Program

    Public Const PR_SMTP_ADDRESS_W As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001F"

    Private objApplication As Outlook.Application
    Private objRibbonHost As RibbonHost
    Private ReadOnly dicInspectorWindows As New Dictionary(Of Outlook.Inspector, InspectorWindow)

    <STAThread>
    Public Sub Main(args As String())
        Application.EnableVisualStyles()
        Dim strMailbox As String = If(args.Length > 0, args(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mailbox.xml"))
        objApplication = LoadMailbox(strMailbox)
        AddHandler objApplication.ItemDisplay, AddressOf Application_ItemDisplay

        Dim objAddIn As New TorteRo.ThisAddIn(New Microsoft.Office.Tools.Outlook.Factory(), objApplication)
        objAddIn.StartAddIn()
        Dim objRibbon = objAddIn.GetRibbonExtensibility()
        objRibbonHost = New RibbonHost(objRibbon)

        Application.Run(New ExplorerWindow(objApplication, objRibbonHost))
        objAddIn.ShutdownAddIn()
    End Sub

    ''' <summary>An item was displayed: its inspector is the active one; show its window (opening one if needed).</summary>
    Private Sub Application_ItemDisplay(objItem As Object)
        Dim objInspector As Outlook.Inspector = objApplication.ActiveInspector()
        Dim frmInspector As InspectorWindow = Nothing
        If Not dicInspectorWindows.TryGetValue(objInspector, frmInspector) OrElse frmInspector.IsDisposed Then
            frmInspector = New InspectorWindow(objInspector, objRibbonHost)
            dicInspectorWindows(objInspector) = frmInspector
            AddHandler frmInspector.FormClosed, Sub() dicInspectorWindows.Remove(objInspector)
            frmInspector.Show()
        End If
        frmInspector.ShowItem()
        frmInspector.Activate()
    End Sub

#Region "mailbox.xml"

    Public Function LoadMailbox(strPath As String) As Outlook.Application
        Dim objApp As New Outlook.Application
        Dim xdoc As XDocument = XDocument.Load(strPath)

        For Each xEntry As XElement In xdoc.Root.Elements("addressBook").Elements()
            Dim strName As String = CStr(xEntry.Attribute("name"))
            Dim strAddress As String = CStr(xEntry.Attribute("address"))
            Dim strSmtp As String = CStr(xEntry.Attribute("smtp"))
            Select Case xEntry.Name.LocalName
                Case "exchangeUser"
                    objApp.AddressBook.Add(New Outlook.ExchangeUser(strName, strAddress, strSmtp))
                Case "distributionList"
                    objApp.AddressBook.Add(New Outlook.ExchangeDistributionList(strName, strAddress, strSmtp))
                Case Else
                    objApp.AddressBook.Add(New Outlook.AddressEntry(strName, strAddress))
            End Select
        Next

        Dim strAttachmentFolder As String = Path.Combine(Path.GetTempPath(), "OutlookStandIn", Guid.NewGuid().ToString("N"))
        For Each xFolder As XElement In xdoc.Root.Elements("folder")
            Dim objFolder As Outlook.Folder = objApp.AddFolder(CStr(xFolder.Attribute("name")))
            For Each xMail As XElement In xFolder.Elements("mail")
                Dim objMail As Outlook.MailItem = objApp.CreateItem(Outlook.OlItemType.olMailItem)
                objMail.Sent = True
                objMail.Sender = FindEntry(objApp, CStr(xMail.Element("from")))
                objMail.Subject = If(CStr(xMail.Element("subject")), "")
                If xMail.Element("htmlBody") IsNot Nothing Then
                    objMail.HTMLBody = xMail.Element("htmlBody").Value
                Else
                    objMail.Body = If(CStr(xMail.Element("body")), "")
                End If
                If xMail.Attribute("received") IsNot Nothing Then
                    objMail.ReceivedTime = Date.Parse(xMail.Attribute("received").Value, Globalization.CultureInfo.InvariantCulture)
                End If
                Select Case If(CStr(xMail.Attribute("importance")), "normal").ToLowerInvariant()
                    Case "low" : objMail.Importance = Outlook.OlImportance.olImportanceLow
                    Case "high" : objMail.Importance = Outlook.OlImportance.olImportanceHigh
                    Case Else : objMail.Importance = Outlook.OlImportance.olImportanceNormal
                End Select
                objMail.Categories = If(CStr(xMail.Attribute("categories")), "")

                For Each xRecipient As XElement In xMail.Elements().Where(Function(x) {"to", "cc", "bcc"}.Contains(x.Name.LocalName))
                    Dim objRecipient As Outlook.Recipient = objMail.Recipients.Add(xRecipient.Value)
                    Select Case xRecipient.Name.LocalName
                        Case "cc" : objRecipient.Type = Outlook.OlMailRecipientType.olCC
                        Case "bcc" : objRecipient.Type = Outlook.OlMailRecipientType.olBCC
                        Case Else : objRecipient.Type = Outlook.OlMailRecipientType.olTo
                    End Select
                    If objRecipient.Resolve() Then
                        objRecipient.PropertyAccessor.SetProperty(PR_SMTP_ADDRESS_W, SmtpAddressOf(objRecipient.AddressEntry))
                    End If
                Next

                For Each xAttachment As XElement In xMail.Elements("attachment")
                    Dim strFile As String = Path.Combine(strAttachmentFolder, objFolder.Items.Count.ToString(), CStr(xAttachment.Attribute("name")))
                    Directory.CreateDirectory(Path.GetDirectoryName(strFile))
                    File.WriteAllText(strFile, xAttachment.Value)
                    objMail.Attachments.Add(strFile)
                Next

                objFolder.AddItem(objMail)
            Next
        Next
        Return objApp
    End Function

    ''' <summary>The address-book entry of that name, else an SMTP entry from "Name &lt;address&gt;".</summary>
    Private Function FindEntry(objApp As Outlook.Application, strText As String) As Outlook.AddressEntry
        If String.IsNullOrWhiteSpace(strText) Then Return Nothing
        strText = strText.Trim()
        Dim objEntry As Outlook.AddressEntry = objApp.AddressBook.FirstOrDefault(Function(e) String.Equals(e.Name, strText, StringComparison.OrdinalIgnoreCase))
        If objEntry IsNot Nothing Then Return objEntry
        Dim intOpen As Integer = strText.IndexOf("<"c)
        If intOpen < 0 Then Return New Outlook.AddressEntry(strText, strText)
        Return New Outlook.AddressEntry(strText.Substring(0, intOpen).Trim(), strText.Substring(intOpen + 1).TrimEnd(">"c).Trim())
    End Function

    Private Function SmtpAddressOf(objEntry As Outlook.AddressEntry) As String
        If objEntry.GetExchangeUser() IsNot Nothing Then Return objEntry.GetExchangeUser().PrimarySmtpAddress
        If objEntry.GetExchangeDistributionList() IsNot Nothing Then Return objEntry.GetExchangeDistributionList().PrimarySmtpAddress
        Return objEntry.Address
    End Function

#End Region

End Module
