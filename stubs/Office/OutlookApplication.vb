' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook), which cannot be had here.
' The application, its folders, its explorer and inspectors, all kept in memory. The host (or a
' test) fills the folders, sets the explorer's selection and activates windows; an item's Display
' opens an inspector on it and raises ItemDisplay, which the host answers with a window.

Namespace Microsoft.Office.Interop.Outlook

    Public Class Application
        Implements IServiceProvider

        Private ReadOnly objExplorer As Explorer
        Private objActiveWindow As Object

        ''' <summary>Raised by an item's Display, after its inspector has been opened and made active.</summary>
        Public Event ItemDisplay(objItem As Object)

        Public Sub New()
            objExplorer = New Explorer(Me)
            objActiveWindow = objExplorer
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ''' <summary>The mail folders, e.g. Inbox and Sent Items, in the order they were added.</summary>
        Public ReadOnly Property Folders As New List(Of Folder)

        ''' <summary>The Exchange users, distribution lists and other entries that Recipient.Resolve finds.</summary>
        Public ReadOnly Property AddressBook As New List(Of AddressEntry)

        ''' <summary>The open inspectors, oldest first.</summary>
        Public ReadOnly Property Inspectors As New List(Of Inspector)

        ''' <summary>The folder of that name, added if missing (FolderPath \\Mailbox\name).</summary>
        Public Function AddFolder(strName As String) As Folder
            Dim objFolder As Folder = Folders.FirstOrDefault(Function(f) String.Equals(f.Name, strName, StringComparison.OrdinalIgnoreCase))
            If objFolder Is Nothing Then
                objFolder = New Folder(Me, strName)
                Folders.Add(objFolder)
            End If
            Return objFolder
        End Function

        Public Function ActiveExplorer() As Explorer
            Return objExplorer
        End Function

        ''' <summary>The inspector last made active, else the newest open one; Nothing when none is open.</summary>
        Public Function ActiveInspector() As Inspector
            If TypeOf objActiveWindow Is Inspector Then Return objActiveWindow
            Return Inspectors.LastOrDefault()
        End Function

        ''' <summary>The explorer or the inspector made active last.</summary>
        Public Function ActiveWindow() As Object
            Return objActiveWindow
        End Function

        Public Function CreateItem(ItemType As OlItemType) As Object
            If ItemType <> OlItemType.olMailItem Then Throw New ArgumentException("Only mail items can be created here.", "ItemType")
            Dim objMail As New MailItem
            objMail.Application = Me
            ' A new item lives in Drafts until it is saved or sent.
            objMail.Parent = AddFolder("Drafts")
            Return objMail
        End Function

        ''' <summary>Opens an inspector on the item (or finds the one already open on it) and makes it the active window.</summary>
        Public Function OpenInspector(objItem As Object) As Inspector
            Dim objInspector As Inspector = Inspectors.FirstOrDefault(Function(i) i.CurrentItem Is objItem)
            If objInspector Is Nothing Then
                objInspector = New Inspector(Me, objItem)
                Inspectors.Add(objInspector)
            End If
            objInspector.Activate()
            Return objInspector
        End Function

        Friend Sub DisplayItem(objItem As Object)
            OpenInspector(objItem)
            RaiseEvent ItemDisplay(objItem)
        End Sub

        Friend Sub SetActiveWindow(objWindow As Object)
            objActiveWindow = objWindow
        End Sub

        Friend Sub RemoveInspector(objInspector As Inspector)
            Inspectors.Remove(objInspector)
            If objActiveWindow Is objInspector Then objActiveWindow = objExplorer
        End Sub

        ''' <summary>VSTO's GetHostItem asks for the Application through this.</summary>
        Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
            If serviceType IsNot Nothing AndAlso serviceType.IsInstanceOfType(Me) Then Return Me
            Return Nothing
        End Function
    End Class

    Public Class Folder
        Private ReadOnly objApplication As Application
        Private ReadOnly strName As String

        Friend Sub New(objApp As Application, strFolderName As String)
            objApplication = objApp
            strName = strFolderName
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return objApplication
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return strName
            End Get
        End Property

        Public ReadOnly Property FolderPath As String
            Get
                Return "\\Mailbox\" & strName
            End Get
        End Property

        Public ReadOnly Property Items As New List(Of Object)

        ''' <summary>Files the mail in this folder: its Parent becomes this folder and it gets an EntryID.</summary>
        Public Function AddItem(objMail As MailItem) As MailItem
            If TypeOf objMail.Parent Is Folder AndAlso objMail.Parent IsNot Me Then
                DirectCast(objMail.Parent, Folder).Items.Remove(objMail)
            End If
            objMail.Parent = Me
            If objMail.Application Is Nothing Then objMail.Application = objApplication
            If String.IsNullOrEmpty(objMail.EntryID) Then objMail.EntryID = MailItem.NewEntryID()
            If Not Items.Contains(objMail) Then Items.Add(objMail)
            Return objMail
        End Function
    End Class

    Public Class Explorer
        Private ReadOnly objApplication As Application
        Private objSelection As New Selection(New List(Of Object))

        Public Event SelectionChange()

        Friend Sub New(objApp As Application)
            objApplication = objApp
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return objApplication
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return objSelection
            End Get
        End Property

        ''' <summary>Makes these items the selection and raises SelectionChange.</summary>
        Public Sub SetSelection(ParamArray objItems() As Object)
            objSelection = New Selection(New List(Of Object)(If(objItems, New Object() {})))
            RaiseEvent SelectionChange()
        End Sub

        ''' <summary>Makes the explorer the application's active window.</summary>
        Public Sub Activate()
            objApplication.SetActiveWindow(Me)
        End Sub
    End Class

    Public Class Selection
        Implements IEnumerable

        Private ReadOnly lstItems As List(Of Object)

        Friend Sub New(lstSelected As List(Of Object))
            lstItems = lstSelected
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstItems.Count
            End Get
        End Property

        ''' <summary>1-based, as Outlook's collections are.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return lstItems(CInt(Index) - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return lstItems.GetEnumerator()
        End Function
    End Class

    Public Class Inspector
        Private ReadOnly objApplication As Application
        Private ReadOnly objCurrentItem As Object

        Friend Sub New(objApp As Application, objItem As Object)
            objApplication = objApp
            objCurrentItem = objItem
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return objApplication
            End Get
        End Property

        Public ReadOnly Property CurrentItem As Object
            Get
                Return objCurrentItem
            End Get
        End Property

        ''' <summary>Makes this inspector the application's active window.</summary>
        Public Sub Activate()
            objApplication.SetActiveWindow(Me)
        End Sub

        ''' <summary>Closes the inspector; if it was active, the explorer becomes the active window.</summary>
        Public Sub Close()
            objApplication.RemoveInspector(Me)
        End Sub
    End Class

End Namespace
