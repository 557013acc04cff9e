' ExportTaskView hosts the export wizard pages, and every page it creates shares one TaskSettings
' object. Initialize fills the ordered Interfaces list with view keys, and CreateFormView turns a
' key into a concrete page when the base class needs it. When a changed page is left,
' OnBeforeDeactiviate clears the dirty flag on dependent pages that are already loaded.
' Credentials and destination validation are read from the base SourceLocation and
' DestinationLocation connections.
Imports Pelvera.XPlica.Client
Imports Pelvera.Windows.Management
Imports Pelvera.XPlica
Imports System.Net
Imports WizardViews
Imports ExportWizard
Imports ActivityLogExport

Imports Pelvera.XPlica.Exporting.Model

Namespace App.ExportTasks
''' <summary>
''' Hosts the export task wizard pages.
''' </summary>
Partial Public Class ExportTaskView
    Inherits ExportViewBase
    Implements IExportTaskHost

    ''' <summary>
    ''' This one object is handed to each page built by CreateFormView, so pages read and change the
    ''' same settings. Pages that already exist were given the earlier object when they were built,
    ''' and the TaskSettings setter does not pass a new object on to them.
    ''' </summary>
    Private _taskSettings As TaskSettings
    Private _credentials As ICredentials
    ''' <summary>
    ''' Creates an instance of controller for the given container and task settings
    ''' </summary>
    ''' <param name="container"></param>
    ''' <param name="settings"></param>
    Public Sub New(ByVal container As Panel, ByVal settings As TaskSettings)
        MyBase.New(container)
        Me.FirstLoad = True
        _taskSettings = settings
    End Sub

    Public Property TaskSettings() As TaskSettings Implements IExportTaskHost.TaskSettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As TaskSettings)
            _taskSettings = value
        End Set
    End Property
    ''' <summary>
    ''' SourceWeb is an alias for the base SourceLocation, and DestinationWeb below is an alias for
    ''' DestinationLocation. Setting either one changes the connection that the credential
    ''' properties and Validate read.
    ''' </summary>
    Public Property SourceWeb() As SiteConnection
        Get
            Return SourceLocation
        End Get
        Set(ByVal value As SiteConnection)
            SourceLocation = value
        End Set
    End Property

    Public Property DestinationWeb() As SiteConnection
        Get
            Return DestinationLocation
        End Get
        Set(ByVal value As SiteConnection)
            DestinationLocation = value
        End Set
    End Property
    ''' <summary>
    ''' Reads through SourceLocation.RequestManager on every access, so it throws
    ''' NullReferenceException if the source connection has not been set.
    ''' </summary>
    Public ReadOnly Property SourceCredential() As ICredentials Implements IExportTaskHost.SourceCredential
        Get
            Return SourceLocation.RequestManager.GetCredentials
        End Get
    End Property
    Public ReadOnly Property DestinationCredential() As ICredentials Implements IExportTaskHost.DestinationCredential
        Get
            Return DestinationLocation.RequestManager.GetCredentials
        End Get
    End Property
    Private _hasXPlicaServices As Boolean
    Public Property HasXPlicaServices() As Boolean Implements IExportTaskHost.HasXPlicaServices
        Get
            Return _hasXPlicaServices
        End Get
        Set(ByVal value As Boolean)
            _hasXPlicaServices = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike _hasXPlicaServices, this flag starts as True. Its value is passed to PermissionsPage
    ''' only when that page is created, so a later change does not reach an existing page.
    ''' </summary>
    Private _hasSourceXPlicaServices As Boolean = True
    Public Property HasSourceXPlicaServices() As Boolean Implements IExportTaskHost.HasSourceXPlicaServices
        Get
            Return _hasSourceXPlicaServices
        End Get
        Set(ByVal value As Boolean)
            _hasSourceXPlicaServices = value
        End Set
    End Property
    ''' <summary>
    ''' Initializes the list of interfaces to be hosted in the container
    ''' </summary>
    Protected Overrides Sub Initialize()
        ' The AddLast order becomes the order of the Interfaces linked list. InsertInterfaceAfter
        ' and RemoveInterface edit this list later.
        Interfaces.AddLast(Strings2.MigrateDestinationSelectForm)
        Interfaces.AddLast(Strings2.MigrateSourceSelectForm)
        Interfaces.AddLast(Strings2.MigrateMappingGridForm)
        Interfaces.AddLast(Strings2.MigrateOptionsForm)
        Interfaces.AddLast(Strings2.MigrateSharePointDBSourceForm)
        Interfaces.AddLast(Strings2.ListSelectForm)
        Interfaces.AddLast(Strings2.MigrateSharePointOnlineSourceForm)
        Interfaces.AddLast(Strings2.MigrateSummaryForm)
        Interfaces.AddLast(Strings2.MigrateTestConnectionDBSources)
        Interfaces.AddLast(Strings2.MigrateXPlica)
        Interfaces.AddLast(Strings2.MigrateOnlineManagement)
        Interfaces.AddLast(Strings2.MigrateXPlicaSearchSettings)
        Interfaces.AddLast(Strings2.MigrateImportSettingsForm)
        Interfaces.AddLast(Strings2.MigrateUseConnectionSettingsForm)
        Interfaces.AddLast(Strings2.ExportToXmlSettings)
    End Sub
    ''' <summary>
    ''' Get the instance of the required interface
    ''' </summary>
    ''' <param name="viewName">Name of the interface</param>
    ''' <returns>Instance of the required interface</returns>
    Protected Overrides Function CreateFormView(ByVal viewName As String) As WizardPageBase
        ' Stays Nothing and is returned as Nothing for any key that matches no Case.
        Dim iview As WizardPageBase = Nothing

        ' Key names do not match page classes: for example, MigrateMappingGridForm builds
        ' DestinationSitePage. When changing a page, find its Case by the key it is registered
        ' under.
        Select Case viewName
            Case Strings2.MigrateDestinationSelectForm
                iview = New ExportViewDh(viewName, _taskSettings)
            Case Strings2.MigrateSourceSelectForm
                iview = New SourceSitePage(viewName, _taskSettings)
            Case Strings2.MigrateMappingGridForm
                iview = New DestinationSitePage(viewName, _taskSettings)
            Case Strings2.MigrateOptionsForm
                iview = New SiteSelectionPage(viewName, _taskSettings)
            Case Strings2.ListSelectForm
                iview = New ExportVersionPage(viewName, _taskSettings)
            Case Strings2.MigrateXPlica
                iview = New SharePointViewsPage(viewName, _taskSettings)
            Case Strings2.MigrateSharePointOnlineSourceForm
                iview = New SharePointColumnsPage(viewName, _taskSettings)
            Case Strings2.MigrateTestConnectionDBSources
                iview = New MetadataLookupPage(viewName, _taskSettings)
            Case Strings2.MigrateXPlicaOptions
                iview = New DateImportPage(viewName, _taskSettings)
            Case Strings2.MigrateSummaryForm
                iview = New MappingTemplatesPage(viewName, _taskSettings)
            Case Strings2.MigrateSQLServerTest
                iview = New ContentTypeWizardPage(viewName, _taskSettings)
            Case Strings2.MigrateXPlicaSearchSettings
                iview = New ExportViewBmpzuz(viewName, _taskSettings)
            Case Strings2.MigrateImportSettingsForm
                iview = New ItemOptionsPage(viewName, _taskSettings)
            Case Strings2.MigrateOnlineManagement
                ' PermissionsPage is the only page that also receives the source XPlica flag, with
                ' the value it has at the moment of creation.
                iview = New PermissionsPage(viewName, _taskSettings, _hasSourceXPlicaServices)
            Case Strings2.MigrateMappingPreviewImport
                iview = New VersioningPage(viewName, _taskSettings)
            Case Strings2.MigrateUseConnectionSettingsForm
                iview = New MigrationRulesPage(viewName, _taskSettings)
            Case Strings2.MigrateTaskRunForm
                iview = New TaskRunView(viewName, _taskSettings)
            Case Strings2.ExportToXmlSettings
                iview = New AuthenticationSchedulePage(viewName, _taskSettings)
            Case Strings2.MigrateSharePointDBSourceForm
                iview = New SharePointOptionsPage(viewName, _taskSettings)
        End Select

        Return iview
    End Function

    ''' <summary>
    ''' Overrides the OnBeforeDeactiviate method to perform the form specific logic
    ''' </summary>
    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            ' Runs only if the host was marked dirty. For example, leaving MigrateSourceSelectForm
            ' after a change validates the destination connection, resets the loaded
            ' MigrateMappingGridForm page, then clears the dirty flag on three pages. Pages that
            ' are not loaded yet are skipped.
            If Me.IsDirty Then
                Select Case ActiveView.ViewName
                    Case Strings2.MigrateSourceSelectForm
                        Me.Validate()
                        If Me.LoadedViews.ContainsKey(Strings2.MigrateMappingGridForm) Then
                            ' If that page does not implement IResettable, the cast throws. The
                            ' Catch below then logs the error, and the SetViewDirty calls after it
                            ' in this Case do not run.
                            DirectCast(Me.LoadedViews.Item(Strings2.MigrateMappingGridForm), IResettable).Reset()
                        End If
                        SetViewDirty(Strings2.MigrateOptionsForm, False)
                        SetViewDirty(Strings2.MigrateOnlineManagement, False)
                        SetViewDirty(Strings2.ExportToXmlSettings, False)

                    Case Strings2.MigrateMappingGridForm
                        Me.Validate()
                        SetViewDirty(Strings2.MigrateOptionsForm, False)
                        SetViewDirty(Strings2.ExportToXmlSettings, False)

                    Case Strings2.ListSelectForm
                        SetViewDirty(Strings2.MigrateXPlicaSearchSettings, False)

                    Case Strings2.MigrateTestConnectionDBSources
                        SetViewDirty(Strings2.MigrateSharePointOnlineSourceForm, False)
                        SetViewDirty(Strings2.MigrateSummaryForm, False)
                        SetViewDirty(Strings2.MigrateXPlicaSearchSettings, False)
                        SetViewDirty(Strings2.MigrateImportSettingsForm, False)
                End Select
            End If
        Catch ex As Exception
            ' Only the message is logged and nothing is rethrown, so deactivation goes on even
            ' after a failure.
            Global.Logging.LogManager.GetLogger().WriteToLog(Strings2.XPlicaLogName, Strings2.BeforeDeactivateCategory, ex.Message)
        Finally
            ' Runs even on error, so the next deactivation does nothing unless the host is marked
            ' dirty again.
            Me.IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try
    End Sub
    ''' <summary>
    ''' Overrides the Validate method to check the destination connection
    ''' </summary>
    Protected Overrides Sub Validate()
        ' AndAlso short-circuits, so BeginRequest is called only when a destination connection
        ' exists. It runs before the base validation.
        Dim v As Boolean = Not (Me.DestinationLocation Is Nothing) AndAlso Me.DestinationLocation.BeginRequest()
        MyBase.Validate()
    End Sub
    Private Sub SetViewDirty(ByVal interfaceKey As String, ByVal IsDirty As Boolean)
        ' Does nothing for views that have not been created yet. Loaded entries are cast to
        ' WizardPageBase to reach SetDirty.
        If Me.LoadedViews.ContainsKey(interfaceKey) Then
            DirectCast(Me.LoadedViews.Item(interfaceKey), WizardPageBase).SetDirty(IsDirty)
        End If
    End Sub
    Private Sub InsertInterfaceAfter(ByVal afterInterfaceKey As String, ByVal newInterfaceKey As String)
        ' Keeps keys unique and does nothing if the anchor key is missing. For example, with A,B,
        ' inserting C after A gives A,C,B, and a second call leaves the list unchanged.
        If Not Me.Interfaces.Contains(newInterfaceKey) Then
            Dim n As LinkedListNode(Of String) = Me.Interfaces.Find(afterInterfaceKey)
            If Not n Is Nothing Then
                Me.Interfaces.AddAfter(n, newInterfaceKey)
            End If
        End If
    End Sub

    Private Sub RemoveInterface(ByVal interfaceKey As String)
        ''''remove from list. necessry to ensure that find control in List does not return a deleted control or to improve performance.
        If Me.Interfaces.Contains(interfaceKey) Then
            Me.Interfaces.Remove(interfaceKey)
        End If
        If Me.LoadedViews.ContainsKey(interfaceKey) Then
            Dim iview As WizardPageBase = DirectCast(Me.LoadedViews.Item(interfaceKey), WizardPageBase)
            ' The entry leaves LoadedViews before Dispose, so a lookup can never return a page
            ' that has been disposed. The cast to Component throws if the page is not a Component.
            Me.LoadedViews.Remove(interfaceKey)
            DirectCast(iview, System.ComponentModel.Component).Dispose()
        End If
    End Sub
End Class
End Namespace
