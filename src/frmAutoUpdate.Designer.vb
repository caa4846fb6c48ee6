<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAutoUpdate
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkAutoCheck = New System.Windows.Forms.CheckBox()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnRemind = New System.Windows.Forms.Button()
        Me.txtAutoUpdate = New System.Windows.Forms.TextBox()
        Me.lblDownload = New System.Windows.Forms.Label()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.lnkDownload = New System.Windows.Forms.LinkLabel()
        Me.lnkInstructions = New System.Windows.Forms.LinkLabel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkAutoCheck)
        Me.Panel1.Controls.Add(Me.btnAccept)
        Me.Panel1.Controls.Add(Me.btnRemind)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 250)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 100)
        Me.Panel1.TabIndex = 1
        '
        'chkAutoCheck
        '
        Me.chkAutoCheck.AutoSize = True
        Me.chkAutoCheck.Location = New System.Drawing.Point(28, 41)
        Me.chkAutoCheck.Name = "chkAutoCheck"
        Me.chkAutoCheck.Size = New System.Drawing.Size(247, 24)
        Me.chkAutoCheck.TabIndex = 2
        Me.chkAutoCheck.Text = "Do not check for new versions"
        Me.chkAutoCheck.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Location = New System.Drawing.Point(576, 29)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(195, 46)
        Me.btnAccept.TabIndex = 1
        Me.btnAccept.Text = "Do not remind me again"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnRemind
        '
        Me.btnRemind.Location = New System.Drawing.Point(375, 29)
        Me.btnRemind.Name = "btnRemind"
        Me.btnRemind.Size = New System.Drawing.Size(195, 46)
        Me.btnRemind.TabIndex = 0
        Me.btnRemind.Text = "Remind me again later"
        Me.btnRemind.UseVisualStyleBackColor = True
        '
        'txtAutoUpdate
        '
        Me.txtAutoUpdate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtAutoUpdate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAutoUpdate.Location = New System.Drawing.Point(39, 22)
        Me.txtAutoUpdate.Multiline = True
        Me.txtAutoUpdate.Name = "txtAutoUpdate"
        Me.txtAutoUpdate.ReadOnly = True
        Me.txtAutoUpdate.Size = New System.Drawing.Size(714, 74)
        Me.txtAutoUpdate.TabIndex = 2
        Me.txtAutoUpdate.Text = "Update information"
        '
        'lblDownload
        '
        Me.lblDownload.AutoSize = True
        Me.lblDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDownload.Location = New System.Drawing.Point(34, 111)
        Me.lblDownload.Name = "lblDownload"
        Me.lblDownload.Size = New System.Drawing.Size(374, 25)
        Me.lblDownload.TabIndex = 3
        Me.lblDownload.Text = "The new version can be downloaded from"
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInstructions.Location = New System.Drawing.Point(34, 161)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Size = New System.Drawing.Size(307, 25)
        Me.lblInstructions.TabIndex = 4
        Me.lblInstructions.Text = "For information on how to upgrade"
        '
        'lnkDownload
        '
        Me.lnkDownload.AutoSize = True
        Me.lnkDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkDownload.Location = New System.Drawing.Point(414, 111)
        Me.lnkDownload.Name = "lnkDownload"
        Me.lnkDownload.Size = New System.Drawing.Size(232, 25)
        Me.lnkDownload.TabIndex = 5
        Me.lnkDownload.TabStop = True
        Me.lnkDownload.Text = "https://email.vendorportal.example"
        '
        'lnkInstructions
        '
        Me.lnkInstructions.AutoSize = True
        Me.lnkInstructions.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkInstructions.Location = New System.Drawing.Point(347, 161)
        Me.lnkInstructions.Name = "lnkInstructions"
        Me.lnkInstructions.Size = New System.Drawing.Size(94, 25)
        Me.lnkInstructions.TabIndex = 6
        Me.lnkInstructions.TabStop = True
        Me.lnkInstructions.Text = "click here"
        '
        'frmAutoUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 350)
        Me.Controls.Add(Me.lnkInstructions)
        Me.Controls.Add(Me.lnkDownload)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.lblDownload)
        Me.Controls.Add(Me.txtAutoUpdate)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAutoUpdate"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmAutoUpdate"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnRemind As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents chkAutoCheck As System.Windows.Forms.CheckBox
    Friend WithEvents txtAutoUpdate As System.Windows.Forms.TextBox
    Friend WithEvents lblDownload As Label
    Friend WithEvents lblInstructions As Label
    Friend WithEvents lnkDownload As LinkLabel
    Friend WithEvents lnkInstructions As LinkLabel
End Class
