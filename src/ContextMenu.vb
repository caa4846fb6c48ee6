' Supplies the ribbon XML and the callbacks it uses for the add-in's custom buttons. GetCustomUI
' answers the host's request for each ribbon ID with XML read from the assembly's embedded
' resources, and Ribbon_Load keeps the ribbon it is given. The remaining methods return icons and
' labels or forward button clicks to Globals.ThisAddIn.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

''' <summary>
''' COM visibility lets the Office host find and call the ribbon callbacks on this class by name.
''' </summary>
<ComVisible(True)>
Public Class ContextMenu
    Implements IRibbonExtensibility

    Public ribbon As IRibbonUI

    ''' <summary>
    ''' The explorer and read windows share one XML document and the compose window gets another.
    ''' Any other ID returns Nothing, so no custom UI is added there.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements IRibbonExtensibility.GetCustomUI
        Select Case ribbonID
            Case "Microsoft.Outlook.Explorer", "Microsoft.Outlook.Mail.Read"
                Return GetResourceText("TorteRo.ReadMenu.xml")
            Case "Microsoft.Outlook.Mail.Compose"
                Return GetResourceText("TorteRo.ComposeMenu.xml")
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' The ribbon is stored both here and on the add-in object, so a handle to it is also kept
    ''' outside this class.
    ''' </summary>
    Public Sub Ribbon_Load(ByVal ribbonUI As IRibbonUI)
        Me.ribbon = ribbonUI
        Globals.ThisAddIn.SolutionRibbon = ribbonUI
    End Sub

    ''' <summary>
    ''' The icons are stored as icon resources and converted to bitmaps for the ribbon.
    ''' </summary>
    Public Function GetElraVikContextIcon(control As IRibbonControl) As Object
        Return My.Resources.email_upload_icon.ToBitmap()
    End Function

    Public Function GetElraVikContextLabel(control As IRibbonControl) As Object
        Return "Send Email to ElraVik"
    End Function

    Public Function GetAttachedDocumentsIcon(control As IRibbonControl) As Object
        Return My.Resources.attached_documents_icon.ToBitmap()
    End Function

    Public Function GetEmailRecipientsIcon(control As IRibbonControl) As Object
        Return My.Resources.email_recipients_icon.ToBitmap()
    End Function

    Public Function GetEmailMergeIcon(control As IRibbonControl) As Object
        Return My.Resources.email_merge_icon.ToBitmap()
    End Function

    ''' <summary>
    ''' Acts only when an inspector window is active or the explorer has a selection. Only the
    ''' button with Id "btnElraVikTabMerge" passes True to OpenAddIn. Any exception, such as a
    ''' missing explorer, is discarded.
    ''' </summary>
    Public Sub DoElraVikContextAction(ByVal control As IRibbonControl)
        Try
            If TypeName(Globals.ThisAddIn.Application.ActiveWindow) = "Inspector" OrElse
                    Globals.ThisAddIn.Application.ActiveExplorer.Selection IsNot Nothing Then
                Globals.ThisAddIn.OpenAddIn(control.Id = "btnElraVikTabMerge")
            End If
        Catch
            'intentionally ignored
        End Try
    End Sub

    ''' <summary>
    ''' The four picker actions differ only in the key string each one passes to OpenPicker.
    ''' </summary>
    Public Sub DoElraVikDisplayAttachedDocumentsAction(ByVal control As IRibbonControl)
        Globals.ThisAddIn.OpenPicker("AttachedDocuments")
    End Sub

    Public Sub DoElraVikDisplayEmailRecipientsToAction(ByVal control As IRibbonControl)
        Globals.ThisAddIn.OpenPicker("EmailRecipientsTo")
    End Sub

    Public Sub DoElraVikDisplayEmailRecipientsCCAction(ByVal control As IRibbonControl)
        Globals.ThisAddIn.OpenPicker("EmailRecipientsCC")
    End Sub

    Public Sub DoElraVikDisplayEmailRecipientsBCCAction(ByVal control As IRibbonControl)
        Globals.ThisAddIn.OpenPicker("EmailRecipientsBCC")
    End Sub

    ''' <summary>
    ''' Compares names case-insensitively and returns the text of the first match, or Nothing when
    ''' no embedded resource has that name.
    ''' </summary>
    Friend Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        For i = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next

        Return Nothing
    End Function

End Class
