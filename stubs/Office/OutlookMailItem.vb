' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook), which cannot be had here.
' A mail item kept in memory: its fields, recipients, attachments and MAPI properties. SaveAs
' writes its headers and body to a text file; Display opens an inspector on it through its
' Application.

Imports System.Text
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook

    Public Class MailItem
        Private strBody As String = ""
        Private strHTMLBody As String = ""

        Public Sub New()
            Recipients = New Recipients(Me)
        End Sub

        Public Property Application As Application
            Get
                Return objApplication
            End Get
            Friend Set(value As Application)
                objApplication = value
            End Set
        End Property
        Private objApplication As Application

        ''' <summary>The folder the item is in (a new item's is Drafts); its FolderPath is e.g. \\Mailbox\Inbox.</summary>
        Public Property Parent As Object
            Get
                Return objParent
            End Get
            Friend Set(value As Object)
                objParent = value
            End Set
        End Property
        Private objParent As Object

        ''' <summary>Nothing until the item is saved or filed in a folder.</summary>
        Public Property EntryID As String
            Get
                Return strEntryID
            End Get
            Friend Set(value As String)
                strEntryID = value
            End Set
        End Property
        Private strEntryID As String

        Public Property Subject As String = ""

        ''' <summary>The plain-text body. Setting it replaces the HTML body with the same text.</summary>
        Public Property Body As String
            Get
                Return strBody
            End Get
            Set(value As String)
                strBody = If(value, "")
                strHTMLBody = "<html><body>" & System.Net.WebUtility.HtmlEncode(strBody).Replace(vbCrLf, vbLf).Replace(vbLf, "<br>" & vbCrLf) & "</body></html>"
            End Set
        End Property

        ''' <summary>The HTML body. Setting it replaces the plain-text body with its text.</summary>
        Public Property HTMLBody As String
            Get
                Return strHTMLBody
            End Get
            Set(value As String)
                strHTMLBody = If(value, "")
                strBody = HtmlToText(strHTMLBody)
            End Set
        End Property

        ''' <summary>The To recipients' names: the text last set while they are still those it names, else the names joined by "; ". Setting it makes the To recipients those of the text, split at ";" (one already there under the same name is kept, a new one is resolved).</summary>
        Public Property [To] As String
            Get
                Return Recipients.NamesOfType(OlMailRecipientType.olTo)
            End Get
            Set(value As String)
                Recipients.SetNamesOfType(OlMailRecipientType.olTo, value)
            End Set
        End Property

        Public Property CC As String
            Get
                Return Recipients.NamesOfType(OlMailRecipientType.olCC)
            End Get
            Set(value As String)
                Recipients.SetNamesOfType(OlMailRecipientType.olCC, value)
            End Set
        End Property

        Public Property BCC As String
            Get
                Return Recipients.NamesOfType(OlMailRecipientType.olBCC)
            End Get
            Set(value As String)
                Recipients.SetNamesOfType(OlMailRecipientType.olBCC, value)
            End Set
        End Property

        ''' <summary>The sender's entry: an AddressEntry for SMTP, an ExchangeUser for Exchange.</summary>
        Public Property Sender As AddressEntry

        Public ReadOnly Property SenderName As String
            Get
                Return If(Sender Is Nothing, "", Sender.Name)
            End Get
        End Property

        ''' <summary>The SMTP address, or for an Exchange sender its Exchange (X.500) address.</summary>
        Public ReadOnly Property SenderEmailAddress As String
            Get
                Return If(Sender Is Nothing, "", Sender.Address)
            End Get
        End Property

        ''' <summary>"SMTP" or "EX".</summary>
        Public ReadOnly Property SenderEmailType As String
            Get
                Return If(Sender Is Nothing, "", Sender.Type)
            End Get
        End Property

        ''' <summary>1 January 4501 when the item was never received, as Outlook reports a missing date.</summary>
        Public Property ReceivedTime As Date = #1/1/4501#

        Public Property Importance As OlImportance = OlImportance.olImportanceNormal

        Public Property Categories As String = ""

        ''' <summary>True for a received or sent mail (it opens in a read window), False for one being written.</summary>
        Public Property Sent As Boolean

        Public ReadOnly Property Saved As Boolean
            Get
                Return fSaved
            End Get
        End Property
        Private fSaved As Boolean

        Public ReadOnly Property Recipients As Recipients

        Public ReadOnly Property Attachments As New Attachments

        Public ReadOnly Property PropertyAccessor As New PropertyAccessor

        ''' <summary>Keeps the item: it gets an EntryID and is filed in its folder.</summary>
        Public Sub Save()
            If TypeOf Parent Is Folder Then
                DirectCast(Parent, Folder).AddItem(Me)
            ElseIf String.IsNullOrEmpty(EntryID) Then
                EntryID = NewEntryID()
            End If
            fSaved = True
        End Sub

        ''' <summary>
        ''' Writes the item to the file: headers (From, To, CC, BCC, Subject, Date, Importance,
        ''' Categories), a blank line and the body; as .msg also each attachment in base64. olHTML
        ''' writes the HTML body alone.
        ''' </summary>
        Public Sub SaveAs(Path As String, Optional Type As Object = Nothing)
            Dim intType As Integer = OlSaveAsType.olMSG
            If Type IsNot Nothing AndAlso Not TypeOf Type Is System.Reflection.Missing Then intType = CInt(Type)

            If intType = OlSaveAsType.olHTML Then
                File.WriteAllText(Path, HTMLBody, Encoding.UTF8)
                Exit Sub
            End If

            Dim sbText As New StringBuilder
            sbText.AppendLine("From: " & SenderName & If(SenderEmailAddress <> "", " <" & SenderEmailAddress & ">", ""))
            sbText.AppendLine("To: " & Recipients.AddressesOfType(OlMailRecipientType.olTo))
            sbText.AppendLine("CC: " & Recipients.AddressesOfType(OlMailRecipientType.olCC))
            sbText.AppendLine("BCC: " & Recipients.AddressesOfType(OlMailRecipientType.olBCC))
            sbText.AppendLine("Subject: " & Subject)
            If ReceivedTime <> #1/1/4501# Then sbText.AppendLine("Date: " & ReceivedTime.ToString("r"))
            sbText.AppendLine("Importance: " & Importance.ToString().Replace("olImportance", ""))
            sbText.AppendLine("Categories: " & Categories)
            For Each objAttachment As Attachment In Attachments
                sbText.AppendLine("Attachment: " & objAttachment.FileName & " (" & objAttachment.Size & " bytes)")
            Next
            sbText.AppendLine()
            sbText.AppendLine(Body)

            If intType = OlSaveAsType.olMSG OrElse intType = OlSaveAsType.olMSGUnicode Then
                For Each objAttachment As Attachment In Attachments
                    sbText.AppendLine()
                    sbText.AppendLine("--Attachment: " & objAttachment.FileName)
                    sbText.AppendLine(Convert.ToBase64String(objAttachment.Data, Base64FormattingOptions.InsertLineBreaks))
                Next
            End If

            File.WriteAllText(Path, sbText.ToString(), Encoding.UTF8)
        End Sub

        ''' <summary>Opens an inspector on the item, makes it active and hands the item to the host (Application.ItemDisplay). Never modal here.</summary>
        Public Sub Display(Optional Modal As Object = Nothing)
            If objApplication Is Nothing Then Throw New InvalidOperationException("The item belongs to no Application.")
            objApplication.DisplayItem(Me)
        End Sub

        Friend Shared Function NewEntryID() As String
            Return Guid.NewGuid().ToString("N").ToUpperInvariant()
        End Function

        Private Shared Function HtmlToText(strHtml As String) As String
            Dim strText As String = Regex.Replace(strHtml, "<(style|script|head)[^>]*>.*?</\1\s*>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            strText = Regex.Replace(strText, "\r?\n", " ")
            strText = Regex.Replace(strText, "<br\s*/?>|</p\s*>|</div\s*>|</tr\s*>|</h\d\s*>", vbCrLf, RegexOptions.IgnoreCase)
            strText = Regex.Replace(strText, "<[^>]*>", "")
            Return System.Net.WebUtility.HtmlDecode(strText).Trim()
        End Function
    End Class

    ''' <summary>MAPI properties by schema name. GetProperty throws for one never set, as Outlook does.</summary>
    Public Class PropertyAccessor
        Private ReadOnly dicProperties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Function GetProperty(SchemaName As String) As Object
            Dim objValue As Object = Nothing
            If Not dicProperties.TryGetValue(SchemaName, objValue) Then
                Throw New System.Runtime.InteropServices.COMException("The property """ & SchemaName & """ is unknown or cannot be found.")
            End If
            Return objValue
        End Function

        Public Sub SetProperty(SchemaName As String, Value As Object)
            dicProperties(SchemaName) = Value
        End Sub
    End Class

    Public Class Attachments
        Implements IEnumerable

        Private ReadOnly lstAttachments As New List(Of Attachment)

        Public ReadOnly Property Count As Integer
            Get
                Return lstAttachments.Count
            End Get
        End Property

        ''' <summary>1-based.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Attachment
            Get
                Return lstAttachments(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Attaches the file at Source: its name and bytes are read now.</summary>
        Public Function Add(Source As Object, Optional Type As Object = Nothing, Optional Position As Object = Nothing, Optional DisplayName As Object = Nothing) As Attachment
            Dim strPath As String = CStr(Source)
            Dim objAttachment As New Attachment(Path.GetFileName(strPath), File.ReadAllBytes(strPath))
            If IsGiven(Type) Then objAttachment.Type = CType(CInt(Type), OlAttachmentType)
            If IsGiven(Position) Then objAttachment.Position = CInt(Position)
            If IsGiven(DisplayName) Then objAttachment.DisplayName = CStr(DisplayName)
            lstAttachments.Add(objAttachment)
            objAttachment.Index = lstAttachments.Count
            Return objAttachment
        End Function

        Public Sub Remove(Index As Integer)
            lstAttachments.RemoveAt(Index - 1)
            For i As Integer = 0 To lstAttachments.Count - 1
                lstAttachments(i).Index = i + 1
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstAttachments.GetEnumerator()
        End Function

        Private Shared Function IsGiven(objValue As Object) As Boolean
            Return objValue IsNot Nothing AndAlso Not TypeOf objValue Is System.Reflection.Missing
        End Function
    End Class

    Public Class Attachment
        Friend Sub New(strFileName As String, bytData As Byte())
            FileName = strFileName
            DisplayName = strFileName
            Data = bytData
        End Sub

        Public ReadOnly Property FileName As String
        Public Property DisplayName As String
        Public Property Type As OlAttachmentType = OlAttachmentType.olByValue
        Public Property Position As Integer

        ''' <summary>1-based position in the item's Attachments.</summary>
        Public Property Index As Integer
            Get
                Return intIndex
            End Get
            Friend Set(value As Integer)
                intIndex = value
            End Set
        End Property
        Private intIndex As Integer

        ''' <summary>The attached file's bytes.</summary>
        Public ReadOnly Property Data As Byte()

        Public ReadOnly Property Size As Integer
            Get
                Return Data.Length
            End Get
        End Property

        Public ReadOnly Property PropertyAccessor As New PropertyAccessor
    End Class

End Namespace
