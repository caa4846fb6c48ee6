' Stand-in for the ElraVik server, which cannot be had here. It serves what the add-in calls, as
' the add-in reads it: the SOAP 1.1 service ElraVikEmailSvc at
' /WebSvc/ElraVikEmailSvc.asmx (document/literal wrapped, namespace http://tempuri.org/), document
' downloads (POST /Documents/<id>/<FileName> with the form fields UserName and Password) and the
' update page (GET /update). Every answer is computed from the request and the data file
' (elravik-data.xml), which is read again on each request. Uploaded documents are kept in
' <data file folder>\uploads\<recordid>\<documentid>\<FileName>, each with <documentid>.xml beside
' its folder holding what was sent with it.

Public Class ElraVikServer
    Implements IDisposable

    Public Const ServiceNamespace As String = "http://tempuri.org/"
    Public Const ServicePath As String = "/WebSvc/ElraVikEmailSvc.asmx"
    Private Const SoapEnvelopeNamespace As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const LoginFailedText As String = "Login failed: unknown user name or wrong password."

    Private ReadOnly strDataFile As String
    Private ReadOnly intPort As Integer
    Private ReadOnly objUploadLock As New Object
    Private objListener As HttpListener
    Private objListenThread As Thread

    ''' <summary>Prints each request to the console when set (the exe sets it).</summary>
    Public Property Verbose As Boolean = False

    Public Sub New(strDataFile As String, intPort As Integer)
        Me.strDataFile = Path.GetFullPath(strDataFile)
        Me.intPort = intPort
    End Sub

#Region "Public members"
    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & intPort & "/"
        End Get
    End Property

    Public ReadOnly Property Port As Integer
        Get
            Return intPort
        End Get
    End Property

    Public ReadOnly Property DataFile As String
        Get
            Return strDataFile
        End Get
    End Property

    ''' <summary>Where uploads are stored: one folder per record id below it.</summary>
    Public ReadOnly Property UploadFolder As String
        Get
            Return Path.Combine(Path.GetDirectoryName(strDataFile), "uploads")
        End Get
    End Property

    ''' <summary>A TCP port on 127.0.0.1 that nothing listens on at the moment of asking.</summary>
    Public Shared Function FreePort() As Integer
        Dim objTcp As New Sockets.TcpListener(IPAddress.Loopback, 0)
        objTcp.Start()
        Dim intFree As Integer = CType(objTcp.LocalEndpoint, IPEndPoint).Port
        objTcp.Stop()
        Return intFree
    End Function

    ''' <summary>The users of the data file, one "name / password (current record …)" a line.</summary>
    Public Function UserList() As List(Of String)
        Dim lstUsers As New List(Of String)
        For Each objUser As XmlElement In LoadData().SelectNodes("/elravik/users/user")
            Dim strCurrent As String = objUser.GetAttribute("currentrecord")
            lstUsers.Add(objUser.GetAttribute("name") & " / " & objUser.GetAttribute("password") &
                         " (current record " & If(strCurrent = "", "none", strCurrent) & ")")
        Next
        Return lstUsers
    End Function

    Public Sub Start()
        If Not File.Exists(strDataFile) Then Throw New FileNotFoundException("ElraVik data file not found", strDataFile)
        objListener = New HttpListener()
        objListener.Prefixes.Add(Url)
        objListener.Start()
        objListenThread = New Thread(AddressOf ListenLoop) With {.IsBackground = True, .Name = "ElraVikServer " & intPort}
        objListenThread.Start()
    End Sub

    Public Sub [Stop]()
        If objListener IsNot Nothing Then
            Try
                objListener.Close()
            Catch
            End Try
            objListener = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub
#End Region

