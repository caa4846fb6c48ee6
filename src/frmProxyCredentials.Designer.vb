<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxyCredentials
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProxyCredentials))
        Me.lblProxyServer = New System.Windows.Forms.Label()
        Me.lblProxyUsername = New System.Windows.Forms.Label()
        Me.lblProxyPassword = New System.Windows.Forms.Label()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.txtProxyUsername = New System.Windows.Forms.TextBox()
        Me.txtProxyPassword = New System.Windows.Forms.TextBox()
        Me.btnProxyCancel = New System.Windows.Forms.Button()
        Me.btnProxyOK = New System.Windows.Forms.Button()
        Me.chkProxyBypassOnLocal = New System.Windows.Forms.CheckBox()
        Me.lblProxyAuthType = New System.Windows.Forms.Label()
        Me.cboProxyAuthType = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblProxyServer
        '
        Me.lblProxyServer.AutoSize = True
        Me.lblProxyServer.Location = New System.Drawing.Point(33, 69)
        Me.lblProxyServer.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProxyServer.Name = "lblProxyServer"
        Me.lblProxyServer.Size = New System.Drawing.Size(101, 20)
        Me.lblProxyServer.TabIndex = 0
        Me.lblProxyServer.Text = "Proxy Server:"
        '
        'lblProxyUsername
        '
        Me.lblProxyUsername.AutoSize = True
        Me.lblProxyUsername.Location = New System.Drawing.Point(33, 109)
        Me.lblProxyUsername.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProxyUsername.Name = "lblProxyUsername"
        Me.lblProxyUsername.Size = New System.Drawing.Size(129, 20)
        Me.lblProxyUsername.TabIndex = 1
        Me.lblProxyUsername.Text = "Proxy Username:"
        '
        'lblProxyPassword
        '
        Me.lblProxyPassword.AutoSize = True
        Me.lblProxyPassword.Location = New System.Drawing.Point(33, 149)
        Me.lblProxyPassword.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProxyPassword.Name = "lblProxyPassword"
        Me.lblProxyPassword.Size = New System.Drawing.Size(124, 20)
        Me.lblProxyPassword.TabIndex = 2
        Me.lblProxyPassword.Text = "Proxy Password:"
        '
        'txtProxyServer
        '
        Me.txtProxyServer.Location = New System.Drawing.Point(183, 69)
        Me.txtProxyServer.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProxyServer.Name = "txtProxyServer"
        Me.txtProxyServer.Size = New System.Drawing.Size(320, 26)
        Me.txtProxyServer.TabIndex = 2
        '
        'txtProxyUsername
        '
        Me.txtProxyUsername.Location = New System.Drawing.Point(183, 109)
        Me.txtProxyUsername.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProxyUsername.Name = "txtProxyUsername"
        Me.txtProxyUsername.Size = New System.Drawing.Size(320, 26)
        Me.txtProxyUsername.TabIndex = 3
        '
        'txtProxyPassword
        '
        Me.txtProxyPassword.Location = New System.Drawing.Point(183, 149)
        Me.txtProxyPassword.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtProxyPassword.Name = "txtProxyPassword"
        Me.txtProxyPassword.Size = New System.Drawing.Size(320, 26)
        Me.txtProxyPassword.TabIndex = 4
        Me.txtProxyPassword.UseSystemPasswordChar = True
        '
        'btnProxyCancel
        '
        Me.btnProxyCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnProxyCancel.Location = New System.Drawing.Point(268, 225)
        Me.btnProxyCancel.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnProxyCancel.Name = "btnProxyCancel"
        Me.btnProxyCancel.Size = New System.Drawing.Size(112, 35)
        Me.btnProxyCancel.TabIndex = 6
        Me.btnProxyCancel.Text = "&Cancel"
        Me.btnProxyCancel.UseVisualStyleBackColor = True
        '
        'btnProxyOK
        '
        Me.btnProxyOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnProxyOK.Location = New System.Drawing.Point(390, 225)
        Me.btnProxyOK.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnProxyOK.Name = "btnProxyOK"
        Me.btnProxyOK.Size = New System.Drawing.Size(112, 35)
        Me.btnProxyOK.TabIndex = 7
        Me.btnProxyOK.Text = "&OK"
        Me.btnProxyOK.UseVisualStyleBackColor = True
        '
        'chkProxyBypassOnLocal
        '
        Me.chkProxyBypassOnLocal.AutoSize = True
        Me.chkProxyBypassOnLocal.Location = New System.Drawing.Point(183, 189)
        Me.chkProxyBypassOnLocal.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkProxyBypassOnLocal.Name = "chkProxyBypassOnLocal"
        Me.chkProxyBypassOnLocal.Size = New System.Drawing.Size(274, 24)
        Me.chkProxyBypassOnLocal.TabIndex = 5
        Me.chkProxyBypassOnLocal.Text = "Bypass proxy for local addresses?"
        Me.chkProxyBypassOnLocal.UseVisualStyleBackColor = True
        '
        'lblProxyAuthType
        '
        Me.lblProxyAuthType.AutoSize = True
        Me.lblProxyAuthType.Location = New System.Drawing.Point(36, 18)
        Me.lblProxyAuthType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProxyAuthType.Name = "lblProxyAuthType"
        Me.lblProxyAuthType.Size = New System.Drawing.Size(114, 20)
        Me.lblProxyAuthType.TabIndex = 10
        Me.lblProxyAuthType.Text = "Proxy Settings:"
        '
        'cboProxyAuthType
        '
        Me.cboProxyAuthType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProxyAuthType.FormattingEnabled = True
        Me.cboProxyAuthType.Items.AddRange(New Object() {"Use system proxy settings (Recommended)", "Manual proxy settings below", "Do not use a proxy server"})
        Me.cboProxyAuthType.Location = New System.Drawing.Point(183, 18)
        Me.cboProxyAuthType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboProxyAuthType.Name = "cboProxyAuthType"
        Me.cboProxyAuthType.Size = New System.Drawing.Size(318, 28)
        Me.cboProxyAuthType.TabIndex = 11
        '
        'frmProxyCredentials
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnProxyCancel
        Me.ClientSize = New System.Drawing.Size(567, 280)
        Me.ControlBox = False
        Me.Controls.Add(Me.cboProxyAuthType)
        Me.Controls.Add(Me.lblProxyAuthType)
        Me.Controls.Add(Me.chkProxyBypassOnLocal)
        Me.Controls.Add(Me.btnProxyOK)
        Me.Controls.Add(Me.btnProxyCancel)
        Me.Controls.Add(Me.txtProxyPassword)
        Me.Controls.Add(Me.txtProxyUsername)
        Me.Controls.Add(Me.txtProxyServer)
        Me.Controls.Add(Me.lblProxyPassword)
        Me.Controls.Add(Me.lblProxyUsername)
        Me.Controls.Add(Me.lblProxyServer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmProxyCredentials"
        Me.Text = "Proxy Server Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProxyServer As System.Windows.Forms.Label
    Friend WithEvents lblProxyUsername As System.Windows.Forms.Label
    Friend WithEvents lblProxyPassword As System.Windows.Forms.Label
    Friend WithEvents txtProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUsername As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnProxyCancel As System.Windows.Forms.Button
    Friend WithEvents btnProxyOK As System.Windows.Forms.Button
    Friend WithEvents chkProxyBypassOnLocal As System.Windows.Forms.CheckBox
    Friend WithEvents lblProxyAuthType As System.Windows.Forms.Label
    Friend WithEvents cboProxyAuthType As System.Windows.Forms.ComboBox
End Class
