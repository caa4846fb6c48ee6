''' <summary>
''' Checks the add-in that AddInHost starts once for the whole run. It covers the SavePath and
''' settings that startup read from the prepared config folder, the ribbon XML given for each ribbon
''' id, the login result without a service reference, and how the ribbon objects' load callbacks
''' keep the IRibbonUI they are handed. All tests share that one objAddIn. So the startup test reads
''' values AddInHost captured right after startup, before any NewSavePath, and the ribbon test
''' clears SolutionRibbon before checking it. The last test starts a server, selects or opens mails
''' in the Outlook windows and runs the message loop until the form reports Connected.
''' </summary>
Public Class AddInTests

    ''' <summary>
    ''' Does nothing on any call; only its identity matters, checked with Assert.Same after a load
    ''' callback.
    ''' </summary>
    Private Class RibbonUI
        Implements Microsoft.Office.Core.IRibbonUI
        Public Sub Invalidate() Implements Microsoft.Office.Core.IRibbonUI.Invalidate
        End Sub
        Public Sub InvalidateControl(ControlID As String) Implements Microsoft.Office.Core.IRibbonUI.InvalidateControl
        End Sub
        Public Sub ActivateTab(ControlID As String) Implements Microsoft.Office.Core.IRibbonUI.ActivateTab
        End Sub
    End Class

    <Fact>
    Public Sub Startup_SetsSavePathAndLoadsSettings_TheRibbonObjectKeepsItsRibbonUI()
        ' The trailing separator is part of SavePath, since file names are appended to it by plain
        ' concatenation, as in NewSavePath.
        Assert.Equal(Path.Combine(strStartupConfigFolder, "ElraVik") & Path.DirectorySeparatorChar, strStartupSavePath)
        Assert.Equal("startup", objStartupSettings.UserName)
        Assert.Equal("Filed", objStartupSettings.Category)

        Dim objMenu As TorteRo.ContextMenu = objAddIn.GetRibbonExtensibility()
        Dim objRibbonUI As New RibbonUI
        objMenu.Ribbon_Load(objRibbonUI)
        Assert.Same(objRibbonUI, objMenu.ribbon)
        Assert.Same(objRibbonUI, objAddIn.SolutionRibbon)
    End Sub

    <Fact>
    Public Sub GetCustomUI_GivesTheReadMenuToExplorerAndReadWindows_TheComposeMenuToComposeWindows_NothingElsewhere()
        Dim objMenu As New TorteRo.ContextMenu

        Dim strExplorer As String = objMenu.GetCustomUI("Microsoft.Outlook.Explorer")
        Assert.Contains("id=""btnElraVikTab""", strExplorer)
        Assert.Contains("btnElraVikTabMerge", strExplorer)
        Assert.Contains("<contextMenus>", strExplorer)
        ' Explorer and read windows get the very same XML string.
        Assert.Equal(strExplorer, objMenu.GetCustomUI("Microsoft.Outlook.Mail.Read"))

        Dim strCompose As String = objMenu.GetCustomUI("Microsoft.Outlook.Mail.Compose")
        Assert.Contains("DoElraVikDisplayAttachedDocumentsAction", strCompose)
        Assert.Contains("DoElraVikDisplayEmailRecipientsBCCAction", strCompose)

        Assert.Null(objMenu.GetCustomUI("Microsoft.Outlook.Appointment"))
    End Sub

    <Fact>
    Public Sub Login_ReportsNoServiceReferenceDefined_WhileNoReferenceIsDefined()
        ' A second call gives the same state, and no ActiveProxy is left behind.
        Assert.Equal(TorteRo.ThisAddIn.LoginState.NO_SERVICE_REFERENCE_DEFINED, objAddIn.Login())
        Assert.Equal(TorteRo.ThisAddIn.LoginState.NO_SERVICE_REFERENCE_DEFINED, objAddIn.Login())
        Assert.Null(objAddIn.ActiveProxy)
    End Sub

    <Fact>
    Public Sub Ribbon_GivesItsXml_AndRibbonLoadMakesItsRibbonUITheAddIns()
        ' Cleared first so the check below sees only what RibbonLoad stores.
        objAddIn.SolutionRibbon = Nothing
        Dim objRibbon As New TorteRo.Ribbon

        Assert.Contains("onLoad=""RibbonLoad""", objRibbon.GetCustomUI("Microsoft.Outlook.Explorer"))

        Dim objRibbonUI As New RibbonUI
        objRibbon.RibbonLoad(objRibbonUI)
        Assert.Same(objRibbonUI, objAddIn.SolutionRibbon)
    End Sub

    <Fact>
    Public Sub SendEmailToElraVik_OpensTheFormOnTheSelectedMails_OrOnTheMailOpenInAnInspector()
        Using objServer As ElraVikServer = StartServer()
            Dim objFirst As Object = NewMail("Inbox", "First"), objSecond As Object = NewMail("Sent Items", "Second")
            objApplication.ActiveExplorer.Activate()
            ' Two mails from different folders are selected, and CurrentSelection must hold both
            ' in this order.
            objApplication.ActiveExplorer.SetSelection(objFirst, objSecond)
            Dim frm As TorteRo.frmElraVikEmail = OpenEmailForm("btnElraVikContextMultiple")
            Assert.False(frm.InInspector)
            WaitUntil(Function() StatusText(frm) = "Connected")
            Assert.Equal({objFirst, objSecond}, frm.CurrentSelection)

            Dim objOpen As Object = NewMail("Inbox", "Open")
            ' With an inspector open, the same button opens the form on that inspector's mail
            ' instead of the explorer selection.
            objApplication.OpenInspector(objOpen)
            frm = OpenEmailForm()
            Assert.True(frm.InInspector)
            WaitUntil(Function() StatusText(frm) = "Connected")
            Assert.Equal({objOpen}, frm.CurrentSelection)
            Assert.Equal("Email Received", Find(Of ComboBox)(frm, "cboDocumentCategory").Text)
            frm.Close()
            ' The inspector is closed so later tests work with the explorer again.
            objApplication.ActiveInspector.Close()
        End Using
    End Sub

End Class