#Region "HTTP"
    Private Sub ListenLoop()
        Dim objOwnListener As HttpListener = objListener
        Do While objOwnListener IsNot Nothing AndAlso objOwnListener.IsListening
            Dim objContext As HttpListenerContext
            Try
                objContext = objOwnListener.GetContext()
            Catch
                Exit Do
            End Try
            ThreadPool.QueueUserWorkItem(Sub() HandleRequest(objContext))
        Loop
    End Sub

    Private Sub HandleRequest(objContext As HttpListenerContext)
        Dim objRequest As HttpListenerRequest = objContext.Request
        Dim strPath As String = objRequest.Url.AbsolutePath
        Try
            If Verbose Then Console.WriteLine(Now.ToString("HH:mm:ss") & " " & objRequest.HttpMethod & " " & objRequest.RawUrl)
            If strPath.Equals(ServicePath, StringComparison.OrdinalIgnoreCase) AndAlso objRequest.HttpMethod = "POST" Then
                HandleSoap(objContext)
            ElseIf strPath.Equals(ServicePath, StringComparison.OrdinalIgnoreCase) Then
                Reply(objContext, 200, "text/html; charset=utf-8", "<html><body><h1>ElraVikEmailSvc</h1><p>ElraVik server stand-in: SOAP 1.1 only.</p></body></html>")
            ElseIf strPath.StartsWith("/Documents/", StringComparison.OrdinalIgnoreCase) Then
                HandleDocument(objContext)
            ElseIf strPath.TrimEnd("/"c).Equals("/update", StringComparison.OrdinalIgnoreCase) Then
                Dim objUpdate As XmlElement = LoadData().SelectSingleNode("/elravik/update")
                Reply(objContext, 200, "text/html; charset=utf-8",
                      "<html><head><title>ElraVik Outlook Add-In</title></head><body><h1>ElraVik Outlook Add-In</h1>" &
                      "<p>Latest version for Outlook 2010 and later: <span id=""MainContent_lblOutlook2010"">v" &
                      Security.SecurityElement.Escape(objUpdate.GetAttribute("version")) & " (" &
                      Security.SecurityElement.Escape(objUpdate.GetAttribute("date")) & ")</span></p></body></html>")
            Else
                Reply(objContext, 404, "text/plain; charset=utf-8", "Not found: " & strPath)
            End If
        Catch ex As Exception
            If Verbose Then Console.WriteLine("  error: " & ex.Message)
            Try
                Reply(objContext, 500, "text/plain; charset=utf-8", "Server error: " & ex.Message)
            Catch
            End Try
        End Try
    End Sub

    Private Sub Reply(objContext As HttpListenerContext, intStatus As Integer, strContentType As String, strText As String)
        Reply(objContext, intStatus, strContentType, Encoding.UTF8.GetBytes(strText))
    End Sub

    Private Sub Reply(objContext As HttpListenerContext, intStatus As Integer, strContentType As String, bytData As Byte())
        With objContext.Response
            .StatusCode = intStatus
            .ContentType = strContentType
            .ContentLength64 = bytData.Length
            .OutputStream.Write(bytData, 0, bytData.Length)
            .OutputStream.Close()
        End With
    End Sub

    ''' <summary>
    ''' POST /Documents/id/FileName: 403 for a wrong user name or password, 404 for an unknown
    ''' document, else the file's bytes. Id 0 is a record's logo, found by its file name.
    ''' </summary>
    Private Sub HandleDocument(objContext As HttpListenerContext)
        If objContext.Request.HttpMethod <> "POST" Then
            Reply(objContext, 405, "text/plain; charset=utf-8", "Documents are fetched by POST with UserName and Password.")
            Exit Sub
        End If

        Dim dicForm As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using objReader As New StreamReader(objContext.Request.InputStream, Encoding.UTF8)
            For Each strPair As String In objReader.ReadToEnd().Split("&"c)
                Dim intEquals As Integer = strPair.IndexOf("="c)
                If intEquals > 0 Then dicForm(WebUtility.UrlDecode(strPair.Substring(0, intEquals))) = WebUtility.UrlDecode(strPair.Substring(intEquals + 1))
            Next
        End Using

        Dim objData As XmlDocument = LoadData()
        If FindUser(objData, If(dicForm.ContainsKey("UserName"), dicForm("UserName"), ""), If(dicForm.ContainsKey("Password"), dicForm("Password"), "")) Is Nothing Then
            Reply(objContext, 403, "text/plain; charset=utf-8", LoginFailedText)
            Exit Sub
        End If

        Dim strParts As String() = objContext.Request.Url.AbsolutePath.Split("/"c)
        Dim intDocumentID As Integer
        Dim strFile As String = Nothing
        If strParts.Length = 4 AndAlso Integer.TryParse(strParts(2), intDocumentID) Then
            Dim strFileName As String = Uri.UnescapeDataString(strParts(3))
            For Each objDocument As AttachedDocument In AllDocuments(objData)
                If objDocument.DocumentProfileID = intDocumentID AndAlso objDocument.FileName.Equals(strFileName, StringComparison.OrdinalIgnoreCase) Then
                    strFile = objDocument.LocalPath
                    Exit For
                End If
            Next
        End If

        If strFile Is Nothing OrElse Not File.Exists(strFile) Then
            Reply(objContext, 404, "text/plain; charset=utf-8", "No such document: " & objContext.Request.Url.AbsolutePath)
        Else
            Dim strType As String = "application/octet-stream"
            Select Case Path.GetExtension(strFile).ToLowerInvariant()
                Case ".png" : strType = "image/png"
                Case ".pdf" : strType = "application/pdf"
            End Select
            Reply(objContext, 200, strType, File.ReadAllBytes(strFile))
        End If
    End Sub
