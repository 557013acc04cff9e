' Builds a fixed seven-page wizard that opens with a DescriptionDialog and includes migration
' options. Unlike the other navigators, it passes True as the second ColumnMappingPage argument.
' SetDirty and the Tasksettings setter follow the same pattern as the other two, and the setter
' needs Initialize to have run first so that _taskPage exists.
Imports App.Filters

Namespace TaskWizard2
Friend Class SimpleTaskPage
    Inherits AppEnvironmentHost.IWizardPageNavigator
    Implements ImportModel.ITaskSettingsOwner

    Private _taskSettings As ImportModel.ContentSource
    Private _taskPage As TaskPage
    Private _filterPage As AdvancedFilterPage
    Private _settingsPage As SettingsPage

    Friend Sub New(ByVal settings As ImportModel.ContentSource)
        _taskSettings = settings
    End Sub

    Public Overrides Sub Initialize()
        _filterPage = New AdvancedFilterPage()
        _settingsPage = New SettingsPage(_taskSettings)
        _taskPage = New TaskPage(True, True)

        AddPage(New DescriptionDialog())
        AddPage(_taskPage)
        AddPage(New ColumnMappingPage(_taskSettings, True))
        AddPage(New MigrationOptionsPage(_taskSettings))
        AddPage(_filterPage)
        AddPage(_settingsPage)
        AddPage(New ActivityLogPage())
    End Sub

    Public Overrides Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
        MyBase.SetDirty(page)

        ' Only TaskPage or ValidatedPathPage changes trigger extra marking; other pages go only to
        ' the base SetDirty.
        If TypeOf page Is TaskPage Then
            Me._filterPage.Dirty(True)
        ElseIf TypeOf page Is ValidatedPathPage Then
            Me._settingsPage.Dirty(True)
        End If
    End Sub

    Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsOwner.Tasksettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            _taskSettings = value
            ' The pages are not rebuilt; only the task page's TaskType is refreshed. The cast
            ' throws InvalidCastException for a non-ConfigurationSource.
            Me._taskPage.TaskType = DirectCast(_taskSettings, AppEnvironmentHost.ConfigurationSource).GetTaskType()
        End Set
    End Property
End Class
End Namespace
