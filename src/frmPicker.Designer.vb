<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPicker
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblDownloadProgress = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lvPicker = New System.Windows.Forms.ListView()
        Me.tmrLoadPicker = New System.Windows.Forms.Timer(Me.components)
        Me.tmrDownload = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblDownloadProgress)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 442)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(820, 100)
        Me.Panel1.TabIndex = 0
        '
        'lblDownloadProgress
        '
        Me.lblDownloadProgress.Location = New System.Drawing.Point(27, 38)
        Me.lblDownloadProgress.Name = "lblDownloadProgress"
        Me.lblDownloadProgress.Size = New System.Drawing.Size(565, 33)
        Me.lblDownloadProgress.TabIndex = 1
        Me.lblDownloadProgress.Text = "Download Progress"
        Me.lblDownloadProgress.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(631, 25)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(133, 46)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lvPicker
        '
        Me.lvPicker.CheckBoxes = True
        Me.lvPicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvPicker.FullRowSelect = True
        Me.lvPicker.HideSelection = False
        Me.lvPicker.Location = New System.Drawing.Point(0, 0)
        Me.lvPicker.Name = "lvPicker"
        Me.lvPicker.Size = New System.Drawing.Size(820, 442)
        Me.lvPicker.TabIndex = 1
        Me.lvPicker.UseCompatibleStateImageBehavior = False
        Me.lvPicker.View = System.Windows.Forms.View.Details
        '
        'tmrLoadPicker
        '
        Me.tmrLoadPicker.Interval = 5000
        '
        'tmrDownload
        '
        Me.tmrDownload.Interval = 1000
        '
        'frmPicker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(820, 542)
        Me.Controls.Add(Me.lvPicker)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "frmPicker"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmPicker"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lvPicker As System.Windows.Forms.ListView
    Friend WithEvents tmrLoadPicker As System.Windows.Forms.Timer
    Friend WithEvents lblDownloadProgress As System.Windows.Forms.Label
    Friend WithEvents tmrDownload As System.Windows.Forms.Timer

End Class
