' Shows a modal dialog for editing proxy settings. ShowProxyLogin loads the caller's ByRef values
' into the controls and shows the form. Only when the user confirms with OK does it write the
' edited values back and return True.
Imports System.Windows.Forms
Public Class frmProxyCredentials

	''' <summary>
	''' Default constructor
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Result of the form's operation
	''' </summary>
	Private _FormResult As Boolean
    Public Property FormResult() As Boolean
        Get
            Return Me._FormResult
        End Get
        Set(ByVal value As Boolean)
            Me._FormResult = value
        End Set
    End Property

	''' <summary>
	''' Utilize this function to display the form and handle the logic accordingly
	''' </summary>
	Public Shared Function ShowProxyLogin(ByRef ProxyAuthType As Integer, ByRef ProxyServer As String, ByRef ProxyUsername As String, _
		  ByRef ProxyPassword As String, ByRef ProxyBypassOnLocal As Boolean) As Boolean

		Dim blnResult As Boolean = False
		' The edited values are read back inside this block, before Using disposes the form.
		Using frmLogin As New frmProxyCredentials

			' ManualProxy maps to index 1 and NoProxy to index 2, and any other value maps to
			' index 0.
			Select Case ProxyAuthType
				Case ProxyAuthTypes.ManualProxy
					frmLogin.cboProxyAuthType.SelectedIndex = 1
				Case ProxyAuthTypes.NoProxy
					frmLogin.cboProxyAuthType.SelectedIndex = 2
				Case Else
					frmLogin.cboProxyAuthType.SelectedIndex = 0
			End Select
			frmLogin.txtProxyServer.Text = ProxyServer
			frmLogin.txtProxyUsername.Text = ProxyUsername
			frmLogin.txtProxyPassword.Text = ProxyPassword
			frmLogin.chkProxyBypassOnLocal.Checked = ProxyBypassOnLocal

			' ShowDialog blocks until the form closes. Any result other than OK leaves every ByRef
			' argument unchanged and returns False.
			Dim LoginResult As DialogResult = frmLogin.ShowDialog()

			If LoginResult = DialogResult.OK Then
				' Index 0 maps to WindowsProxy, so an unrecognised input type that is confirmed
				' with OK comes back as WindowsProxy.
				Select Case frmLogin.cboProxyAuthType.SelectedIndex
					Case 2
						ProxyAuthType = ProxyAuthTypes.NoProxy
					Case 1
						ProxyAuthType = ProxyAuthTypes.ManualProxy
					Case Else
						ProxyAuthType = ProxyAuthTypes.WindowsProxy
				End Select
				ProxyServer = frmLogin.txtProxyServer.Text
				ProxyUsername = frmLogin.txtProxyUsername.Text
				ProxyPassword = frmLogin.txtProxyPassword.Text
				ProxyBypassOnLocal = frmLogin.chkProxyBypassOnLocal.Checked
				blnResult = True
			End If
		End Using

		Return blnResult
	End Function

End Class
