' Part 039's publish wizard (TaskWizards/TaskWizardForm) asks WizardViews.WizardView for the names of the pages on which Enter
' must not press Next; its navigator base (039 Added/WizardViews.ExportViewBase.vb) derives from FormViewNavigator, whose
' CreatePage is Friend, and hands those names in.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Pelvera.XPlica.UI")>

Namespace WizardViews

Partial Public Class WizardView

    Private Shared _progressViewName As String
    Private Shared _summaryViewName As String
    Private Shared _filterViewName As String
    Private Shared _mappingViewName As String

    ''' <summary>
    ''' Set by the navigator that lists those pages.
    ''' </summary>
    Friend Shared Sub SetViewNames(ByVal progress As String, ByVal summary As String, ByVal filter As String, ByVal mapping As String)
        _progressViewName = progress
        _summaryViewName = summary
        _filterViewName = filter
        _mappingViewName = mapping
    End Sub

    Public Shared Function GetProgressViewName() As String
        Return _progressViewName
    End Function

    Public Shared Function GetSummaryViewName() As String
        Return _summaryViewName
    End Function

    Public Shared Function GetFilterViewName() As String
        Return _filterViewName
    End Function

    Public Shared Function GetMappingViewName() As String
        Return _mappingViewName
    End Function

End Class

Partial Public Class WizardPageBase

    ''' <summary>
    ''' ExportTaskView's reset of a later page built from settings an earlier page changed: False makes the page load the
    ''' settings again the next time it is shown (as its twins do: the task wizard's DefaultTaskNavigator.SetStepLoadState
    ''' and the web copy/bulk navigators' SetViewEnabled set IsLoaded at the same steps).
    ''' </summary>
    Public Sub SetDirty(ByVal value As Boolean)
        IsLoaded = value
    End Sub

End Class

End Namespace
