' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook), which cannot be had here.
' Recipients and address entries. Resolve looks a name or address up in the Application's
' AddressBook (Exchange users and distribution lists), else takes an SMTP address from the text.

Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Outlook

    Public Class Recipients
        Implements IEnumerable

        Private ReadOnly objMailItem As MailItem
        Private ReadOnly lstRecipients As New List(Of Recipient)
        Private ReadOnly dicTexts As New Dictionary(Of OlMailRecipientType, String)

        Friend Sub New(objMail As MailItem)
            objMailItem = objMail
        End Sub

        Friend ReadOnly Property Application As Application
            Get
                Return objMailItem.Application
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return lstRecipients.Count
            End Get
        End Property

        ''' <summary>1-based.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Recipient
            Get
                Return lstRecipients(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>A new To recipient with that name or address, not yet resolved.</summary>
        Public Function Add(Name As String) As Recipient
            Dim objRecipient As New Recipient(Me, Name)
            lstRecipients.Add(objRecipient)
            Return objRecipient
        End Function

        Public Sub Remove(Index As Integer)
            lstRecipients.RemoveAt(Index - 1)
        End Sub

        ''' <summary>Resolves every recipient; True when all resolved.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstRecipients.GetEnumerator()
        End Function

        ''' <summary>The text To, CC or BCC was last set to while its recipients are still those it names, else their names joined by "; ".</summary>
        Friend Function NamesOfType(intType As OlMailRecipientType) As String
            Dim strNames As String = String.Join("; ", lstRecipients.Where(Function(r) r.Type = intType).Select(Function(r) r.Name))
            Dim strText As String = Nothing
            If dicTexts.TryGetValue(intType, strText) AndAlso String.Join("; ", SplitNames(strText)) = strNames Then Return strText
            Return strNames
        End Function

        Private Shared Function SplitNames(strNames As String) As IEnumerable(Of String)
            Return If(strNames, "").Split(";"c).Select(Function(p) p.Trim()).Where(Function(p) p <> "")
        End Function

        Friend Function AddressesOfType(intType As OlMailRecipientType) As String
            Return String.Join("; ", lstRecipients.Where(Function(r) r.Type = intType).Select(
                Function(r) If(String.IsNullOrEmpty(r.Address) OrElse r.Name.Contains("<") OrElse r.Address = r.Name, r.Name, r.Name & " <" & r.Address & ">")))
        End Function

        ''' <summary>
        ''' Makes the recipients of this type those named in the text (split at ";"), in its order:
        ''' one already there under the same name is kept as it is, a new one is added and resolved.
        ''' </summary>
        Friend Sub SetNamesOfType(intType As OlMailRecipientType, strNames As String)
            Dim lstOld As List(Of Recipient) = lstRecipients.Where(Function(r) r.Type = intType).ToList()
            lstRecipients.RemoveAll(Function(r) r.Type = intType)
            dicTexts(intType) = If(strNames, "")
            For Each strName As String In SplitNames(strNames)
                Dim objRecipient As Recipient = lstOld.FirstOrDefault(Function(r) String.Equals(r.Name, strName, StringComparison.OrdinalIgnoreCase))
                If objRecipient IsNot Nothing Then
                    lstOld.Remove(objRecipient)
                    lstRecipients.Add(objRecipient)
                Else
                    objRecipient = Add(strName)
                    objRecipient.Type = intType
                    objRecipient.Resolve()
                End If
            Next
        End Sub
    End Class

    Public Class Recipient
        Private ReadOnly objRecipients As Recipients
        Private ReadOnly strName As String

        Friend Sub New(objParent As Recipients, strRecipientName As String)
            objRecipients = objParent
            strName = If(strRecipientName, "")
        End Sub

        ''' <summary>The text it was added with, e.g. "Jane Doe" or "Ann &lt;ann@example.com&gt;".</summary>
        Public ReadOnly Property Name As String
            Get
                Return strName
            End Get
        End Property

        ''' <summary>The entry's address once resolved (for Exchange its X.500 address), else an address written in the name.</summary>
        Public ReadOnly Property Address As String
            Get
                If AddressEntry IsNot Nothing Then Return AddressEntry.Address
                Return ParseAddress(strName)
            End Get
        End Property

        ''' <summary>An OlMailRecipientType value; olTo for a new recipient.</summary>
        Public Property Type As Integer = OlMailRecipientType.olTo

        Public Property AddressEntry As AddressEntry

        Public ReadOnly Property PropertyAccessor As New PropertyAccessor

        ''' <summary>
        ''' Finds the entry in the Application's AddressBook whose name, address or SMTP address the
        ''' recipient names; else an address in the text ("Ann &lt;ann@example.com&gt;") gives an
        ''' SMTP entry. False when neither.
        ''' </summary>
        Public Function Resolve() As Boolean
            If AddressEntry IsNot Nothing Then Return True
            Dim strAddress As String = ParseAddress(strName)
            Dim objApplication As Application = objRecipients.Application
            If objApplication IsNot Nothing Then
                AddressEntry = objApplication.AddressBook.FirstOrDefault(Function(e) e.Matches(strName) OrElse (strAddress <> "" AndAlso e.Matches(strAddress)))
            End If
            If AddressEntry Is Nothing AndAlso strAddress.Contains("@") Then
                Dim strDisplay As String = If(strName.Contains("<"), strName.Substring(0, strName.IndexOf("<"c)).Trim().Trim(""""c), "")
                AddressEntry = New AddressEntry(If(strDisplay = "", strAddress, strDisplay), strAddress)
            End If
            Return AddressEntry IsNot Nothing
        End Function

        Private Shared Function ParseAddress(strText As String) As String
            Dim objMatch As Match = Regex.Match(strText, "<([^>]*)>")
            If objMatch.Success Then Return objMatch.Groups(1).Value.Trim()
            If strText.Contains("@") Then Return strText.Trim()
            Return ""
        End Function
    End Class

    ''' <summary>An address-book entry; this base class is an SMTP one.</summary>
    Public Class AddressEntry
        Public Sub New(Name As String, Address As String)
            Me.Name = Name
            Me.Address = Address
        End Sub

        Public Property Name As String
        Public Property Address As String
        ''' <summary>"SMTP" or "EX".</summary>
        Public Property Type As String = "SMTP"
        Public Property AddressEntryUserType As OlAddressEntryUserType = OlAddressEntryUserType.olSmtpAddressEntry

        ''' <summary>Nothing unless the entry is an Exchange user.</summary>
        Public Overridable Function GetExchangeUser() As ExchangeUser
            Return Nothing
        End Function

        ''' <summary>Nothing unless the entry is an Exchange distribution list.</summary>
        Public Overridable Function GetExchangeDistributionList() As ExchangeDistributionList
            Return Nothing
        End Function

        Friend Overridable Function Matches(strText As String) As Boolean
            Return String.Equals(Name, strText, StringComparison.OrdinalIgnoreCase) OrElse
                String.Equals(Address, strText, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>An Exchange user: Address is its Exchange (X.500) address, PrimarySmtpAddress its SMTP one.</summary>
    Public Class ExchangeUser
        Inherits AddressEntry

        Public Sub New(Name As String, Address As String, PrimarySmtpAddress As String)
            MyBase.New(Name, Address)
            Me.PrimarySmtpAddress = PrimarySmtpAddress
            Type = "EX"
            AddressEntryUserType = OlAddressEntryUserType.olExchangeUserAddressEntry
        End Sub

        Public Property PrimarySmtpAddress As String

        Public Overrides Function GetExchangeUser() As ExchangeUser
            Return Me
        End Function

        Friend Overrides Function Matches(strText As String) As Boolean
            Return MyBase.Matches(strText) OrElse String.Equals(PrimarySmtpAddress, strText, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>An Exchange distribution list: Address is its Exchange (X.500) address, PrimarySmtpAddress its SMTP one.</summary>
    Public Class ExchangeDistributionList
        Inherits AddressEntry

        Public Sub New(Name As String, Address As String, PrimarySmtpAddress As String)
            MyBase.New(Name, Address)
            Me.PrimarySmtpAddress = PrimarySmtpAddress
            Type = "EX"
            AddressEntryUserType = OlAddressEntryUserType.olExchangeDistributionListAddressEntry
        End Sub

        Public Property PrimarySmtpAddress As String

        Public Overrides Function GetExchangeDistributionList() As ExchangeDistributionList
            Return Me
        End Function

        Friend Overrides Function Matches(strText As String) As Boolean
            Return MyBase.Matches(strText) OrElse String.Equals(PrimarySmtpAddress, strText, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Namespace
