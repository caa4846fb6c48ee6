''' <summary>
''' Fetches files and update information over HTTP using the add-in's proxy settings.
''' AttachedDocumentData.Download posts the saved user name and password as a form to a path under
''' the configured system location, writes the response body to a local file and reports success as
''' a Boolean. AutoUpdate.Check sends a plain GET to UpdateCheckURL, passes the page text to
''' UpdateInfo and stamps the result with the two URLs it holds. UpdateInfo pulls a version and a
''' date text out of that page by searching for fixed markers. Both request methods pick the proxy
''' from ProxyAuthType in the same way and swallow exceptions rather than raising them.
''' </summary>
Public Class AttachedDocumentData
    Public Property objSettings As Settings

    Public Sub New()
        ' Takes the add-in's shared settings object, whose location, login and proxy fields
        ' Download reads on each call.
        objSettings = Globals.ThisAddIn.objSettings
    End Sub

    ''' <summary>
    ''' Returns True only when the request, the response and the copy to FileName all complete; any
    ''' exception along the way is logged through DebugGenerator and yields False.
    ''' </summary>
    Public Function Download(FileName As String, URI As String) As Boolean
        GlobalUtils.DebugGenerator("AttachedDocumentData.Download", "Starting download '" & URI & "' to '" & FileName & "'", True)
        Dim bolSuccess As Boolean = False

        Try
            Dim strPostdata As String
            Dim strSystemLocation As String = objSettings.SystemLocation

            If Right(strSystemLocation, 1) = "/" Then
                strSystemLocation = Mid(strSystemLocation, 1, Len(strSystemLocation) - 1)
            End If

            ' This is the text before the last backslash or slash (Path.GetFullPath gives slashes
            ' under Mono). A FileName with neither gives Mid a length of -1, which throws and ends
            ' in False.
            System.IO.Directory.CreateDirectory(Mid(FileName, 1, InStrRev(FileName.Replace("/", "\"), "\") - 1))

            ' Both values are URL-encoded so characters such as & or = in a password cannot split
            ' the form or add fields to it.
            strPostdata = "UserName=" & System.Net.WebUtility.UrlEncode(objSettings.UserName) & "&Password=" & System.Net.WebUtility.UrlEncode(objSettings.Password)

            Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(strSystemLocation & URI), System.Net.HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = strPostdata.Length
            request.Credentials = System.Net.CredentialCache.DefaultCredentials
            ' NoProxy bypasses any proxy, values 1 and 2 use the system proxy with the current
            ' user's default credentials, and ManualProxy builds a proxy from the stored server,
            ' keeping the request's default proxy when no server is given.
            Select Case objSettings.ProxyAuthType
                Case ProxyAuthTypes.NoProxy
                    request.Proxy = System.Net.GlobalProxySelection.GetEmptyWebProxy()
                Case 1, 2
                    request.Proxy = System.Net.WebRequest.GetSystemWebProxy()
                    request.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                Case ProxyAuthTypes.ManualProxy
                    If objSettings.ProxyServer <> "" Then request.Proxy = New System.Net.WebProxy(objSettings.ProxyServer, objSettings.ProxyBypassOnLocal)
                    ' Explicit proxy credentials are used when either the proxy user name or the
                    ' password is filled in; otherwise the current user's default credentials are
                    ' sent.
                    If objSettings.ProxyUsername <> "" Or objSettings.ProxyPassword <> "" Then
                        request.Proxy.Credentials = New System.Net.NetworkCredential(objSettings.ProxyUsername, objSettings.ProxyPassword)
                    Else
                        request.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                    End If
            End Select

            ' The form body has to be written before GetResponse, which sends the request and
            ' waits for the reply.
            Using postStream = request.GetRequestStream()
                postStream.Write(System.Text.UTF8Encoding.UTF8.GetBytes(strPostdata), 0, strPostdata.Length)
            End Using

            Using response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                ' File.Create replaces any existing file at FileName, and the body is streamed to
                ' disk rather than held in memory.
                Using fileStream As System.IO.Stream = System.IO.File.Create(FileName)
                    response.GetResponseStream().CopyTo(fileStream)
                End Using
            End Using
            bolSuccess = True
        Catch ex As Exception
            GlobalUtils.DebugGenerator("AttachedDocumentData", "Error: " & ex.Message, False)
        End Try
        Return bolSuccess
    End Function

End Class

Public Class AutoUpdate

    Public Property UpdateCheckURL() As String = "https://updates.example/"

    Public Property InstructionsURL() As String = "https://updates.example/SharedFiles/EmailIntegration/DataFiles/ElraVik%20Outlook%20Add-In%20Manual.pdf"

    ''' <summary>
    ''' Returns Nothing when the page cannot be fetched or any step throws. A page that downloads
    ''' but lacks the expected markers still yields an UpdateInfo with an empty VersionNo. The
    ''' settings are only read, to choose the proxy.
    ''' </summary>
    Public Function Check(ByRef ElraVikSettings As Settings) As UpdateInfo
        Dim objVersion = Nothing

        Try
            Dim strHTML = ""

            'Retreive the page that contains the version number
            Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(UpdateCheckURL), System.Net.HttpWebRequest)
            request.Credentials = System.Net.CredentialCache.DefaultCredentials
            ' Proxy selection matches Download but is driven by the caller's settings instead of
            ' the add-in's.
            Select Case ElraVikSettings.ProxyAuthType
                Case ProxyAuthTypes.NoProxy
                    request.Proxy = System.Net.GlobalProxySelection.GetEmptyWebProxy()
                Case 1, 2
                    request.Proxy = System.Net.WebRequest.GetSystemWebProxy()
                    request.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                Case ProxyAuthTypes.ManualProxy
                    If ElraVikSettings.ProxyServer <> "" Then request.Proxy = New System.Net.WebProxy(ElraVikSettings.ProxyServer, ElraVikSettings.ProxyBypassOnLocal)
                    If ElraVikSettings.ProxyUsername <> "" Or ElraVikSettings.ProxyPassword <> "" Then
                        request.Proxy.Credentials = New System.Net.NetworkCredential(ElraVikSettings.ProxyUsername, ElraVikSettings.ProxyPassword)
                    Else
                        request.Proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
                    End If
            End Select
            Using response As System.Net.HttpWebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                Using reader As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())
                    strHTML = reader.ReadToEnd()
                End Using
            End Using

            objVersion = New UpdateInfo(strHTML)
            ' The download link points back at the same page that was checked.
            objVersion.DownloadURL = UpdateCheckURL
            objVersion.InstructionsURL = InstructionsURL
        Catch
        End Try
        Return objVersion
    End Function

