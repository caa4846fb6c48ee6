Imports System.Threading
Imports Outlook = Microsoft.Office.Interop.Outlook

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The add-in, started once for the whole run as the host starts it (Globals takes one add-in a
''' process), and the helpers the tests share: a SavePath of a test's own, mails, forms' controls,
''' waiting with the message loop running, and closing the dialogs a job ends in.
''' </summary>
Public Module AddInHost

    Public ReadOnly objApplication As New Outlook.Application
    Public ReadOnly objAddIn As TorteRo.ThisAddIn
    ''' <summary>What Startup set, before any test changed it.</summary>
    Public ReadOnly strStartupSavePath As String
    Public ReadOnly objStartupSettings As TorteRo.Settings
    Public ReadOnly strStartupConfigFolder As String = NewFolder()

    Sub New()
        ' Startup's SavePath is the application-data folder + ElraVik; Mono takes that folder from
        ' XDG_CONFIG_HOME. A settings.xml is put there first, for Startup to load.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", strStartupConfigFolder)
        Directory.CreateDirectory(Path.Combine(strStartupConfigFolder, "ElraVik"))
        Dim objSaved As New TorteRo.Settings With {.SystemLocation = "http://127.0.0.1:1/", .UserName = "startup", .Category = "Filed"}
        objSaved.SaveToFile(Path.Combine(strStartupConfigFolder, "ElraVik", "settings.xml"))

        objAddIn = New TorteRo.ThisAddIn(New Microsoft.Office.Tools.Outlook.Factory(), objApplication)
        objAddIn.StartAddIn()
        strStartupSavePath = objAddIn.SavePath
        objStartupSettings = objAddIn.objSettings
    End Sub

    Public Function NewFolder() As String
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "TorteRoTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>
    ''' A SavePath and settings of the test's own, as Startup would have left them; update checks are
    ''' off (updatecheck.cfg), so that no form reads the default update page off this machine.
    ''' </summary>
    Public Function NewSavePath(Optional objSettings As TorteRo.Settings = Nothing) As String
        objAddIn.SavePath = NewFolder() & Path.DirectorySeparatorChar
        File.WriteAllText(objAddIn.SavePath & "updatecheck.cfg", "0")
        objAddIn.objSettings = If(objSettings, New TorteRo.Settings)
        Return objAddIn.SavePath
    End Function

    Public Function NewMail(strFolder As String, strSubject As String, Optional strSender As String = "ann@example.com") As Outlook.MailItem
        Dim objMail As Outlook.MailItem = objApplication.CreateItem(Outlook.OlItemType.olMailItem)
        objMail.Subject = strSubject
        objMail.Body = "Body of " & strSubject
        objMail.Sender = New Outlook.AddressEntry(strSender, strSender)
        objMail.To = "bob@example.com"
        objMail.ReceivedTime = #12/1/2026 10:00:00 AM#
        Return objApplication.AddFolder(strFolder).AddItem(objMail)
    End Function

    ''' <summary>A control of the ribbon XML, as the host hands one to a callback.</summary>
    Public Class RibbonControl
        Implements Microsoft.Office.Core.IRibbonControl
        Public Sub New(strId As String)
            Id = strId
        End Sub
        Public ReadOnly Property Id As String Implements Microsoft.Office.Core.IRibbonControl.Id
        Public ReadOnly Property Context As Object Implements Microsoft.Office.Core.IRibbonControl.Context
        Public ReadOnly Property Tag As String = "" Implements Microsoft.Office.Core.IRibbonControl.Tag
    End Class

    ''' <summary>frmElraVikEmail as its ribbon button opens it (any form a test left open is closed first).</summary>
    Public Function OpenEmailForm(Optional strButtonId As String = "btnElraVikTab") As TorteRo.frmElraVikEmail
        For Each objOpen In Application.OpenForms.OfType(Of TorteRo.frmElraVikEmail)().ToList()
            objOpen.Close()
        Next
        Dim objMenu As TorteRo.ContextMenu = objAddIn.GetRibbonExtensibility()
        objMenu.DoElraVikContextAction(New RibbonControl(strButtonId))
        Return OpenForm(Of TorteRo.frmElraVikEmail)()
    End Function

    Public Function StatusText(objForm As Form) As String
        Return Find(Of StatusStrip)(objForm, "ssStatus").Items("sslblStatus").Text
    End Function

    Public Function Find(Of T As Control)(objForm As Form, strName As String) As T
        Return CType(objForm.Controls.Find(strName, True).Single(), T)
    End Function

    ''' <summary>Runs the message loop (timers, Invoke) until the condition holds; fails after intSeconds.</summary>
    Public Sub WaitUntil(fnCondition As Func(Of Boolean), Optional intSeconds As Integer = 30)
        Dim dtmEnd As Date = Now.AddSeconds(intSeconds)
        Do Until fnCondition()
            If Now > dtmEnd Then Throw New TimeoutException("The condition was not met in time")
            Application.DoEvents()
            Thread.Sleep(20)
        Loop
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (strDisplay As IntPtr) As IntPtr
    Private Declare Function XFlush Lib "libX11.so.6" (ptrDisplay As IntPtr) As Integer
    Private Declare Function XTestFakeMotionEvent Lib "libXtst.so.6" (ptrDisplay As IntPtr, intScreen As Integer, intX As Integer, intY As Integer, intDelay As UInteger) As Integer
    Private Declare Function XTestFakeButtonEvent Lib "libXtst.so.6" (ptrDisplay As IntPtr, intButton As UInteger, fPressed As Boolean, intDelay As UInteger) As Integer
    Private ReadOnly ptrDisplay As IntPtr = XOpenDisplay(IntPtr.Zero)

    ''' <summary>
    ''' A left click at that point of the control, given to the X server as a user's click is, so it
    ''' reaches whatever window shows there.
    ''' </summary>
    Public Sub ClickAt(objControl As Control, ptPoint As Point)
        Application.DoEvents()
        Dim ptScreen As Point = objControl.PointToScreen(ptPoint)
        XTestFakeMotionEvent(ptrDisplay, -1, ptScreen.X, ptScreen.Y, 0)
        XTestFakeButtonEvent(ptrDisplay, 1, True, 0)
        XTestFakeButtonEvent(ptrDisplay, 1, False, 0)
        XFlush(ptrDisplay)
    End Sub

    Public Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>
    ''' Watches for a form of that type name (MessageBoxForm for MsgBox and MessageBox) and runs the
    ''' action on it on its own thread once fnReady holds; the returned list gets the text it showed.
    ''' Meant for dialogs that block the test's thread or a worker. Mono can run the action while the
    ''' dialog is still being shown, before its buttons take a click, so it is run again each second
    ''' until that dialog has closed.
    ''' </summary>
    Public Function OnDialog(strTypeName As String, Optional fnAction As Action(Of Form) = Nothing, Optional fnReady As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim lstTexts As New List(Of String)
        Dim objWatcher As New Thread(
            Sub()
                Dim objHandled As Form = Nothing
                Dim dtmEnd As Date = Now.AddMinutes(5)
                Do While Now < dtmEnd
                    Try
                        Dim objDialog As Form = objHandled
                        If objDialog Is Nothing Then
                            objDialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = strTypeName AndAlso f.Visible)
                        ElseIf objDialog.IsDisposed OrElse Not objDialog.Visible Then
                            Exit Do
                        End If
                        If objDialog IsNot Nothing AndAlso (fnReady Is Nothing OrElse CBool(objDialog.Invoke(Function() fnReady(objDialog)))) Then
                            objDialog.Invoke(Sub()
                                                 If objHandled Is Nothing Then lstTexts.Add(DialogText(objDialog))
                                                 objHandled = objDialog
                                                 If fnAction IsNot Nothing Then fnAction(objDialog) Else objDialog.Close()
                                             End Sub)
                            Thread.Sleep(1000)
                        End If
                    Catch
                    End Try
                    Thread.Sleep(50)
                Loop
            End Sub)
        objWatcher.IsBackground = True
        objWatcher.Start()
        Return lstTexts
    End Function

    ''' <summary>A message box's message (Mono keeps it in a field of its MessageBoxForm), else the form's caption.</summary>
    Public Function DialogText(objDialog As Form) As String
        Dim objField = objDialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(objField IsNot Nothing, CStr(objField.GetValue(objDialog)), objDialog.Text)
    End Function

    ''' <summary>
    ''' The server stand-in on a free 127.0.0.1 port, with a copy of its data of the test's own, and
    ''' settings pointing at it as user jsmith.
    ''' </summary>
    Public Function StartServer(Optional strUserName As String = "jsmith", Optional strPassword As String = "elravik1") As ElraVikServer
        Dim strDataFile As String = Path.Combine(NewFolder(), "elravik-data.xml")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "elravik-data.xml"), strDataFile)
        Dim objServer As New ElraVikServer(strDataFile, ElraVikServer.FreePort())
        objServer.Start()
        NewSavePath(New TorteRo.Settings With {.SystemLocation = objServer.Url, .UserName = strUserName, .Password = strPassword,
                                               .SavePassword = True, .ProxyAuthType = TorteRo.ProxyAuthTypes.NoProxy})
        Return objServer
    End Function

End Module
