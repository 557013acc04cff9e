' Builds the server-task wizard's pages once in Initialize, registers them in a fixed order, and
' marks dependent pages dirty when a page they rely on changes. The settings object given to the
' constructor is shared with several of those pages. SetDirty uses the page fields, so Initialize
' must run before it.
Imports App.Filters

Namespace TaskWizard2
''' <summary>
''' Navigator for the server task; pages appear in the order they are added in Initialize.
''' </summary>
Friend Class ServerTaskPage
    Inherits AppEnvironmentHost.IWizardPageNavigator
    Implements ImportModel.ITaskSettingsOwner

    ''' <summary>
    ''' Shared settings object, passed to the settings, mapping, result, confirm and file-options
    ''' pages when Initialize runs.
    ''' </summary>
    Private _taskSettings As ImportModel.ContentSource
    Private _taskPage As TaskPage
    Private _filterPage As AdvancedFilterPage
    Private _settingsPage As SettingsPage
    Private _resultPage As ResultPage
    Private _excelMetadataPage As ExcelMetadataPage
    Private _columnMappingPage As ColumnMappingPage

    Friend Sub New(ByVal settings As ImportModel.ContentSource)
        _taskSettings = settings
    End Sub

    Public Overrides Sub Initialize()
        _excelMetadataPage = New ExcelMetadataPage(False, TaskWizard.UiText.flp())
        _filterPage = New AdvancedFilterPage()
        _settingsPage = New SettingsPage(_taskSettings)
        _taskPage = New TaskPage(True, False)
        _columnMappingPage = New ColumnMappingPage(_taskSettings, False)
        _resultPage = New ResultPage(_taskSettings)

        ' Pages built inline here (description, confirm, file options, activity log) have no
        ' field, so SetDirty cannot mark them dirty.
        AddPage(New DescriptionForm())
        AddPage(_excelMetadataPage)
        AddPage(_taskPage)
        AddPage(_columnMappingPage)
        AddPage(_resultPage)
        AddPage(New ConfirmPage(_taskSettings))
        AddPage(New FileOptionsPage(_taskSettings))
        AddPage(_filterPage)
        AddPage(_settingsPage)
        AddPage(New ActivityLogPage())
    End Sub

    ''' <summary>
    ''' Lets the base class mark the changed page, then invalidates the pages built from it. For
    ''' example, a task change resets the filter and settings pages. Any other page type gets only
    ''' the base handling.
    ''' </summary>
    Public Overrides Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
        MyBase.SetDirty(page)

        ' TypeOf also matches subclasses, so derived pages cascade the same way.
        If TypeOf page Is TaskPage Then
            Me._filterPage.Dirty(True)
            Me._settingsPage.Dirty(True)
        ElseIf TypeOf page Is ColumnMappingPage Then
            Me._resultPage.Dirty(True)
        ElseIf TypeOf page Is ExcelMetadataPage Then
            Me._settingsPage.Dirty(True)
            Me._taskPage.Dirty(True)
        End If
    End Sub

    Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsOwner.Tasksettings
        Get
            Return _taskSettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            ' Only the field changes here: pages built in Initialize keep the value passed to them
            ' then, and the task page's type is not updated.
            _taskSettings = value
        End Set
    End Property
End Class
End Namespace
