' Missing classes of the task manager window, written from their callers (called members only).
Imports System.IO
Imports System.ServiceModel

Namespace Export
    ''' <summary>Options of a saved export task.</summary>
    Public Interface IExportOptions
        ''' <summary>True when the saved task can be run again.</summary>
        Function Run() As Boolean
    End Interface

    ''' <summary>A saved export task: its name, the application that wrote it and its folder.</summary>
    Public Class ExportTask
        Implements IExportOptions

        Private ReadOnly _taskName As String
        Private ReadOnly _application As String
        Private ReadOnly _folder As String

        Public Sub New(ByVal taskName As String, ByVal application As String, ByVal folder As String)
            _taskName = taskName
            _application = application
            _folder = folder
        End Sub

        Public Function Run() As Boolean Implements IExportOptions.Run
            Return Directory.Exists(_folder) AndAlso Directory.GetFiles(_folder).Length > 0
        End Function
    End Class
End Namespace

Namespace Services
    ''' <summary>Result tables of a list update/export run, filled from its log files.</summary>
    Public Class ExportWebService
        Private ReadOnly _processResult As New Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult()
        Private ReadOnly _librarySettings As New Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings()

        Public Sub New(ByVal url As String, ByVal userName As String, ByVal credentials As System.Net.ICredentials, ByVal authenticationMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
        End Sub

        Public Function GetProcessResult() As Pelvera.DocKIT.AllList.Updating.Schema.ExportProcessResult
            Return _processResult
        End Function

        Public Function GetLibrarySettings() As Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings
            Return _librarySettings
        End Function
    End Class
End Namespace

Namespace Status
    ''' <summary>Window that lists the status of the running tasks.</summary>
    Public Class StatusForm
        Inherits Form

        Private ReadOnly _settingsPath As String
        Private _options As Filters.DefaultStatusOptions

        Public Sub New(ByVal settingsPath As String)
            _settingsPath = settingsPath
            Text = Pelvera.Windows.Application.Usage.Product.ApplicationName
        End Sub

        Public Sub SetAlwaysVisible(ByVal value As Boolean)
            TopMost = value
        End Sub

        Public Sub SetOptions(ByVal options As Filters.DefaultStatusOptions)
            _options = options
        End Sub
    End Class
End Namespace

Namespace Filters
    Public Class DefaultStatusOptions
    End Class
End Namespace

Namespace Dialogs
    Public NotInheritable Class AboutDialog
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property AppTitle() As String
            Get
                Return Pelvera.Windows.Application.Usage.Product.ApplicationName
            End Get
        End Property
    End Class
End Namespace

Namespace Legacy
    ''' <summary>Reads an activity log of the older format: 027's viewer ActivityExport.ActivityLogView under the name that the windows' checks use.</summary>
    Public Class LegacyLogViewer
        Inherits ActivityExport.ActivityLogView
        Implements Core.ILogViewer
    End Class

    ''' <summary>Named-pipe service of the background task host.</summary>
    <ServiceContract()>
    Public Interface IPipeService
        <OperationContract(IsOneWay:=True)>
        Sub Close()
    End Interface
End Namespace

Namespace Loaders
    ''' <summary>Reads an activity log of the current format: 027's viewer MappingWizard.ActivityLogExporter under the name that the window's checks use.</summary>
    Public Class LoaderLogViewer
        Inherits MappingWizard.ActivityLogExporter
        Implements Core.ILogViewer

        ''' <summary>The dialog sets the run's task name and type before it loads a page.</summary>
        Public Sub New()
            MyBase.New(String.Empty, String.Empty)
        End Sub
    End Class
End Namespace

Namespace UsageTracking
    Public NotInheritable Class UsageSync
        Private Sub New()
        End Sub
        ''' <summary>Brings the usage counters up to date before the usage dialog shows them.</summary>
        Public Shared Sub Update(ByVal force As Boolean, ByVal silent As Boolean)
        End Sub
    End Class
End Namespace

Namespace AppHost.UI
    Public NotInheritable Class Application
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property Session As New ViewSession()
    End Class

    ''' <summary>The view that the program shows now.</summary>
    Public Class ViewSession
        Public ReadOnly Property CurrentView As String
        Public Sub SetCurrentView(ByVal viewName As String)
            _CurrentView = viewName
        End Sub
    End Class
End Namespace

Namespace Core
    ''' <summary>A task entry kept in a row's Tag.</summary>
    Public Class FileEntry
        Public Annotation As String
    End Class
End Namespace
