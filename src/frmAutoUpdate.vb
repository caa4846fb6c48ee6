Imports System.Windows.Forms
Public Class frmAutoUpdate
    ''' <summary>
    ''' Stays 0 unless Remind me is clicked, so closing the dialog by its close box or by btnAccept
    ''' reports "don't remind".
    ''' </summary>
    Private Property Remind As Integer = 0
    Private Property NewVersionInfo As UpdateInfo

    Public Shared Function DisplayUpdateInfo(objUpdateInfo As UpdateInfo, strAppTitle As String) As Integer
        'Purpose: Display a new version notification form and returns an integer result indicating whether a
        '         further reminder should be given
        '         (1 = Remind me, 0 = Don't remind me, -1 = Disable future update checks)
        'Inputs: objUpdateInfo - populated object containing information about version
        '        strAppTitle - Application title to display in window caption
        'Returns: Integer value indicating reminder state

        Dim intResult As Integer = 0

        Using frmAuto As New frmAutoUpdate
            With frmAuto
                .NewVersionInfo = objUpdateInfo
                .Text = "A new version of " & strAppTitle & " is now available!"
                .txtAutoUpdate.Text = "Version " & objUpdateInfo.VersionNo & " of " & strAppTitle & " is now available to download."

                .ShowDialog()

                ' A checked box wins over either button, so the result is -1 even if Remind was
                ' set.
                If .chkAutoCheck.Checked = True Then
                    intResult = -1
                Else
                    ' Read before the Using block disposes the form.
                    intResult = .Remind
                End If
            End With
        End Using

        Return intResult


    End Function

    Private Sub btnRemind_Click(sender As Object, e As EventArgs) Handles btnRemind.Click
        'Remind me again flag
        Remind = 1
        Me.Close()
    End Sub

    Private Sub btnAccept_Click(sender As Object, e As EventArgs) Handles btnAccept.Click
        Me.Close()
    End Sub

    Private Sub lnkDownload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkDownload.LinkClicked
        OpenWebLink(NewVersionInfo.DownloadURL)
    End Sub

    Private Sub lnkInstructions_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkInstructions.LinkClicked
        OpenWebLink(NewVersionInfo.InstructionsURL)
    End Sub

    Private Shared Sub OpenWebLink(strUrl As String)
        'Open the link in the default browser if it is an absolute http or https address
        Dim uriLink As Uri = Nothing
        ' Anything other than an absolute http or https address, including Nothing, is silently
        ' ignored.
        If Uri.TryCreate(strUrl, UriKind.Absolute, uriLink) AndAlso
           (uriLink.Scheme = Uri.UriSchemeHttp OrElse uriLink.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(uriLink.AbsoluteUri)
        End If
    End Sub

    Private Sub chkAutoCheck_CheckStateChanged(sender As Object, e As EventArgs) Handles chkAutoCheck.CheckStateChanged
        ' Remind me is disabled while checking is turned off, because -1 would override it anyway.
        btnRemind.Enabled = Not chkAutoCheck.Checked
    End Sub
End Class
