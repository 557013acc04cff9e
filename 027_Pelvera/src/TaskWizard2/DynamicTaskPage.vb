' Builds a wizard whose pages depend on the task type read from the constructor's settings object.
' Initialize creates the shared filter, settings, result and metadata pages and adds description
' and source pages. It then adds the remaining pages for whichever of three UiText task-type
' strings matches. SetDirty passes each change to the base class, then marks dependent pages. The
' Tasksettings setter swaps the settings object and copies its task type into the task page.
Imports App.Filters

Namespace TaskWizard2
Public Class DynamicTaskPage
    Inherits AppEnvironmentHost.IWizardPageNavigator
    Implements ImportModel.ITaskSettingsOwner

    ''' <summary>
    ''' Passed by reference to the source, mapping, result and settings pages that Initialize
    ''' builds.
    ''' </summary>
    Private _taskSettings As ImportModel.ContentSource
    Private _taskPage As TaskPage
    Private _filterPage As AdvancedFilterPage
    Private _settingsPage As SettingsPage
    Private _resultPage As ResultPage
    Private _excelMetadataPage As ExcelMetadataPage

    Friend Sub New(ByVal settings As ImportModel.ContentSource)
        _taskSettings = settings
    End Sub

    Public Overrides Sub Initialize()
        _excelMetadataPage = New ExcelMetadataPage(False, TaskWizard.UiText.flp())
        _filterPage = New AdvancedFilterPage()
        _settingsPage = New SettingsPage(_taskSettings)
        _resultPage = New ResultPage(_taskSettings)

        AddPage(New DescriptionPage())
        AddPage(New SourcePage(_taskSettings))

        ' The cast throws InvalidCastException if the settings object is not a
        ' ConfigurationSource. If no branch matches, only the first two pages are added and
        ' _taskPage stays Nothing.
        Dim taskType As String = DirectCast(_taskSettings, AppEnvironmentHost.ConfigurationSource).GetTaskType()
        If taskType = TaskWizard.UiText.eyh() Then
            _taskPage = New TaskPage(True, False)
            AddPage(_taskPage)
            AddPage(New ColumnMappingPage(_taskSettings, False))
            AddPage(_resultPage)
            AddPage(_filterPage)
            AddPage(_settingsPage)
            AddPage(New ActivityLogPage())
        ElseIf taskType = TaskWizard.UiText.eyj() Then
            _taskPage = New TaskPage(True, False)
            AddPage(_taskPage)
            AddPage(New ColumnMappingPage(_taskSettings, False))
            AddPage(_resultPage)
            AddPage(_filterPage)
            AddPage(_settingsPage)
            AddPage(New ActivityLogPage())
        ElseIf taskType = TaskWizard.UiText.dch() Then
            _taskPage = New TaskPage(True, True)
            AddPage(_taskPage)
            AddPage(New ColumnMappingPage(_taskSettings, False))
            AddPage(New MigrationOptionsPage(_taskSettings))
            AddPage(_filterPage)
            AddPage(_settingsPage)
            AddPage(New ActivityLogPage())
        End If
    End Sub

    Public Overrides Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
        MyBase.SetDirty(page)

        ' A task page change invalidates the filter and settings pages, while a mapping change
        ' invalidates only the result page.
        If TypeOf page Is TaskPage Then
            Me._filterPage.Dirty(True)
            Me._settingsPage.Dirty(True)
        ElseIf TypeOf page Is ColumnMappingPage Then
            Me._resultPage.Dirty(True)
        End If
    End Sub

    Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsOwner.Tasksettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            _taskSettings = value
            ' The check is needed because _taskPage is Nothing before Initialize runs, or when no
            ' task type matched.
            If Me._taskPage IsNot Nothing Then Me._taskPage.TaskType = DirectCast(_taskSettings, AppEnvironmentHost.ConfigurationSource).GetTaskType()
        End Set
    End Property
End Class
End Namespace
