Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class ThisAddIn

    ''' <summary>
    ''' Holds defaults until Startup loads the file; properties read before a load failure keep
    ''' their loaded values.
    ''' </summary>
    Public objSettings As New Settings
    ''' <summary>
    ''' Ends with the platform's separator, since file names are appended to it directly.
    ''' </summary>
    Public SavePath As String = ""
    Public SolutionRibbon As Microsoft.Office.Core.IRibbonUI

    Private WithEvents objExplorer As Outlook.Explorer
    Private frmOpenEmail As frmElraVikEmail

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        ' CreateDirectory does nothing when the folder exists, and it gives the settings and debug
        ' files somewhere to go.
        SavePath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ElraVik") & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(SavePath)

        Try
            objSettings.LoadFromFile(SavePath & "settings.xml")
        Catch ex As Exception
            ' This is logged only if Debug was already true, either from its default or from the
            ' file before the failure.
            DebugGenerator("ThisAddIn_Startup", "Error: " & ex.Message, True)
        End Try
    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
        Return New ContextMenu()
    End Function

    Public Sub OpenAddIn(ByVal fEmailMerge As Boolean)
        DebugGenerator("OpenAddIn", "Merge: " & fEmailMerge.ToString, True)

        ' Each call makes a new form and drops the reference to the previous one, so only the
        ' newest form receives selection changes.
        frmOpenEmail = New frmElraVikEmail
        frmOpenEmail.SetApp = Application
        frmOpenEmail.InInspector = (TypeName(Application.ActiveWindow) = "Inspector")
        frmOpenEmail.EmailMerge = fEmailMerge

        objExplorer = Application.ActiveExplorer
        frmOpenEmail.Show()
    End Sub

    Public Sub OpenPicker(ByVal strPickMode As String)
        frmPicker.DisplayPicker(strPickMode)
    End Sub

    Private Sub objExplorer_SelectionChange() Handles objExplorer.SelectionChange
        ' The user may have closed the form, so disposed forms are skipped.
        If frmOpenEmail IsNot Nothing AndAlso Not frmOpenEmail.IsDisposed Then
            frmOpenEmail.OutlookSelectionChanged()
        End If
    End Sub

End Class
