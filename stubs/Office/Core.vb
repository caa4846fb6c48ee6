' Stand-in for the Office core library (Microsoft.Office.Core, office.dll), which cannot be had here.
' Only the ribbon interfaces the add-in implements or is handed by its host.

Namespace Microsoft.Office.Core

    ''' <summary>What the host asks an add-in's ribbon object for: the customUI XML of one ribbon id.</summary>
    Public Interface IRibbonExtensibility
        Function GetCustomUI(RibbonID As String) As String
    End Interface

    ''' <summary>The host's handle on a loaded customUI, given to its onLoad callback.</summary>
    Public Interface IRibbonUI
        Sub Invalidate()
        Sub InvalidateControl(ControlID As String)
        Sub ActivateTab(ControlID As String)
    End Interface

    ''' <summary>The control whose callback the host calls.</summary>
    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
        ReadOnly Property Tag As String
    End Interface

End Namespace
