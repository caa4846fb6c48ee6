' Stand-in for the VSTO runtime (Microsoft.Office.Tools.Outlook and Microsoft.Office.Tools.Ribbon),
' which cannot be had here. The host constructs the add-in with a Factory and a service provider
' and drives it through StartAddIn, ShutdownAddIn and GetRibbonExtensibility.

Namespace Microsoft.Office.Tools.Ribbon

    ''' <summary>
    ''' The add-in base keeps its constructor arguments and answers GetHostItem by type alone from
    ''' the service provider, leaving the name unused and giving Nothing when there is no provider.
    ''' Each form-region lookup builds the requested collection type over a new empty list. Its
    ''' ribbon object is Nothing unless a subclass overrides CreateRibbonExtensibilityObject.
    ''' </summary>
    Public Class RibbonFactory
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly objFactory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            objFactory = factory
        End Sub
    End Class

    Public Enum ControlImageType
        OfficeImage = 0
        CustomImage = 1
    End Enum

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    Public Class Factory
        Private ReadOnly objRibbonFactory As New Global.Microsoft.Office.Tools.Ribbon.RibbonFactory

        Public Function GetRibbonFactory() As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory
            Return objRibbonFactory
        End Function
    End Class

    Public Interface IFormRegion
    End Interface

    Public MustInherit Class FormRegionCollectionBase
        Private ReadOnly lstRegions As IList(Of IFormRegion)

        Public Sub New(list As IList(Of IFormRegion))
            lstRegions = If(list, New List(Of IFormRegion))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstRegions.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As IFormRegion
            Get
                Return lstRegions(index)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The base of ThisAddIn. The host calls StartAddIn (Initialize, then the Startup event),
    ''' GetRibbonExtensibility (the add-in's ribbon object) and ShutdownAddIn.
    ''' </summary>
    Public MustInherit Class OutlookAddInBase
        Private ReadOnly objFactory As Factory
        Private ReadOnly objServiceProvider As IServiceProvider
        Private ReadOnly strPrimaryCookie As String
        Private ReadOnly strIdentifier As String

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            objFactory = factory
            objServiceProvider = serviceProvider
            strPrimaryCookie = primaryCookie
            strIdentifier = identifier
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        ''' <summary>The host object of the given type, as the service provider gives it (Nothing if it has none).</summary>
        Protected Function GetHostItem(Of T)(type As Type, name As String) As T
            If objServiceProvider Is Nothing Then Return Nothing
            Return CType(objServiceProvider.GetService(type), T)
        End Function

        Protected Overridable Function CreateRibbonExtensibilityObject() As Global.Microsoft.Office.Core.IRibbonExtensibility
            Return Nothing
        End Function

        Public Function GetFormRegions() As IList(Of IFormRegion)
            Return New List(Of IFormRegion)
        End Function

        Public Function GetFormRegions(explorer As Global.Microsoft.Office.Interop.Outlook.Explorer, type As Type) As Object
            Return Activator.CreateInstance(type, New Object() {GetFormRegions()})
        End Function

        Public Function GetFormRegions(inspector As Global.Microsoft.Office.Interop.Outlook.Inspector, type As Type) As Object
            Return Activator.CreateInstance(type, New Object() {GetFormRegions()})
        End Function

#Region "Host entry points"

        Public Sub StartAddIn()
            Initialize()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Sub ShutdownAddIn()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Function GetRibbonExtensibility() As Global.Microsoft.Office.Core.IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function

#End Region
    End Class

End Namespace
