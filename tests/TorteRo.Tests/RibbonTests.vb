Public Class RibbonTests

    <Fact>
    Public Sub GetCustomUI_GivesTheReadMenuToExplorerAndReadWindows_TheComposeMenuToComposeWindows_NothingElsewhere()
        Dim objMenu As New TorteRo.ContextMenu

        Dim strExplorer As String = objMenu.GetCustomUI("Microsoft.Outlook.Explorer")
        Assert.Contains("btnElraVikTab""", strExplorer)
        Assert.Contains("btnElraVikTabMerge", strExplorer)
        Assert.Contains("onLoad=""Ribbon_Load""", strExplorer)
        Assert.Equal(strExplorer, objMenu.GetCustomUI("Microsoft.Outlook.Mail.Read"))

        Dim strCompose As String = objMenu.GetCustomUI("Microsoft.Outlook.Mail.Compose")
        Assert.Contains("DoElraVikDisplayAttachedDocumentsAction", strCompose)
        Assert.Contains("DoElraVikDisplayEmailRecipientsBCCAction", strCompose)

        Assert.Null(objMenu.GetCustomUI("Microsoft.Outlook.Appointment"))
    End Sub

End Class
