Imports System.Net

''' <summary>
''' The e-mail service of an ElraVik system location, with the proxy chosen from the settings as
''' AttachedDocumentData chooses it.
''' </summary>
Public Class ElraVikConnector
    Inherits ElraVikEmailSvc

    ''' <summary>
    ''' A trailing slash is added when missing, so the service path joins the location as a child
    ''' instead of extending its last segment.
    ''' </summary>
    Public Sub New(ByVal strSystemLocation As String, ByVal objSettings As Settings)
        MyBase.New()

        Dim strLocation As String = strSystemLocation
        If Not strLocation.EndsWith("/") Then strLocation &= "/"
        Me.Url = strLocation & "WebSvc/ElraVikEmailSvc.asmx"

        ' An unmatched value, such as 4, leaves Proxy as the base class set it.
        Select Case objSettings.ProxyAuthType
            Case ProxyAuthTypes.NoProxy
                Me.Proxy = New WebProxy()
            ' Value 2 has no enum member but behaves like 1.
            Case 1, 2
                Me.Proxy = WebRequest.GetSystemWebProxy()
                Me.Proxy.Credentials = CredentialCache.DefaultCredentials
            Case ProxyAuthTypes.ManualProxy
                If objSettings.ProxyServer <> "" Then
                    Me.Proxy = New WebProxy(objSettings.ProxyServer, objSettings.ProxyBypassOnLocal)
                    ' A user name or a password alone is enough to send explicit credentials; only
                    ' when both are empty does it fall back to the logged-on user's.
                    If objSettings.ProxyUsername <> "" Or objSettings.ProxyPassword <> "" Then
                        Me.Proxy.Credentials = New NetworkCredential(objSettings.ProxyUsername, objSettings.ProxyPassword)
                    Else
                        Me.Proxy.Credentials = CredentialCache.DefaultCredentials
                    End If
                End If
        End Select
    End Sub

End Class
