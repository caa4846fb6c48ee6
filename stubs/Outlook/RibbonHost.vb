' Stand-in for Outlook: the ribbon side of the host. It reads the add-in's customUI XML, calls its
' onLoad once per customUI document with an IRibbonUI, shows the buttons of its tabs and context
' menus, and calls their callbacks (onAction, getLabel, getImage) by name on the ribbon object.

Imports System.Reflection
Imports Microsoft.Office.Core

Public Class RibbonControl
    Implements IRibbonControl

    Private ReadOnly strId As String
    Private ReadOnly objContext As Object
    Private ReadOnly strTag As String

    Public Sub New(strControlId As String, objWindow As Object, strControlTag As String)
        strId = strControlId
        objContext = objWindow
        strTag = strControlTag
    End Sub

    Public ReadOnly Property Id As String Implements IRibbonControl.Id
        Get
            Return strId
        End Get
    End Property

    ''' <summary>The window the control is in: the Explorer or an Inspector.</summary>
    Public ReadOnly Property Context As Object Implements IRibbonControl.Context
        Get
            Return objContext
        End Get
    End Property

    Public ReadOnly Property Tag As String Implements IRibbonControl.Tag
        Get
            Return strTag
        End Get
    End Property
End Class

''' <summary>The host's IRibbonUI: the windows listen for its invalidations and tab activations.</summary>
Public Class RibbonHost
    Implements IRibbonUI

    Private ReadOnly objRibbon As IRibbonExtensibility
    Private ReadOnly setLoaded As New HashSet(Of String)

    ''' <summary>Raised by Invalidate (control id Nothing) and InvalidateControl.</summary>
    Public Event Invalidated(strControlID As String)
    Public Event TabActivated(strTabID As String)

    Public Sub New(objRibbonObject As IRibbonExtensibility)
        objRibbon = objRibbonObject
    End Sub

    ''' <summary>The customUI root of that ribbon id, Nothing when the add-in gives none. Its onLoad is called the first time the document is seen.</summary>
    Public Function GetCustomUI(strRibbonID As String) As XElement
        If objRibbon Is Nothing Then Return Nothing
        Dim strXml As String = objRibbon.GetCustomUI(strRibbonID)
        If String.IsNullOrWhiteSpace(strXml) Then Return Nothing
        Dim xRoot As XElement = XElement.Parse(strXml)
        If setLoaded.Add(strXml) AndAlso xRoot.Attribute("onLoad") IsNot Nothing Then
            CallBack(xRoot.Attribute("onLoad").Value, Me)
        End If
        Return xRoot
    End Function

    ''' <summary>Calls the ribbon object's method of that name; errors are written to stderr, as Office only reports them when asked.</summary>
    Public Function CallBack(strName As String, ParamArray objArgs() As Object) As Object
        Dim objMethod As MethodInfo = objRibbon.GetType().GetMethod(strName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If objMethod Is Nothing Then
            Console.Error.WriteLine("Ribbon callback not found: " & strName)
            Return Nothing
        End If
        Try
            Return objMethod.Invoke(objRibbon, objArgs)
        Catch ex As TargetInvocationException
            Console.Error.WriteLine("Ribbon callback " & strName & " failed: " & ex.InnerException.ToString())
            Return Nothing
        End Try
    End Function

    Public Function ControlOf(xButton As XElement, objContext As Object) As RibbonControl
        Return New RibbonControl(CStr(xButton.Attribute("id")), objContext, CStr(xButton.Attribute("tag")))
    End Function

    Public Function LabelOf(xButton As XElement, objContext As Object) As String
        If xButton.Attribute("getLabel") IsNot Nothing Then
            Return CStr(CallBack(xButton.Attribute("getLabel").Value, ControlOf(xButton, objContext)))
        End If
        Return If(CStr(xButton.Attribute("label")), CStr(xButton.Attribute("id")))
    End Function

    Public Function ImageOf(xButton As XElement, objContext As Object, intSize As Integer) As Image
        If xButton.Attribute("getImage") Is Nothing Then Return Nothing
        Dim objImage As Image = TryCast(CallBack(xButton.Attribute("getImage").Value, ControlOf(xButton, objContext)), Image)
        If objImage Is Nothing Then Return Nothing
        Return New Bitmap(objImage, intSize, intSize)
    End Function

    ''' <summary>Calls the button's onAction with a control whose Id is the button's id.</summary>
    Public Sub DoAction(xButton As XElement, objContext As Object)
        If xButton.Attribute("onAction") Is Nothing Then Exit Sub
        CallBack(xButton.Attribute("onAction").Value, ControlOf(xButton, objContext))
    End Sub

    Public Shared Function ButtonsOf(xParent As XElement) As IEnumerable(Of XElement)
        Return xParent.Descendants().Where(Function(x) x.Name.LocalName = "button" OrElse x.Name.LocalName = "toggleButton")
    End Function

    Public Shared Function ElementsNamed(xRoot As XElement, strName As String) As IEnumerable(Of XElement)
        Return xRoot.Descendants().Where(Function(x) x.Name.LocalName = strName)
    End Function