End Class

Public Class UpdateInfo

    Public Property VersionNo As String = ""

    ''' <summary>
    ''' This property is untyped, so it holds the date text as found on the page without any
    ''' conversion.
    ''' </summary>
    Public Property VersionDate

    Public Property DownloadURL As String = ""

    Public Property InstructionsURL As String = ""


    Public Sub New(Optional strUpdateInfo As String = "")

        ' An empty argument leaves every property at its default.
        If strUpdateInfo <> "" Then
            Parse(strUpdateInfo)
        End If

    End Sub

    ''' <summary>
    ''' Walks the page by 1-based InStr positions, case-insensitively. Each search starts where the
    ''' previous match ended, and a missing marker stops parsing, keeping whatever was set so far.
    ''' For example, "...id="MainContent_lblOutlook2010"&gt;v4.5 (spring)&lt;..." gives VersionNo
    ''' "4.5" and VersionDate "spring".
    ''' </summary>
    Public Function Parse(ByVal strUpdateInfo As String) As Boolean
        Dim bolSuccess As Boolean = False

        Try
            Dim lngValue1 As Long = 0
            Dim lngValue2 As Long = 0

            'Find the Outlook build node
            lngValue1 = InStr(1, strUpdateInfo, "id=""MainContent_lblOutlook2010""", CompareMethod.Text)
            If lngValue1 > 0 Then

                'Find the start of this node
                lngValue1 = lngValue1 + 31
                lngValue1 = InStr(lngValue1, strUpdateInfo, ">v", CompareMethod.Text)
                If lngValue1 > 1 Then
                    ' Skips the two characters of ">v" so the version starts at its first
                    ' character.
                    lngValue1 = lngValue1 + 2

                    'Find the break between the version and date
                    lngValue2 = InStr(lngValue1, strUpdateInfo, " (", CompareMethod.Text)
                    ' Requiring the " (" to lie after the start position rejects an empty version.
                    If lngValue2 > lngValue1 Then

                        'Parse version
                        VersionNo = Mid(strUpdateInfo, lngValue1, lngValue2 - lngValue1).Trim
                        ' Adding 2 skips the " (" separator so the position lands on the first
                        ' character of the date text.
                        lngValue1 = lngValue2 + 2

                        'Find the end of the update version/date
                        lngValue2 = InStr(lngValue1, strUpdateInfo, ")<", CompareMethod.Text)
                        If lngValue2 > lngValue1 Then

                            'Parse date
                            VersionDate = Mid(strUpdateInfo, lngValue1, lngValue2 - lngValue1).Trim
                        End If
                    End If
                End If
            End If
        Catch
        End Try

        Return bolSuccess
    End Function

End Class