#End Region

#Region "SOAP"
    ''' <summary>
    ''' The operation is the body's first element (else the SOAPAction header), its parameters the
    ''' child elements. A wrong user name or password gives "Login failed" text from ShowModules and a
    ''' soap:Client fault from every other operation.
    ''' </summary>
    Private Sub HandleSoap(objContext As HttpListenerContext)
        Dim strOperation As String = ""
        Dim dicParams As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Try
            Dim objRequestXml As New XmlDocument With {.XmlResolver = Nothing}
            objRequestXml.Load(objContext.Request.InputStream)
            Dim objNs As New XmlNamespaceManager(objRequestXml.NameTable)
            objNs.AddNamespace("soap", SoapEnvelopeNamespace)
            Dim objBody As XmlNode = objRequestXml.SelectSingleNode("/soap:Envelope/soap:Body", objNs)
            Dim objOperation As XmlElement = Nothing
            If objBody IsNot Nothing Then
                For Each objNode As XmlNode In objBody.ChildNodes
                    If objNode.NodeType = XmlNodeType.Element Then objOperation = objNode : Exit For
                Next
            End If
            If objOperation IsNot Nothing Then
                strOperation = objOperation.LocalName
                For Each objNode As XmlNode In objOperation.ChildNodes
                    If objNode.NodeType = XmlNodeType.Element Then dicParams(objNode.LocalName) = objNode.InnerText
                Next
            Else
                strOperation = $"{objContext.Request.Headers("SOAPAction")}".Trim(""""c).Split("/"c).Last()
            End If
        Catch ex As XmlException
            SoapFault(objContext, "soap:Client", "The request is not a SOAP envelope: " & ex.Message)
            Exit Sub
        End Try

        If Verbose Then Console.WriteLine("  " & strOperation & " (" & Param(dicParams, "strUserName") & ")")

        Try
            Dim objData As XmlDocument = LoadData()
            Dim objUser As XmlElement = FindUser(objData, Param(dicParams, "strUserName"), Param(dicParams, "strPassword"))
            If objUser Is Nothing Then
                If strOperation = "ShowModules" Then
                    SoapResult(objContext, strOperation, Sub(w) w.WriteString(LoginFailedText))
                Else
                    SoapFault(objContext, "soap:Client", LoginFailedText)
                End If
                Exit Sub
            End If

            Select Case strOperation
                Case "ShowModules"
                    SoapText(objContext, strOperation, ListText(objData, "/elravik/modules/module"))
                Case "ShowCountry"
                    SoapText(objContext, strOperation, ListText(objData, "/elravik/countries/country"))
                Case "ShowDocumentCategory"
                    SoapText(objContext, strOperation, ListText(objData, "/elravik/categories/category"))
                Case "ShowMergeTemplates"
                    SoapText(objContext, strOperation, ListText(objData, "/elravik/templates/template"))
                Case "ShowStatus"
                    Dim strModuleID As String = Param(dicParams, "strModuleID").Trim()
                    If strModuleID = "" OrElse strModuleID = "7" Then
                        SoapText(objContext, strOperation, ListText(objData, "/elravik/statuses/status"))
                    Else
                        SoapText(objContext, strOperation, ListText(objData, "/elravik/statuses/status[@module='" & Val(strModuleID) & "']"))
                    End If
                Case "RecordSearchV2", "RecordSearch"
                    SoapText(objContext, strOperation, RecordsXml(objData, SearchRecords(objData, dicParams), False, Nothing))
                Case "ShowCurrentRecord"
                    SoapText(objContext, strOperation, CurrentRecords(objData, objUser, Param(dicParams, "strRecordList")))
                Case "SaveDocumentByRecordID"
                    SoapText(objContext, strOperation, SaveDocument(objData, objUser, FindRecord(objData, Param(dicParams, "strRecordID"), Param(dicParams, "lngModule")), dicParams))
                Case "SaveDocument"
                    Dim objRecord As XmlElement = Nothing
                    For Each objCandidate As XmlElement In FindRecords(objData, "", Param(dicParams, "lngModule"))
                        If objCandidate.GetAttribute("filereference").Equals(Param(dicParams, "strFileReference").Trim(), StringComparison.OrdinalIgnoreCase) Then objRecord = objCandidate : Exit For
                    Next
                    SoapText(objContext, strOperation, SaveDocument(objData, objUser, objRecord, dicParams))
                Case "MergeEmail"
                    MergeEmail(objContext, objData, dicParams)
                Case "GetAttachedDocuments"
                    Dim objRecord As XmlElement = FindRecord(objData, Param(dicParams, "intRecordID"), Param(dicParams, "intModuleID"))
                    SoapResult(objContext, strOperation,
                        Sub(w)
                            For Each objDocument As AttachedDocument In AllDocuments(objData)
                                If objDocument.Record Is objRecord Then
                                    w.WriteStartElement("AttachedDocument")
                                    w.WriteElementString("DocumentProfileID", objDocument.DocumentProfileID.ToString())
                                    w.WriteElementString("FileName", objDocument.FileName)
                                    w.WriteElementString("FileDescription", objDocument.FileDescription)
                                    w.WriteElementString("URI", "/Documents/" & objDocument.DocumentProfileID & "/" & Uri.EscapeDataString(objDocument.FileName))
                                    w.WriteEndElement()
                                End If
                            Next
                        End Sub)
                Case "GetEmailRecipients"
                    Dim objRecord As XmlElement = FindRecord(objData, Param(dicParams, "intRecordID"), Param(dicParams, "intModuleID"))
                    SoapResult(objContext, strOperation,
                        Sub(w)
                            If objRecord Is Nothing Then Exit Sub
                            For Each objContact As XmlElement In objRecord.SelectNodes("contact")
                                w.WriteStartElement("EmailRecpient")
                                w.WriteElementString("Name", objContact.GetAttribute("name"))
                                w.WriteElementString("Role", objContact.GetAttribute("role"))
                                w.WriteElementString("EmailAddress", objContact.GetAttribute("email"))
                                w.WriteEndElement()
                            Next
                        End Sub)
                Case Else
                    SoapFault(objContext, "soap:Client", "Server did not recognize the value of HTTP Header SOAPAction: " & strOperation & ".")
            End Select
        Catch ex As Exception
            SoapFault(objContext, "soap:Server", "Server was unable to process request. ---> " & ex.Message)
        End Try
    End Sub

    Private Shared Function Param(dicParams As Dictionary(Of String, String), strName As String) As String
        Dim strValue As String = Nothing
        If dicParams.TryGetValue(strName, strValue) Then Return strValue
        Return ""
    End Function

    ''' <summary>Writes the envelope around OpResponse/OpResult, whose content writeResult writes.</summary>
    Private Sub SoapResult(objContext As HttpListenerContext, strOperation As String, writeResult As Action(Of XmlWriter))
        Dim objText As New StringBuilder()
        Dim objSettings As New XmlWriterSettings With {.OmitXmlDeclaration = True, .NewLineHandling = NewLineHandling.Entitize}
        Using w As XmlWriter = XmlWriter.Create(objText, objSettings)
            w.WriteStartElement("soap", "Envelope", SoapEnvelopeNamespace)
            w.WriteAttributeString("xmlns", "xsi", Nothing, "http://www.w3.org/2001/XMLSchema-instance")
            w.WriteAttributeString("xmlns", "xsd", Nothing, "http://www.w3.org/2001/XMLSchema")
            w.WriteStartElement("Body", SoapEnvelopeNamespace)
            w.WriteStartElement(strOperation & "Response", ServiceNamespace)
            w.WriteStartElement(strOperation & "Result", ServiceNamespace)
            writeResult(w)
            w.WriteEndElement()
            w.WriteEndElement()
            w.WriteEndElement()
            w.WriteEndElement()
        End Using
        Reply(objContext, 200, "text/xml; charset=utf-8", "<?xml version=""1.0"" encoding=""utf-8""?>" & objText.ToString())
    End Sub

    Private Sub SoapText(objContext As HttpListenerContext, strOperation As String, strResult As String)
        SoapResult(objContext, strOperation, Sub(w) w.WriteString(strResult))
    End Sub

    Private Sub SoapFault(objContext As HttpListenerContext, strCode As String, strMessage As String)
        If Verbose Then Console.WriteLine("  fault: " & strMessage)
        Reply(objContext, 500, "text/xml; charset=utf-8",
              "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapEnvelopeNamespace & """><soap:Body><soap:Fault>" &
              "<faultcode>" & strCode & "</faultcode><faultstring>" & Security.SecurityElement.Escape(strMessage) & "</faultstring><detail />" &
              "</soap:Fault></soap:Body></soap:Envelope>")
    End Sub
