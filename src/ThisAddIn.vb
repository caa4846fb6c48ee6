' Holds the add-in's login state and the web service proxy built from the active service
' reference. Login drives the flow. It clears a NO_SERVICE_REFERENCE_DEFINED state, then has
' SetActiveServiceReference check the stored reference against the app settings. Only while the
' state is still NOT_LOGGED_IN does it build and log in a new proxy through InitiateProxy. Once
' the state is LOGGED_IN, later calls return at once and reuse the existing proxy.
Partial Public Class ThisAddIn

    Public Structure ServiceReference
        Public name As String
        Public dynamicUrl As String
        Public email As String
        Public dbuser As String
        Public dbpass As String
    End Structure

    Public Enum LoginState
        NOT_LOGGED_IN
        LOGGED_IN
        NO_SERVICE_REFERENCE_DEFINED
    End Enum

#Region "Private Members"

    Private _state As LoginState = LoginState.NOT_LOGGED_IN
    Private _activeReference As ServiceReference
    Private _activeProxy As ServiceClient

#End Region

#Region "Public Methods"

    Public Function Login() As LoginState

        ' Ensure that we will always need to log on in order to relogin when using a new service reference
        If _state = LoginState.NO_SERVICE_REFERENCE_DEFINED Then
            ' Without this reset, SetActiveServiceReference would exit at once, and a reference
            ' that failed before could never be checked again.
            RefreshState()
        End If

        Call SetActiveServiceReference()

        If _state = LoginState.NOT_LOGGED_IN Then

            ' This is reached only when the reference check passed. A LOGGED_IN state skips it and
            ' keeps the current proxy.
            Call InitiateProxy()

        End If

        Return _state

    End Function

    Public ReadOnly Property ActiveProxy() As ServiceClient
        Get
            ActiveProxy = _activeProxy
        End Get
    End Property

    Public ReadOnly Property ActiveReference() As ServiceReference
        Get
            ' ServiceReference is a structure, so this returns a copy, and changes made to it
            ' don't reach the stored reference.
            ActiveReference = _activeReference
        End Get
    End Property

    Private Sub RefreshState()
        _state = LoginState.NOT_LOGGED_IN
    End Sub

#End Region

    Private Sub SetActiveServiceReference()

        If Not _state = LoginState.NOT_LOGGED_IN Then
            Exit Sub
        End If

        If _activeReference.name = Nothing Then
            _state = LoginState.NO_SERVICE_REFERENCE_DEFINED
            Return
        End If

        With _activeReference

            ' Ensure that the activereference exists else generate an error
            If (Not .name = Configuration.ConfigurationManager.AppSettings("SPECIFIC_CLIENT_NAME_KEY")) Or (Not .dynamicUrl = Configuration.ConfigurationManager.AppSettings("DYNAMIC_CONNECTION_URL_KEY")) Then
                _state = LoginState.NO_SERVICE_REFERENCE_DEFINED
                Exit Sub
            End If

            ' Set with last saved service reference information
            .dynamicUrl = Configuration.ConfigurationManager.AppSettings("DYNAMIC_CONNECTION_URL_KEY")

        End With

    End Sub

    Private Sub InitiateProxy()

        _activeProxy = New ServiceClient

        With _activeReference

            ' ServicePointManager is shared, so this callback applies to every HTTPS connection it
            ' manages in the process, not only to this proxy's.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf CertificateValidation

            _activeProxy.Url = .dynamicUrl ' Initial proxy url
            _activeProxy.Login(.dbuser, .dbpass)

            ' The first URL serves only the login, and later calls go to the URL the service
            ' returns. If Login throws, _activeProxy has already been replaced, but the state
            ' stays NOT_LOGGED_IN.
            _activeProxy.Url = _activeProxy.GetSASQLServerURL

            _state = LoginState.LOGGED_IN

        End With


    End Sub

    Private Shared Function CertificateValidation(ByVal sender As Object, ByVal certificate As Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean

        ' Only accept certificates without validation errors
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None

    End Function

End Class