#Region "IRibbonUI"

    Public Sub Invalidate() Implements IRibbonUI.Invalidate
        RaiseEvent Invalidated(Nothing)
    End Sub

    Public Sub InvalidateControl(ControlID As String) Implements IRibbonUI.InvalidateControl
        RaiseEvent Invalidated(ControlID)
    End Sub

    Public Sub ActivateTab(ControlID As String) Implements IRibbonUI.ActivateTab
        RaiseEvent TabActivated(ControlID)
    End Sub

#End Region
End Class

''' <summary>A window's ribbon: the add-in's tabs, groups and buttons of one customUI.</summary>
Public Class RibbonBar
    Inherits TabControl

    Private ReadOnly objHost As RibbonHost
    Private ReadOnly objContext As Object
    Private ReadOnly lstButtons As New List(Of KeyValuePair(Of Button, XElement))
    Private ReadOnly lstGroups As New List(Of GroupBox)

    ''' <summary>Raised around each onAction, so the window can hand its edits to the item before and show the item again after.</summary>
    Public Event BeforeAction()
    Public Event AfterAction()

    Public Sub New(objRibbonHost As RibbonHost, xRoot As XElement, objWindow As Object)
        objHost = objRibbonHost
        objContext = objWindow
        Dock = DockStyle.Top
        Height = 110
        If xRoot IsNot Nothing Then
            For Each xTab As XElement In RibbonHost.ElementsNamed(xRoot, "tab")
                Dim tabPage As New TabPage(If(CStr(xTab.Attribute("label")), CStr(xTab.Attribute("id")))) With {.Name = CStr(xTab.Attribute("id"))}
                Dim pnlGroups As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
                For Each xGroup As XElement In xTab.Elements().Where(Function(x) x.Name.LocalName = "group")
                    Dim grpGroup As New GroupBox With {.Text = CStr(xGroup.Attribute("label"))}
                    Dim pnlButtons As New FlowLayoutPanel With {.Location = New Point(6, 18), .AutoSize = True, .WrapContents = False}
                    For Each xButton As XElement In RibbonHost.ButtonsOf(xGroup)
                        Dim btnButton As New Button With {.Name = CStr(xButton.Attribute("id")), .AutoSize = True}
                        AddHandler btnButton.Click, Sub() RunAction(xButton)
                        lstButtons.Add(New KeyValuePair(Of Button, XElement)(btnButton, xButton))
                        pnlButtons.Controls.Add(btnButton)
                    Next
                    grpGroup.Controls.Add(pnlButtons)
                    lstGroups.Add(grpGroup)
                    pnlGroups.Controls.Add(grpGroup)
                Next
                tabPage.Controls.Add(pnlGroups)
                TabPages.Add(tabPage)
            Next
        End If
        RefreshButtons(Nothing)
        AddHandler objHost.Invalidated, AddressOf RefreshButtons
        AddHandler objHost.TabActivated, AddressOf SelectTabById
    End Sub

    ''' <summary>The button of that id, Nothing if the ribbon has none.</summary>
    Public Function FindButton(strId As String) As Button
        Return lstButtons.Where(Function(p) p.Key.Name = strId).Select(Function(p) p.Key).FirstOrDefault()
    End Function

    Public Sub RunAction(xButton As XElement)
        RaiseEvent BeforeAction()
        objHost.DoAction(xButton, objContext)
        RaiseEvent AfterAction()
    End Sub

    Private Sub RefreshButtons(strControlID As String)
        For Each pair In lstButtons
            If strControlID IsNot Nothing AndAlso pair.Key.Name <> strControlID Then Continue For
            Dim fLarge As Boolean = CStr(pair.Value.Attribute("size")) = "large"
            pair.Key.Text = objHost.LabelOf(pair.Value, objContext)
            pair.Key.Image = objHost.ImageOf(pair.Value, objContext, If(fLarge, 32, 16))
            pair.Key.TextImageRelation = If(fLarge, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
            pair.Key.MinimumSize = If(fLarge, New Size(0, 64), New Size(0, 0))
        Next
        ' A group is as big as its row of buttons.
        For Each grpGroup As GroupBox In lstGroups
            Dim szButtons As Size = grpGroup.Controls(0).PreferredSize
            grpGroup.Size = New Size(szButtons.Width + 12, szButtons.Height + 26)
        Next
    End Sub

    Private Sub SelectTabById(strTabID As String)
        If TabPages.ContainsKey(strTabID) Then SelectedTab = TabPages(strTabID)
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            RemoveHandler objHost.Invalidated, AddressOf RefreshButtons
            RemoveHandler objHost.TabActivated, AddressOf SelectTabById
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