#End Region

#Region "Data"
    Private Function LoadData() As XmlDocument
        Dim objData As New XmlDocument With {.XmlResolver = Nothing}
        objData.Load(strDataFile)
        Return objData
    End Function

    Private Shared Function FindUser(objData As XmlDocument, strUserName As String, strPassword As String) As XmlElement
        For Each objUser As XmlElement In objData.SelectNodes("/elravik/users/user")
            If strUserName <> "" AndAlso objUser.GetAttribute("name").Equals(strUserName, StringComparison.OrdinalIgnoreCase) AndAlso objUser.GetAttribute("password") = strPassword Then
                Return objUser
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>One "id,name" a line, lines joined by CR LF.</summary>
    Private Shared Function ListText(objData As XmlDocument, strXPath As String) As String
        Dim lstLines As New List(Of String)
        For Each objItem As XmlElement In objData.SelectNodes(strXPath)
            lstLines.Add(objItem.GetAttribute("id") & "," & objItem.GetAttribute("name"))
        Next
        Return String.Join(vbCrLf, lstLines)
    End Function

    ''' <summary>Records of a record id (any when empty) and module (any when empty, 0 or 7).</summary>
    Private Shared Function FindRecords(objData As XmlDocument, strRecordID As String, strModuleID As String) As List(Of XmlElement)
        Dim lstRecords As New List(Of XmlElement)
        Dim intModuleID As Integer = CInt(Val(strModuleID))
        For Each objRecord As XmlElement In objData.SelectNodes("/elravik/records/record")
            If (strRecordID.Trim() = "" OrElse objRecord.GetAttribute("recordid") = strRecordID.Trim()) AndAlso
               (intModuleID = 0 OrElse intModuleID = 7 OrElse objRecord.GetAttribute("tableid") = intModuleID.ToString()) Then
                lstRecords.Add(objRecord)
            End If
        Next
        Return lstRecords
    End Function

    Private Shared Function FindRecord(objData As XmlDocument, strRecordID As String, strModuleID As String) As XmlElement
        If strRecordID.Trim() = "" Then Return Nothing
        Return FindRecords(objData, strRecordID, strModuleID).FirstOrDefault()
    End Function

    ''' <summary>A record's field as the add-in reads it: module, country and status by their ids.</summary>
    Private Shared Function RecordField(objData As XmlDocument, objRecord As XmlElement, strField As String) As String
        Select Case strField
            Case "module"
                Return ListName(objData, "modules/module", objRecord.GetAttribute("tableid"))
            Case "country"
                Return ListName(objData, "countries/country", objRecord.GetAttribute("countryid"))
            Case "status"
                ' "Trademarks - Registered" is the list text; the record shows "Registered".
                Dim strStatus As String = ListName(objData, "statuses/status", objRecord.GetAttribute("statusid"))
                Dim strPrefix As String = RecordField(objData, objRecord, "module") & " - "
                Return If(strStatus.StartsWith(strPrefix), strStatus.Substring(strPrefix.Length), strStatus)
            Case Else
                Return objRecord.GetAttribute(strField)
        End Select
    End Function

    Private Shared Function ListName(objData As XmlDocument, strList As String, strID As String) As String
        For Each objItem As XmlElement In objData.SelectNodes("/elravik/" & strList)
            If objItem.GetAttribute("id") = strID Then Return objItem.GetAttribute("name")
        Next
        Return ""
    End Function

    ''' <summary>
    ''' RecordSearchV2 (and RecordSearch, whose missing filters are empty): an empty filter matches
    ''' all; text filters match a part, ignoring case; module 7 is all modules; strCountryID is
    ''' comma-joined country ids; strStatusID one status id; strActive "1", "0" or "" (both).
    ''' </summary>
    Private Shared Function SearchRecords(objData As XmlDocument, dicParams As Dictionary(Of String, String)) As List(Of XmlElement)
        Dim lstFound As New List(Of XmlElement)
        Dim dicTextFilters As New Dictionary(Of String, String) From {
            {"strTM", "trademark"}, {"strFileRef", "filereference"}, {"strOwner", "owner"}, {"strOtherParty", "otherparty"},
            {"strAppNo", "applicationno"}, {"strRegNo", "registrationno"}, {"strIntClass", "intclasses"},
            {"strRecordRef", "recordreference"}, {"strClient", "client"}, {"strAgent", "agent"}}
        Dim lstCountries As List(Of String) = Param(dicParams, "strCountryID").Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> "" AndAlso s <> "0").ToList()
        Dim strStatusID As String = Param(dicParams, "strStatusID").Trim()
        Dim strActive As String = Param(dicParams, "strActive").Trim()

        For Each objRecord As XmlElement In FindRecords(objData, "", Param(dicParams, "strModuleID"))
            Dim bolMatch As Boolean = True
            For Each objFilter As KeyValuePair(Of String, String) In dicTextFilters
                Dim strFilter As String = Param(dicParams, objFilter.Key).Trim()
                If strFilter <> "" AndAlso objRecord.GetAttribute(objFilter.Value).IndexOf(strFilter, StringComparison.OrdinalIgnoreCase) < 0 Then bolMatch = False
            Next
            If lstCountries.Count > 0 AndAlso Not lstCountries.Contains(objRecord.GetAttribute("countryid")) Then bolMatch = False
            If Val(strStatusID) > 0 AndAlso objRecord.GetAttribute("statusid") <> CInt(Val(strStatusID)).ToString() Then bolMatch = False
            If (strActive = "1" OrElse strActive = "0") AndAlso objRecord.GetAttribute("active") <> strActive Then bolMatch = False
            If bolMatch Then lstFound.Add(objRecord)
        Next
        Return lstFound
    End Function

    ''' <summary>
    ''' ShowCurrentRecord: the user's current record first (iscurrentrecord 1), then the records of
    ''' strRecordList ("TableID:RecordID,…") that exist, each once.
    ''' </summary>
    Private Shared Function CurrentRecords(objData As XmlDocument, objUser As XmlElement, strRecordList As String) As String
        Dim lstRecords As New List(Of XmlElement)
        Dim objCurrent As XmlElement = Nothing
        Dim strCurrent As String() = objUser.GetAttribute("currentrecord").Split(":"c)
        If strCurrent.Length = 2 Then objCurrent = FindRecord(objData, strCurrent(1), strCurrent(0))
        If objCurrent IsNot Nothing Then lstRecords.Add(objCurrent)
        For Each strEntry As String In strRecordList.Split(","c)
            Dim strIDs As String() = strEntry.Trim().Split(":"c)
            If strIDs.Length = 2 AndAlso Val(strIDs(0)) > 0 Then
                Dim objRecord As XmlElement = FindRecord(objData, strIDs(1), strIDs(0))
                If objRecord IsNot Nothing AndAlso Not lstRecords.Contains(objRecord) Then lstRecords.Add(objRecord)
            End If
        Next
        Return RecordsXml(objData, lstRecords, True, objCurrent)
    End Function

    ''' <summary>
    ''' &lt;doc&gt;&lt;record&gt;…&lt;/record&gt;&lt;/doc&gt;, each field an element with a value attribute, intclasses
    ''' last. iscurrentrecord (1 on objCurrent) is written only when bolCurrentFlag is set (ShowCurrentRecord).
    ''' </summary>
    Private Shared Function RecordsXml(objData As XmlDocument, lstRecords As List(Of XmlElement), bolCurrentFlag As Boolean, objCurrent As XmlElement) As String
        Dim strFields As String() = {"tableid", "recordid", "recordownerid", "module", "trademark", "tmlogo", "country", "filereference",
                                     "recordreference", "status", "dateofsearch", "owner", "client", "agent", "otherparty",
                                     "applicationno", "registrationno", "nextdeadline"}
        Dim objText As New StringBuilder()
        Using w As XmlWriter = XmlWriter.Create(objText, New XmlWriterSettings With {.OmitXmlDeclaration = True})
            w.WriteStartElement("doc")
            For Each objRecord As XmlElement In lstRecords
                w.WriteStartElement("record")
                For Each strField As String In strFields
                    w.WriteStartElement(strField)
                    w.WriteAttributeString("value", RecordField(objData, objRecord, strField))
                    w.WriteEndElement()
                Next
                If bolCurrentFlag Then
                    w.WriteStartElement("iscurrentrecord")
                    w.WriteAttributeString("value", If(objRecord Is objCurrent, "1", "0"))
                    w.WriteEndElement()
                End If
                w.WriteStartElement("intclasses")
                w.WriteAttributeString("value", objRecord.GetAttribute("intclasses"))
                w.WriteEndElement()
                w.WriteEndElement()
            Next
            w.WriteFullEndElement()
        End Using
        Return objText.ToString()
    End Function
#End Region

#Region "Documents"
    ''' <summary>A document of a record: the logo (id 0), one of the data file or an upload.</summary>
    Private Class AttachedDocument
        Public Record As XmlElement
        Public DocumentProfileID As Integer
        Public FileName As String
        Public FileDescription As String
        Public LocalPath As String
    End Class

    ''' <summary>Every record's documents: logo first, then the data file's, then the uploads by id.</summary>
    Private Function AllDocuments(objData As XmlDocument) As List(Of AttachedDocument)
        Dim lstDocuments As New List(Of AttachedDocument)
        For Each objRecord As XmlElement In objData.SelectNodes("/elravik/records/record")
            If objRecord.GetAttribute("tmlogo") <> "" Then
                lstDocuments.Add(New AttachedDocument With {.Record = objRecord, .DocumentProfileID = 0, .FileName = objRecord.GetAttribute("tmlogo"),
                                                            .FileDescription = "Logo", .LocalPath = DataFilePath(objRecord.GetAttribute("tmlogo"))})
            End If
            For Each objDocument As XmlElement In objRecord.SelectNodes("document")
                lstDocuments.Add(New AttachedDocument With {.Record = objRecord, .DocumentProfileID = CInt(objDocument.GetAttribute("id")), .FileName = objDocument.GetAttribute("file"),
                                                            .FileDescription = objDocument.GetAttribute("description"), .LocalPath = DataFilePath(objDocument.GetAttribute("file"))})
            Next
            Dim strRecordFolder As String = Path.Combine(UploadFolder, objRecord.GetAttribute("recordid"))
            If Directory.Exists(strRecordFolder) Then
                Dim lstUploads As New List(Of AttachedDocument)
                For Each strInfoFile As String In Directory.GetFiles(strRecordFolder, "*.xml")
                    Dim objInfo As New XmlDocument With {.XmlResolver = Nothing}
                    objInfo.Load(strInfoFile)
                    Dim objUpload As XmlElement = objInfo.DocumentElement
                    If objUpload.GetAttribute("tableid") = objRecord.GetAttribute("tableid") Then
                        lstUploads.Add(New AttachedDocument With {.Record = objRecord, .DocumentProfileID = CInt(objUpload.GetAttribute("id")), .FileName = objUpload.GetAttribute("file"),
                                                                  .FileDescription = objUpload.GetAttribute("description"),
                                                                  .LocalPath = Path.Combine(strRecordFolder, objUpload.GetAttribute("id"), objUpload.GetAttribute("file"))})
                    End If
                Next
                lstDocuments.AddRange(lstUploads.OrderBy(Function(d) d.DocumentProfileID))
            End If
        Next
        Return lstDocuments
    End Function

    ''' <summary>
    ''' A logo or document file: beside the data file, else beside this program (in its original
    ''' place too, when a test runner runs a shadow copy), so a test may copy the data file alone.
    ''' </summary>
    Private Function DataFilePath(strFileName As String) As String
        Dim objAssembly As Reflection.Assembly = GetType(ElraVikServer).Assembly
        For Each strFolder As String In {Path.GetDirectoryName(strDataFile), Path.GetDirectoryName(New Uri(objAssembly.CodeBase).LocalPath), Path.GetDirectoryName(objAssembly.Location)}
            If File.Exists(Path.Combine(strFolder, strFileName)) Then Return Path.Combine(strFolder, strFileName)
        Next
        Return Path.Combine(Path.GetDirectoryName(strDataFile), strFileName)
    End Function

    ''' <summary>
    ''' SaveDocumentByRecordID / SaveDocument: decodes strFileData and stores it under the record with
    ''' its file name, and what came with it in id.xml. Answers "OK", or an error text.
    ''' </summary>
    Private Function SaveDocument(objData As XmlDocument, objUser As XmlElement, objRecord As XmlElement, dicParams As Dictionary(Of String, String)) As String
        If objRecord Is Nothing Then Return "Error: record not found."
        Dim bytFile As Byte()
        Try
            bytFile = Convert.FromBase64String(Param(dicParams, "strFileData"))
        Catch ex As FormatException
            Return "Error: the file data is not valid base64."
        End Try
        If bytFile.Length = 0 Then Return "Error: the file is empty."

        ' The name without any folder part, and with the characters Windows forbids in names as "_".
        Dim strFileName As String = Param(dicParams, "strFileName").Replace("\", "/").Split("/"c).Last().Trim()
        For Each chrInvalid As Char In "<>:""|?*" & New String(Enumerable.Range(0, 32).Select(Function(i) ChrW(i)).ToArray())
            strFileName = strFileName.Replace(chrInvalid, "_"c)
        Next
        If strFileName = "" OrElse strFileName.Trim("."c) = "" Then Return "Error: no file name."

        SyncLock objUploadLock
            Dim intID As Integer = AllDocuments(objData).Select(Function(d) d.DocumentProfileID).DefaultIfEmpty(0).Max() + 1
            Dim strRecordFolder As String = Path.Combine(UploadFolder, objRecord.GetAttribute("recordid"))
            Directory.CreateDirectory(Path.Combine(strRecordFolder, intID.ToString()))
            File.WriteAllBytes(Path.Combine(strRecordFolder, intID.ToString(), strFileName), bytFile)

            Dim objInfo As New XmlDocument
            Dim objUpload As XmlElement = objInfo.AppendChild(objInfo.CreateElement("upload"))
            objUpload.SetAttribute("id", intID.ToString())
            objUpload.SetAttribute("tableid", objRecord.GetAttribute("tableid"))
            objUpload.SetAttribute("recordid", objRecord.GetAttribute("recordid"))
            objUpload.SetAttribute("file", strFileName)
            objUpload.SetAttribute("description", Param(dicParams, "strFileDescription"))
            objUpload.SetAttribute("user", objUser.GetAttribute("name"))
            For Each strName As String In {"strEmailFrom", "strEmailTo", "strEmailCC", "dtmEmailDate", "lngEmailPriority", "fEmailAttachments",
                                           "lngDocumentCategory", "fPublishToClient", "fPublishToAgent"}
                If dicParams.ContainsKey(strName) Then objUpload.SetAttribute(strName, dicParams(strName))
            Next
            objInfo.Save(Path.Combine(strRecordFolder, intID & ".xml"))
        End SyncLock
        Return "OK"
    End Function
#End Region

#Region "Merge"
    ''' <summary>
    ''' The template's subject and body with {field} placeholders filled from the record (HTML-encoded
    ''' in the body); ##INLINELOGO## placeholders are left for the add-in. Success False with ErrorMsg
    ''' for an unknown record or template.
    ''' </summary>
    Private Sub MergeEmail(objContext As HttpListenerContext, objData As XmlDocument, dicParams As Dictionary(Of String, String))
        Dim strSubject As String = "", strBody As String = "", strLogo As String = "", strError As String = ""
        Dim objRecord As XmlElement = FindRecord(objData, Param(dicParams, "intRecordID"), Param(dicParams, "intModuleID"))
        Dim objTemplate As XmlElement = Nothing
        For Each objCandidate As XmlElement In objData.SelectNodes("/elravik/templates/template")
            If objCandidate.GetAttribute("id") = Param(dicParams, "intTemplateID").Trim() Then objTemplate = objCandidate
        Next

        If objRecord Is Nothing Then
            strError = "Record " & Param(dicParams, "intRecordID") & " was not found in module " & Param(dicParams, "intModuleID") & "."
        ElseIf objTemplate Is Nothing Then
            strError = "Merge template " & Param(dicParams, "intTemplateID") & " was not found."
        Else
            strSubject = objTemplate.GetAttribute("subject")
            strBody = objTemplate.SelectSingleNode("body").InnerText
            For Each strField As String In {"tableid", "recordid", "recordownerid", "module", "trademark", "tmlogo", "country", "filereference",
                                            "recordreference", "status", "dateofsearch", "owner", "client", "agent", "otherparty",
                                            "applicationno", "registrationno", "nextdeadline", "intclasses"}
                Dim strValue As String = RecordField(objData, objRecord, strField)
                strSubject = strSubject.Replace("{" & strField & "}", strValue)
                strBody = strBody.Replace("{" & strField & "}", WebUtility.HtmlEncode(strValue))
            Next
            strLogo = objRecord.GetAttribute("tmlogo")
        End If

        SoapResult(objContext, "MergeEmail",
            Sub(w)
                w.WriteElementString("Subject", strSubject)
                w.WriteElementString("Body", strBody)
                w.WriteElementString("Logo", strLogo)
                w.WriteElementString("Success", If(strError = "", "true", "false"))
                w.WriteElementString("ErrorMsg", strError)
            End Sub)
    End Sub
#End Region

End Class
