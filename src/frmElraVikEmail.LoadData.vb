Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.ErrObject
Imports Microsoft.Office.Tools.Ribbon.ControlImageType

Partial Public Class frmElraVikEmail
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the columns for the detected record type, then adds one checkable row per record in
    ''' strData. A row is emitted only when an intclasses element is read, so every other field of a
    ''' record must come before its intclasses, and a record without one never appears. Columns are
    ''' only added, never cleared, so the list must have no columns on entry or the new headers land
    ''' after the old ones and row values no longer line up. Malformed XML throws from LoadXml
    ''' before any column is added.
    ''' </summary>
    Public Sub LoadData2(ByVal strData As String,
    ByRef lvResults As ListView,
    ByVal fShowBlank As Boolean)
        Dim RecordID As String = "", Trademark As String = "", RecordRef As String = ""
        Dim intRecCount As Integer = 0
        Dim ModuleName As String = "", RecordRefLbl As String
        Dim Country As String = "", FileReference As String = "", Status As String = "", DateOfSearch As String = ""
        Dim OwnerName As String = "", ClientName As String = "", Agent As String = "", OtherParty As String = ""
        Dim ApplicationNo As String = "", RegistrationNo As String = "", IntClasses As String = "", TableID As String = "", TrademarkLogo As String = "", RecordOwnerID As String = "", NextDeadline As String = ""
        Dim NextDeadlineColIdx As Integer = 0
        Dim IsCurrentRecord As String = String.Empty
        Dim CurrRecXMLDoc = New XmlDocument

        Dim objItem As ListViewItem
        Dim intCount As Integer
        ' Starts at the current module, so zero records or a failed table lookup keep that
        ' module's layout.
        Dim tableCurrRec As Int32 = ActiveModule

        'TM Columns------------------------------------------------
        'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef 
        Dim objNodeData As NodeData

        ' With no resolver, LoadXml does not fetch external DTDs or entities named in the server
        ' data.
        CurrRecXMLDoc.XmlResolver = Nothing
        CurrRecXMLDoc.LoadXml(strData)
        Try
            'Check if Count = 1
            'Identify the tableid when the selected record(s) are from the same table
            'Check if all the selected record(s) are from the same table
            'Force the table to be 7 if the selected record(s) are from different tables
            If CurrRecXMLDoc.SelectNodes("/doc/record").Count = 1 Then
                ' A missing or non-numeric tableid throws into the empty Catch, leaving
                ' tableCurrRec and ActiveModule unchanged.
                tableCurrRec = CInt(CurrRecXMLDoc.SelectSingleNode("/doc/record[1]/tableid/@value").Value)
                ActiveModule = tableCurrRec
            ElseIf CurrRecXMLDoc.SelectNodes("/doc/record").Count > 1 Then
                ' If a later record fails inside the loop, tableCurrRec already holds the first
                ' record's table, but ActiveModule is not updated.
                tableCurrRec = CInt(CurrRecXMLDoc.SelectSingleNode("/doc/record[1]/tableid/@value").Value)
                For i = 2 To CurrRecXMLDoc.SelectNodes("/doc/record").Count
                    ' The attribute string is converted to a number for this comparison, so a
                    ' non-numeric value throws into the Catch.
                    If CurrRecXMLDoc.SelectSingleNode("/doc/record[" & i & "]/tableid/@value").Value <> tableCurrRec Then
                        tableCurrRec = 7
                        Exit For
                    End If
                Next
                ActiveModule = tableCurrRec
            End If
        Catch
        End Try

        'Update record ref label on the listview
        RecordRefLbl = "Record Ref."
        Try
            ' Any of the three substrings in the server URL switches the reference header to GRN,
            ' since InStr returns 0 when a substring is absent. Widths and row placement do not
            ' depend on this header text.
            If InStr(txtURL.Text, "records-portal.example") > 0 Or InStr(txtURL.Text, "DevHost01") > 0 Or InStr(txtURL.Text, "GIPM") > 0 Then
                RecordRefLbl = "GRN"
            End If
        Catch ex As Exception
        End Try
        'End : Update record ref label on the listview

        With lvResults
            intRecCount = 0
            .Sorting = SortOrder.Ascending

            'allow multi-select
            .MultiSelect = True

            'add checkbox column
            .Columns.Add("")

            Select Case tableCurrRec
                Case 1
                    'Company
                    .Columns.Add("Company")
                    .Columns.Add("Country")
                    .Columns.Add("Address")
                    .Columns.Add("Company No.")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)

                Case 2
                    'Trademarks
                    .Columns.Add("Trademark")
                    .Columns.Add("Logo")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("App Number")
                    .Columns.Add("Reg Number")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Int. Classes")
                Case 3
                    'Contracts
                    .Columns.Add("Type Of Contract")
                    .Columns.Add("Owner")
                    .Columns.Add("Other Party")
                    .Columns.Add("Primary Country")
                    .Columns.Add("Status")
                    .Columns.Add("File Reference")
                    .Columns.Add(RecordRefLbl)
                Case 4
                    'Disputes
                    .Columns.Add("Type of Dispute")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Country")
                    .Columns.Add("File Reference")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Other Party")
                    .Columns.Add("IP Rights in Dispute")
                    .Columns.Add("Status")
                    .Columns.Add("Opposition Number")
                Case 5
                    'Trademark searched
                    .Columns.Add("Trademark Searched")
                    .Columns.Add("Logo")
                    .Columns.Add("Countries")
                    .Columns.Add("Status")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Search Service")
                    .Columns.Add("Date of Search")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                Case 6
                    'Transfers
                    .Columns.Add("Type Of Transfer")
                    .Columns.Add("Owner")
                    .Columns.Add("Other Party")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("File Reference")
                    .Columns.Add(RecordRefLbl)
                Case 7
                    'Portfolio
                    'Module | Trademark / Matter | Country | Status | Number | Owner/Licensor | Client | Agent | FileRef | RecordRef 
                    .Columns.Add("Module")
                    .Columns.Add("Trademark / Matter")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Number")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Agent")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                Case 9
                    'Matters
                    .Columns.Add("Matter")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Other Party")
                Case 18
                    'Patents
                    .Columns.Add("Title")
                    .Columns.Add("Logo")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Serial Number")
                    .Columns.Add("Patent Number")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                Case 23
                    'Domain Names
                    .Columns.Add("Domain Name")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Registrant")
                    .Columns.Add("Registrar")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                Case 26
                    'Designs
                    .Columns.Add("Short Title")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("App Number")
                    .Columns.Add("Reg Number")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                Case 37
                    'Recordals
                    '----------------------------------------------------------
                    .Columns.Add("Matter")
                    .Columns.Add("Recordation No.")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Country of Recordation")
                    .Columns.Add("Status")
                Case 40
                    'Copyright
                    .Columns.Add("Title of Work")
                    .Columns.Add("Logo")
                    .Columns.Add("ISBN")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Claimant/Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Country")
                Case Else
                    'Other matters
                    .Columns.Add("Module")
                    .Columns.Add("File Ref.")
                    .Columns.Add(RecordRefLbl)
                    .Columns.Add("Owner")
                    .Columns.Add("Client")
                    .Columns.Add("Country")
                    .Columns.Add("Status")
                    .Columns.Add("Other Party")
            End Select

            .Columns.Add("RecordID")
            .Columns.Add("TableID")
            .Columns.Add("RecordOwnerID")

            'Adjust width and position of columns--------------------------------
            Dim intTotalColumnWidth As Integer
            Dim intMiscColumnWidth As Integer
            Dim intCustomColumnCount As Integer
            'Insert the Next Deadline column before the Record ID column for the Brivalin TMS  
            If BrivalinCustomisation = True And tableCurrRec <> 1 Then
                For Each objHeader As ColumnHeader In lvResults.Columns
                    If objHeader.Text = "RecordID" Then
                        NextDeadlineColIdx = objHeader.Index
                        Exit For
                    End If
                Next

                lvResults.Columns.Insert(NextDeadlineColIdx, "Next Deadline")
            End If

            ' Widths are shares of 90 percent of the list width, converted to Integer. A 1000 px
            ' list gives 900.
            intTotalColumnWidth = lvResults.Width * 0.9
            intMiscColumnWidth = 0
            intCustomColumnCount = 0

            ' First pass: known headers get fixed widths, every other column gets the width 1
            ' marker, and all widths are summed.
            For Each objHeader As ColumnHeader In lvResults.Columns
                Select Case objHeader.Text
                    Case "TableID", "RecordID", "RecordOwnerID"
                        ' Width 0 hides the id columns while their values stay in each row.
                        objHeader.Width = 0
                    ' Title-like columns take 30 percent of the budget, for example 270 of 900.
                    Case "Trademark", "Trademark Searched", "IP Rights in Dispute", "Title", "Short Title", "Matter", "Domain Name", "Title of Work", "Trademark / Matter"
                        objHeader.Width = Convert.ToInt32((intTotalColumnWidth / 100) * 30)
                    Case "Module"
                        ' For example, 135 of 900.
                        objHeader.Width = Convert.ToInt32((intTotalColumnWidth / 100) * 15)
                    Case "Logo"
                        If chkImages.Checked = True Then
                            objHeader.Width = 100
                        Else
                            objHeader.Width = 0
                        End If
                    Case Else
                        If objHeader.Index = 0 Then
                            ' Index 0 is the checkbox column. A checkbox 17 high gives a width of
                            ' 19.
                            objHeader.Width = chkImages.Height + 2
                        Else
                            objHeader.Width = 1
                            intCustomColumnCount = intCustomColumnCount + 1
                        End If
                End Select
                intMiscColumnWidth = intMiscColumnWidth + objHeader.Width
            Next

            ' Removes the 1 px markers so only fixed widths remain. Example: matters in a 1000 px
            ' list with a 17 px checkbox give 19 + 270 + seven markers = 296, and minus 7 that is
            ' 289.
            intMiscColumnWidth = intMiscColumnWidth - intCustomColumnCount

            For Each objHeader As ColumnHeader In lvResults.Columns
                ' Width 1 is the marker set in the first pass for columns that share the remaining
                ' space.
                If objHeader.Width = 1 Then
                    ' Splits the rest evenly: (900 - 289) / 7 = 87.3, stored as 87. The count is
                    ' at least 1 whenever this runs, since a marker column was found.
                    objHeader.Width = Convert.ToInt32((intTotalColumnWidth - intMiscColumnWidth) / intCustomColumnCount)

                End If
            Next
            'End: Adjust width and position of columns--------------------------------

            .HideSelection = False
            .CheckBoxes = True
        End With

        Using xmlr As XmlReader = XmlReader.Create(New StringReader(strData))
            While xmlr.Read()
                'If the node type is a start element then check                 
                If xmlr.Name = "tableid" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    TableID = xmlr.Item("value")
                End If
                If xmlr.Name = "recordid" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    RecordID = xmlr.Item("value")
                End If
                If xmlr.Name = "recordownerid" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    RecordOwnerID = xmlr.Item("value")
                End If
                If xmlr.Name = "module" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    ModuleName = xmlr.Item("value")
                End If
                If xmlr.Name = "trademark" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    Trademark = xmlr.Item("value")
                End If
                If xmlr.Name = "tmlogo" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    TrademarkLogo = xmlr.Item("value")
                End If
                If xmlr.Name = "country" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    Country = xmlr.Item("value")
                End If
                If xmlr.Name = "filereference" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    FileReference = xmlr.Item("value")
                End If
                If xmlr.Name = "recordreference" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    RecordRef = xmlr.Item("value")
                End If
                If xmlr.Name = "status" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    Status = xmlr.Item("value")
                End If
                If xmlr.Name = "dateofsearch" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    DateOfSearch = xmlr.Item("value")
                End If
                If xmlr.Name = "owner" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    OwnerName = xmlr.Item("value")
                End If
                If xmlr.Name = "client" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    ClientName = xmlr.Item("value")
                End If
                If xmlr.Name = "agent" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    Agent = xmlr.Item("value")
                End If
                If xmlr.Name = "otherparty" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    OtherParty = xmlr.Item("value")
                End If
                If xmlr.Name = "applicationno" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    ApplicationNo = xmlr.Item("value")
                End If
                If xmlr.Name = "registrationno" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    RegistrationNo = xmlr.Item("value")
                End If
                'Set the NextDeadline variable
                If xmlr.Name = "nextdeadline" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    NextDeadline = xmlr.Item("value")
                End If
                If xmlr.Name = "iscurrentrecord" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    IsCurrentRecord = xmlr.Item("value")
                End If
                ' Reaching intclasses closes the current record. Its value is read, the row is
                ' built from everything collected since the previous row, and the collected fields
                ' are cleared afterwards.
                If xmlr.Name = "intclasses" And xmlr.NodeType = XmlNodeType.Element Then
                    xmlr.MoveToAttribute("value")
                    IntClasses = xmlr.Item("value")

                    Dim dataArray As New List(Of String)

                    ' Fifteen slots cover the widest layout, since trademarks write up to index
                    ' 13. Each case must place RecordID, TableID and RecordOwnerID right after its
                    ' last visible column, in the same order as the headers added above.
                    For intCount = 0 To 14
                        dataArray.Add("")
                    Next
                    Select Case tableCurrRec
                        Case 1
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid
                            dataArray(0) = Trademark '- Company
                            dataArray(1) = Country   '- Country
                            dataArray(2) = IntClasses '- Address
                            dataArray(3) = RegistrationNo '- Company No
                            dataArray(4) = FileReference '- File Ref.
                            dataArray(5) = RecordRef '- Record Ref.
                            dataArray(6) = RecordID  '*- recordid
                            dataArray(7) = TableID '*- tableid
                            dataArray(8) = RecordOwnerID '*- recordownerid

                        Case 2
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid
                            dataArray(0) = Trademark '- Trademark
                            ' Index 1 is left blank under the Logo column. The logo value travels
                            ' in the item Tag instead.
                            dataArray(2) = Country   '- Country
                            dataArray(3) = Status    '- Status
                            dataArray(4) = OwnerName '- Owner
                            dataArray(5) = ClientName    '- Client
                            dataArray(6) = ApplicationNo '- Application No.
                            dataArray(7) = RegistrationNo    '- Registration No.
                            dataArray(8) = FileReference '- File Ref.
                            dataArray(9) = RecordRef '- Record Ref.
                            dataArray(10) = IntClasses   '- Int. Classes
                            dataArray(11) = RecordID  '*- recordid
                            dataArray(12) = TableID  '*- tableid
                            dataArray(13) = RecordOwnerID '*- recordownerid

                        Case 3
                            'Type of Contract, Owner, Other Party, Primary Country, Status, Filereference, Record Ref, Record_no
                            'Module | Trademark | [Logo] | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid
                            dataArray(0) = Trademark '- Type of Contract
                            dataArray(1) = OwnerName '- Owner
                            dataArray(2) = OtherParty    '- Other Party
                            dataArray(3) = Country   '- Primary Country
                            dataArray(4) = Status    '- Status
                            dataArray(5) = FileReference '- File Reference
                            dataArray(6) = RecordRef '- Record Ref
                            dataArray(7) = RecordID  '*- recordid
                            dataArray(8) = TableID   '*- tableid
                            dataArray(9) = RecordOwnerID '- Record_no

                        Case 4
                            'Type of Dispute, Owner, Client, Country, Reference, Record Ref.GRN, Other Party, IP Rights in Dispute, Status, Opposition Number

                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- FROM Disputes [Type of Dispute]
                            dataArray(1) = OwnerName '- FROM Disputes [Owner]
                            dataArray(2) = ClientName    '- FROM Disputes [Client]
                            dataArray(3) = Country   '- FROM Disputes [Country]
                            dataArray(4) = FileReference '- FROM Disputes [Reference]
                            dataArray(5) = RecordRef '- Record Ref [Record Ref.GRN]
                            dataArray(6) = OtherParty    '- FROM Disputes [Other Party]
                            dataArray(7) = IntClasses    '- FROM Disputes [IP Rights in Dispute]
                            dataArray(8) = Status    '- FROM Disputes [Status]
                            dataArray(9) = ApplicationNo '- FROM Disputes [Opposition Number]
                            dataArray(10) = RecordID  '*- recordid
                            dataArray(11) = TableID   '*- tableid
                            dataArray(12) = RecordOwnerID '*- recordownerid

                        Case 5
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- Trademark
                            ' Index 1 stays blank under Logo.
                            dataArray(2) = Country   '- Country
                            dataArray(3) = Status    '- Status
                            dataArray(4) = OwnerName '- Owner
                            dataArray(5) = ClientName    '- Client
                            dataArray(6) = OtherParty    '- Search Service
                            dataArray(7) = DateOfSearch  '- Date of Search
                            dataArray(8) = FileReference '- File Ref.
                            dataArray(9) = RecordRef '- Record Ref.
                            dataArray(10) = RecordID  '*- recordid
                            dataArray(11) = TableID   '*- tableid
                            dataArray(12) = RecordOwnerID '*- recordownerid

                        Case 6
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- Type Of Transfer
                            dataArray(1) = OwnerName '- Owner
                            dataArray(2) = OtherParty    '- Other Party
                            dataArray(3) = Country   '- Country
                            dataArray(4) = Status    '- Status
                            dataArray(5) = FileReference '- File Reference
                            dataArray(6) = RecordRef '- Record Ref.
                            dataArray(7) = RecordID  '*- recordid
                            dataArray(8) = TableID   '*- tableid
                            dataArray(9) = RecordOwnerID '*- recordownerid

                        Case 7
                            'Beneficial Licence Contract
                            '-----------------------------------
                            'Licensee.Trademark_Matter
                            'Module | Trademark / Matter | Country | Status | Number | Owner/Licensor | Client | Agent | FileRef | RecordRef 
                            dataArray(0) = ModuleName    '- Module
                            ' Under the Brivalin customisation, contract, dispute and transfer
                            ' rows (ids 3, 4 and 6 in the column cases above) show the other party
                            ' in the matter column.
                            If BrivalinCustomisation = True Then
                                If TableID = "3" OrElse TableID = "4" OrElse TableID = "6" Then
                                    dataArray(1) = OtherParty  '- FROM [Licensee]
                                Else
                                    dataArray(1) = Trademark   '- FROM Portfolio [Trademark / Matter]
                                End If
                            Else
                                dataArray(1) = Trademark   '- FROM Portfolio [Trademark / Matter]
                            End If
                            dataArray(2) = Country   '- FROM Portfolio [Country]
                            dataArray(3) = Status    '- FROM Portfolio [Status]
                            ' Trademark, patent and design rows combine both numbers. App 123 and
                            ' reg 456 give "App No.: 123 Reg No.: 456". With only one, that label
                            ' appears alone, and with neither the cell stays empty.
                            If TableID = "2" OrElse TableID = "18" OrElse TableID = "26" Then
                                If ApplicationNo <> "" Then
                                    dataArray(4) = "App No.: " & ApplicationNo   '- FROM Portfolio [App. No.] (TableID = 2 Trademark  ,18   Patent  ,26 Designs)
                                End If
                                If RegistrationNo <> "" Then
                                    If dataArray(4) <> "" Then
                                        dataArray(4) &= " "
                                    End If
                                    dataArray(4) &= "Reg No.: " & RegistrationNo
                                End If
                            Else
                                dataArray(4) = ApplicationNo   '- FROM Portfolio [Number]
                            End If
                            dataArray(5) = OwnerName '- Owner
                            dataArray(6) = ClientName    '- FROM Portfolio [Client]
                            dataArray(7) = Agent '- FROM Portfolio [Agent]
                            dataArray(8) = FileReference '- File Reference
                            dataArray(9) = RecordRef '- Record Ref.
                            dataArray(10) = RecordID  '*- recordid
                            dataArray(11) = TableID   '*- tableid
                            dataArray(12) = RecordOwnerID '*- recordownerid

                        Case 9
                            'Module | Matter | FileRef | RecordRef | Owner | Client | Country | Status  |Other Party | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- Matter
                            dataArray(1) = FileReference '- File Ref.
                            dataArray(2) = RecordRef '- Record Ref.
                            dataArray(3) = OwnerName '- Owner
                            dataArray(4) = ClientName    '- Client
                            dataArray(5) = Country   '- Country
                            dataArray(6) = Status    '- Status
                            dataArray(7) = OtherParty    '- Other Party
                            dataArray(8) = RecordID  '*- recordid
                            dataArray(9) = TableID   '*- tableid
                            dataArray(10) = RecordOwnerID '*- recordownerid

                        Case 18
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid
                            dataArray(0) = Trademark '- Patent (Title)
                            ' Index 1 stays blank under Logo.
                            dataArray(2) = Country   '- Country
                            dataArray(3) = Status    '- Status
                            dataArray(4) = OwnerName '- Owner
                            dataArray(5) = ClientName    '- Client
                            dataArray(6) = ApplicationNo '- Serial Number
                            dataArray(7) = RegistrationNo   '- Patent Number
                            dataArray(8) = FileReference '- File Ref.
                            dataArray(9) = RecordRef '- Record Ref.
                            dataArray(10) = RecordID  '*- recordid
                            dataArray(11) = TableID   '*- tableid
                            dataArray(12) = RecordOwnerID '*- recordownerid

                        Case 23
                            'Module | DomainName | FileRef | RecordRef | Registrant | Registrar | Country | Status 
                            dataArray(0) = Trademark 'Domain Name
                            dataArray(1) = FileReference '- File Ref.
                            dataArray(2) = RecordRef '- Record Ref.
                            dataArray(3) = OwnerName '- Registrant
                            dataArray(4) = OtherParty    '- Registrar
                            dataArray(5) = Country   '- Country
                            dataArray(6) = Status    '- Status
                            dataArray(7) = RecordID  '*- recordid
                            dataArray(8) = TableID   '*- tableid
                            dataArray(9) = RecordOwnerID '*- recordownerid

                        Case 26
                            'Module | Trademark | Logo | Country | Status | Owner | Client | App Number | Reg Number | FileRef | RecordRef | RecordID | TableID | RecOwnid
                            dataArray(0) = Trademark '- Short Title
                            ' Designs have no Logo column, so country sits at index 1.
                            dataArray(1) = Country   '- Country
                            dataArray(2) = Status    '- Status
                            dataArray(3) = OwnerName '- Owner
                            dataArray(4) = ClientName    '- Client
                            dataArray(5) = ApplicationNo '- FROM Portfolio [App. No.] (TableID = 2 Trademark  ,18   Patent  ,26 Designs)
                            dataArray(6) = RegistrationNo   '- FROM Portfolio [Reg. No.] (TableID = 2 Trademark  ,18   Patent  ,26 Designs)
                            dataArray(7) = FileReference '- File Ref.
                            dataArray(8) = RecordRef '- Record Ref.
                            dataArray(9) = RecordID  '*- recordid
                            dataArray(10) = TableID   '*- tableid
                            dataArray(11) = RecordOwnerID '*- recordownerid

                        Case 37
                            'Module | Matter | Recordation No | FileRef | RecordRef | Owner | Client | Country of Recordation | Status | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- Matter
                            dataArray(1) = RegistrationNo    '- Recordation No
                            dataArray(2) = FileReference '- File Ref.
                            dataArray(3) = RecordRef '- Record Ref.
                            dataArray(4) = OwnerName '- Owner
                            dataArray(5) = ClientName    '- Client
                            dataArray(6) = Country   '- Country of Recordation
                            dataArray(7) = Status    '- Status
                            dataArray(8) = RecordID  '*- recordid
                            dataArray(9) = TableID   '*- tableid
                            dataArray(10) = RecordOwnerID '*- recordownerid

                        Case 40
                            'Module | Trademark | Logo | ISBN | FileRef | RecordRef | Claimant/Owner | Client | Country | RecordID | TableID | RecOwnid 
                            dataArray(0) = Trademark '- Title of Work
                            ' Index 1 stays blank under Logo.
                            dataArray(2) = RegistrationNo    '- ISBN
                            dataArray(3) = FileReference '- File Ref.
                            dataArray(4) = RecordRef '- Record Ref.
                            dataArray(5) = OwnerName '- Claimant/Owner
                            dataArray(6) = ClientName    '- Client
                            dataArray(7) = Country   '- Country
                            dataArray(8) = RecordID  '*- recordid
                            dataArray(9) = TableID   '*- tableid
                            dataArray(10) = RecordOwnerID '*- recordownerid
                        Case Else
                            dataArray(0) = ModuleName    '- FROM Portfolio [Module]
                            dataArray(1) = FileReference '- FROM Portfolio [File Reference]
                            dataArray(2) = RecordRef '- FROM Portfolio [Record Ref.]
                            dataArray(3) = OwnerName '- FROM Portfolio [Owner]
                            dataArray(4) = ClientName    '- FROM Portfolio [Client]
                            dataArray(5) = Country   '- FROM Portfolio [Country]
                            dataArray(6) = Status    '- FROM Portfolio [Status]
                            dataArray(7) = OtherParty    '- FROM Portfolio [Other Party]
                            dataArray(8) = RecordID  '*- recordid
                            dataArray(9) = TableID   '*- tableid
                            dataArray(10) = RecordOwnerID '*- recordownerid
                    End Select

                    ' Shifts every value one place right so index 0 lines up with the blank
                    ' checkbox column. For example, the trademark name moves from 0 to 1, under
                    ' the Trademark header at index 1.
                    dataArray.Insert(0, "")

                    'Insert the NextDeadline column in order to synchronize the orders of values and column names
                    If BrivalinCustomisation = True And tableCurrRec <> 1 Then
                        dataArray.Insert(NextDeadlineColIdx, NextDeadline)
                    End If

                    objItem = New ListViewItem(dataArray.ToArray())

                    ' ItemID is the zero-based position in the data, which need not match the
                    ' row's place once the list sorts it. The Tag carries the ids and logo that
                    ' the visible cells leave out.
                    objNodeData.ItemID = intRecCount
                    objNodeData.RecordID = RecordID
                    objNodeData.TableID = TableID
                    objNodeData.RecordOwnerID = RecordOwnerID
                    objNodeData.TMLogo = TrademarkLogo
                    objNodeData.IsCurrentRecord = IsCurrentRecord

                    objItem.Tag = objNodeData

                    lvResults.Items.Add(objItem)
                    'reset vars
                    RecordID = ""
                    Trademark = ""
                    Country = ""
                    FileReference = ""
                    Status = ""
                    OwnerName = ""
                    ClientName = ""
                    Agent = ""
                    RecordRef = ""
                    OtherParty = ""
                    ApplicationNo = ""
                    RegistrationNo = ""
                    IntClasses = ""
                    TableID = ""
                    ModuleName = ""
                    DateOfSearch = ""
                    TrademarkLogo = ""
                    RecordOwnerID = ""
                    NextDeadline = ""

                    IsCurrentRecord = String.Empty

                    intRecCount += 1
                End If
            End While
        End Using

        'update node count label
        If intRecCount > 0 Then
            ' Counts rows actually added, that is, records that reached an intclasses element.
            sslblStatus.Text = intRecCount & " records found"
        Else
            sslblStatus.Text = "No matching records found"
        End If

        ' Selects the detected table in the module combo, which is 7 when the records came from
        ' different tables.
        SetComboValue(cboModule, ActiveModule)
        cboMergeTemplate.Enabled = True

        FilterMergeTemplates()
        FilterStatus()
    End Sub

    ''' <summary>
    ''' DataSource must be a DataTable with a Value column. An absent value, another source type or
    ''' a failed lookup falls back to the first item, and both fallbacks need the combo to hold at
    ''' least one item.
    ''' </summary>
    Public Sub SetComboValue(ByRef cbo As ComboBox, ByVal DesiredValue As Int32)
        ' Set Combo Value
        Try
            If (CType(cbo.DataSource, DataTable)).Select("Value = '" & DesiredValue & "'").Length > 0 Then
                cbo.SelectedValue = DesiredValue
            Else
                cbo.SelectedIndex = 0
            End If
        Catch ex As Exception
            cbo.SelectedIndex = 0
        End Try
    End Sub

    ''' <summary>
    ''' Module data without a comma, including empty data, leaves the combo unchanged. A failed
    ''' selection is ignored, keeping whatever LoadData left selected.
    ''' </summary>
    Sub BuildModulesSvc()
        If InStr(ModuleData, ",") > 0 Then
            LoadData(ModuleData, cboModule, False, "")

            Try
                cboModule.SelectedValue = ActiveModule
            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Without a comma the list keeps its current contents.
    ''' </summary>
    Sub BuildCountrySvc()
        If InStr(CountryData, ",") > 0 Then
            LoadData(CountryData, lbxCountry, True, "")
        End If
    End Sub

    Sub BuildStatusSvc(Optional ByVal strPrefix As String = "")
        ' Without a comma the combo keeps its current contents.
        If InStr(StatusData, ",") > 0 Then
            LoadData(StatusData, cbostatus, True, strPrefix)
        End If
    End Sub

    Sub BuildCategorySvc()
        ' Without a comma the combo keeps its current contents.
        If InStr(CategoryData, ",") > 0 Then
            LoadData(CategoryData, cboDocumentCategory, True, "")
        End If
    End Sub

    ''' <summary>
    ''' Reloads the templates and reselects the one chosen before, matched by its display text
    ''' rather than its value.
    ''' </summary>
    Sub BuildMergeTemplateSvc(Optional ByVal strPrefix As String = "")
        Dim CurrentMergeTemplate As String = ""

        ' If reading the selection fails, the name stays empty and nothing is reselected.
        Try
            CurrentMergeTemplate = cboMergeTemplate.GetItemText(cboMergeTemplate.SelectedItem)
        Catch
        End Try
        If InStr(MergeTemplateData, ",") > 0 Then
            LoadData(MergeTemplateData, cboMergeTemplate, True, strPrefix)

            If CurrentMergeTemplate <> "" Then
                Try
                    ' FindStringExact returns -1 when the template is no longer in the list, and
                    ' index -1 clears the selection.
                    cboMergeTemplate.SelectedIndex = cboMergeTemplate.FindStringExact(CurrentMergeTemplate)
                Catch
                End Try
            End If

        End If
    End Sub

    ''' <summary>
    ''' Binds a "value,text" list, one item a line, to a combo or list box as a DataTable with Value
    ''' and Text columns: a blank first row when fShowBlank is set, and only the texts that start
    ''' with strPrefix when one is given.
    ''' </summary>
    Public Sub LoadData(ByVal strData As String, ByVal objList As ListControl, ByVal fShowBlank As Boolean, ByVal strPrefix As String)
        Dim objTable As New DataTable
        objTable.Columns.Add("Value", GetType(Integer))
        objTable.Columns.Add("Text", GetType(String))

        If fShowBlank Then objTable.Rows.Add(DBNull.Value, "")

        For Each strLine As String In strData.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim intComma As Integer = strLine.IndexOf(",")
            If intComma < 1 Then Continue For

            Dim strText As String = strLine.Substring(intComma + 1).Trim
            If strPrefix = "" OrElse strText.StartsWith(strPrefix, StringComparison.OrdinalIgnoreCase) Then
                objTable.Rows.Add(CInt(strLine.Substring(0, intComma)), strText)
            End If
        Next

        objList.DataSource = Nothing
        objList.DisplayMember = "Text"
        objList.ValueMember = "Value"
        objList.DataSource = objTable
    End Sub

    ''' <summary>
    ''' True when the system location names the client, ignoring case.
    ''' </summary>
    Public Function IsCustomClient(ByVal strURL As String, ByVal strClient As String) As Boolean
        Return InStr(strURL, strClient, CompareMethod.Text) > 0
    End Function

End Class
