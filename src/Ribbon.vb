' Supplies Outlook with the ribbon markup from an embedded resource and, once the ribbon loads,
' hands the ribbon UI object to the add-in through ActivateThisRibbon so other code can reach it.
' StartNewThread runs a delegate on a background STA thread, off the UI thread.
Imports Office = Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports System.Threading

<System.Runtime.InteropServices.ComVisible(True)>
Partial Public Class Ribbon
    Implements Office.IRibbonExtensibility


#Region "Public Members"

    ' Connection state image members
    Public connectingImage As Bitmap = My.Resources.Connecting
    Public authImage As Bitmap = My.Resources.Authenticated

    ' Multi-Threading members
    Private errMsg As String
    Private helperThread As Thread
    Private helperThreadState As Boolean
    Private lockObject As New Object

#End Region

#Region "Ribbon XML"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The ribbon ID is ignored, so every ribbon type that Outlook asks about gets the same markup.
    ''' </summary>
    Public Function GetCustomUI(ByVal RibbonID As String) As String Implements Office.IRibbonExtensibility.GetCustomUI

        Return GetResourceText("TorteRo.Ribbon.xml")

    End Function

#End Region

#Region "Ribbon Callbacks"

    Public Sub RibbonLoad(ByVal ribbon As Office.IRibbonUI)

        Call ActiveThisRibbon.ActivateThisRibbon(ribbon)

    End Sub

#End Region

#Region "Helper Functions"

    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Return ContextMenu.GetResourceText(resourceName)
    End Function

    ' Start new thread and pass it appropriate method delegate
    Private Function StartNewThread(ByVal Method As System.Threading.ParameterizedThreadStart) As Thread

        Dim newThread As New Threading.Thread(Method)
        ' The apartment has to be set before Start, because it can't be changed once the thread is
        ' running.
        newThread.SetApartmentState(ApartmentState.STA)
        ' A background thread won't keep the process alive when the host exits.
        newThread.IsBackground = True
        ' Start is called without an argument, so the delegate receives Nothing as its parameter.
        newThread.Start()

        Return newThread

    End Function

#End Region

End Class

Module ActiveThisRibbon

    ''' <summary>
    ''' Makes the ribbon UI the add-in's, as ContextMenu.Ribbon_Load does for its own.
    ''' </summary>
    Public Sub ActivateThisRibbon(ByVal ribbon As Microsoft.Office.Core.IRibbonUI)
        Globals.ThisAddIn.SolutionRibbon = ribbon
    End Sub

End Module
