' Builds a fixed ten-page wizard for the constructor's settings object. It keeps references to the
' filter, move-files, task, result and settings pages so that SetDirty can mark them when an
' earlier page changes. Initialize must run before the Tasksettings setter, which writes the new
' object's task type into the task page.
Imports App.Filters

Namespace TaskWizard2
Friend Class MainTaskPage
    Inherits AppEnvironmentHost.IWizardPageNavigator
    Implements ImportModel.ITaskSettingsOwner, ActivityExport.IImportView

    Private _taskSettings As ImportModel.ContentSource
    Private _taskPage As TaskPage
    Private _filterPage As AdvancedFilterPage
    Private _resultPage As ResultPage
    Private _moveFilesPage As MoveFilesPage
    Private _settingsPage As SettingsPage

    Public Sub New(ByVal settings As ImportModel.ContentSource)
        _taskSettings = settings
    End Sub

    Public Overrides Sub Initialize()
        _filterPage = New AdvancedFilterPage()
        _moveFilesPage = New MoveFilesPage()
        _settingsPage = New SettingsPage(_taskSettings)
        ' Both TaskPage flags are False here, unlike in the other two navigators.
        _taskPage = New TaskPage(False, False)
        _resultPage = New ResultPage(_taskSettings)

        AddPage(New IntroPage())
        AddPage(New WebProfilePage())
        AddPage(_moveFilesPage)
        AddPage(_taskPage)
        AddPage(New ColumnMappingPage(_taskSettings, False))
        AddPage(_resultPage)
        AddPage(New FileOptionsPage(_taskSettings))
        AddPage(_filterPage)
        AddPage(_settingsPage)
        AddPage(New ActivityLogPage())
    End Sub

    Public Overrides Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
        MyBase.SetDirty(page)

        ' A web profile change reaches the move-files and settings pages, while a task page change
        ' reaches only the filter page.
        If TypeOf page Is TaskPage Then
            Me._filterPage.Dirty(True)
        ElseIf TypeOf page Is ColumnMappingPage Then
            Me._resultPage.Dirty(True)
        ElseIf TypeOf page Is WebProfilePage Then
            Me._moveFilesPage.Dirty(True)
            Me._settingsPage.Dirty(True)
        End If
    End Sub

    Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsOwner.Tasksettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            _taskSettings = value
            ' This throws NullReferenceException before Initialize, because _taskPage is created
            ' only there. The cast also requires a ConfigurationSource.
            Me._taskPage.TaskType = DirectCast(_taskSettings, AppEnvironmentHost.ConfigurationSource).GetTaskType()
        End Set
    End Property

    ''' <summary>
    ''' This auto-implemented property satisfies IImportView, and nothing in this class reads or
    ''' writes it.
    ''' </summary>
    Public Property Web As SiteDataResult Implements ActivityExport.IImportView.Web
End Class
End Namespace
