' Holds the per-instance state of an Outlook add-in form: settings and a save path read from the
' add-in globals, status flags, upload tracking values and data strings. Field initializers run
' when the form is created, before the constructor builds the designer controls, and Dispose
' releases those components.
Imports Microsoft.Office.Tools.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook 'Added to refer to outlook item.
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmElraVikEmail
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbxCountry As System.Windows.Forms.ListBox

    Public AppTitle As String = "ElraVik Outlook Tools v3.2f"
    ''' <summary>
    ''' Read from the add-in's globals during construction, so the add-in must already be
    ''' initialised before this form is created.
    ''' </summary>
    Private WithEvents objSettings As Object = Globals.ThisAddIn.objSettings

    Private SavePath As String = Globals.ThisAddIn.SavePath
    Private fSetupDone As Boolean = False
    Private fMultipleItems As Boolean = False
    Private fWebServiceError As Boolean = False
    Private strEntryID As String = ""
    Private thUploadEmail As Thread

    Public StatusText As String = ""
    Public UploadFileSize As Int64 = -1
    Public UploadDuration As Int64 = 0
    Public UploadRate As Int64 = 250000 '250K/second
    Public IsUploading As Boolean = False
    Public ModuleData As String = ""
    Public CategoryData As String = ""
    Public CountryData As String = ""
    Public StatusData As String = ""
    Public CurrentRecordData As String = ""
    Public MergeTemplateData As String = "" 'Contains merge document merge template
    Public ListsBound As Integer = 0
    Public fOldExchangeLookupMethod As Boolean = False
    Public UpdateFound As Object = False
    Private objUpdateInfo As UpdateInfo = Nothing
    Public ActiveModule As Integer = 2 'Patent
    Public CurrentRecordList As String = ""
    Public BrivalinCustomisation As Boolean = False
    ''' <summary>
    ''' Set to the moment the form instance is created, not when a filter is applied.
    ''' </summary>
    Public CountryFilterStart As DateTime = Now
    Public CountryFilter As String = ""
    Private ReadOnly ColumnSorter As New ListViewSort()
    Private olApp As Microsoft.Office.Interop.Outlook.Application
    Public CurrentSelection As New List(Of Object)
    Public InInspector As Boolean = False
    Public EmailMerge As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the components
        ' throws; when disposing is False, the components are left alone.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
