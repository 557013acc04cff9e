' Holds three more wizard navigators on NavigatorBase, one for each task kind, all built the same
' way. Each Initialize fills AllViews with its own step order. CreateFormView maps a step name to
' a new view that shares the navigator's TaskSettings2. OnBeforeDeactiviate clears the loaded flag
' of dependent steps when a changed step is left. MainTaskNavigator and ReportTaskNavigator also
' add or remove the file options step from the source options, on every Validate and when their
' source step changes. SimpleTaskNavigator has a fixed step list with no file options step.
Imports App.Scheduling

Namespace TaskNavigation
Friend Class MainTaskNavigator
    Inherits Pelvera.Windows.Application.UI.NavigatorBase
    Implements App2.ITaskSettingsHost, MappingWizard.ILocalizable, MappingWizard.IDeactivatable


#Region "Task based navigator"

    ''' <summary>
    ''' Hands the panel to the base and turns off the welcome view. The settings go straight into
    ''' the Tasksettings backing field, so they are set before any view is created.
    ''' </summary>
    Public Sub New(ByVal panel As System.Windows.Forms.Panel, ByVal tTasksettings As App2.TaskSettings2)
        MyBase.New(panel)
        MyBase.IsWelcomeViewAttached = False
        _Tasksettings = tTasksettings
    End Sub

    Protected Overrides Sub Initialize()
        ' Ten steps in walking order. FileOptionsStep sits between MappingWizardStep and
        ' MoveOptionsStep.
        AllViews.AddLast(TaskWizard.ResourceStrings.CredentialsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileImportStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MetadataFileStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ColumnMappingStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileFolderRulesStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MappingWizardStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MoveOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ScheduleStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ActivityStep())
    End Sub

    Protected Overrides Sub Validate()
        ' Brings the optional step in line with the current source options before the base
        ' validation sees the list.
        RefreshViewStates()
        MyBase.Validate()
    End Sub

    Public Sub RefreshViewStates()
        ' When SkipFileOptions is False, the step goes back right after the mapping step. For
        ' example, the order Mapping, MoveOptions, Schedule becomes Mapping, FileOptions,
        ' MoveOptions, Schedule again, which is the order Initialize set.
        If Tasksettings.GetSourceOptions().SkipFileOptions() Then
            RemoveTask(TaskWizard.ResourceStrings.FileOptionsStep())
        Else
            InsertAfterView(TaskWizard.ResourceStrings.MappingWizardStep(), TaskWizard.ResourceStrings.FileOptionsStep())
        End If
    End Sub

    Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
        Dim currentView As Pelvera.Windows.Application.UI.FormView = Nothing

        ' The Case values are checked in order at run time. An unknown name leaves currentView as
        ' Nothing, and that is what gets returned.
        Select Case viewName
            Case TaskWizard.ResourceStrings.CredentialsStep()
                currentView = New CredentialsView(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.FileImportStep()
                currentView = New FileImportView(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.MetadataFileStep()
                currentView = New MetadataFilePage(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView = New ColumnMappingView(viewName, Tasksettings)
                ' The column mapping title is the step name itself, and the description comes from
                ' its own resource string.
                currentView.Title = TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView.Description = TaskWizard.ResourceStrings.ColumnMappingDescription()
            Case TaskWizard.ResourceStrings.FileFolderRulesStep()
                currentView = New FileFolderRulesView(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.MappingWizardStep()
                currentView = New MappingWizardView(viewName, Tasksettings, False)
            Case TaskWizard.ResourceStrings.FileOptionsStep()
                currentView = New FileOptionsView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.MoveOptionsStep()
                currentView = New MoveOptionsView(viewName, Tasksettings)
                ' For the move options view, the description and title come from separate resource
                ' strings rather than from the step name.
                currentView.Description = TaskWizard.ResourceStrings.MoveOptionsDescription()
                currentView.Title = TaskWizard.ResourceStrings.MoveOptionsTitle()
            Case TaskWizard.ResourceStrings.ScheduleStep()
                currentView = New ScheduleTaskPage(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.ActivityStep()
                currentView = New ActivityView(viewName, Tasksettings)

        End Select

        Return currentView
    End Function

    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            If IsDirty Then
                ' The switch is on the step being left. Each case clears the loaded flag of the
                ' steps whose content depends on what was changed there.
                Select Case CurrentView.ViewName
                    Case TaskWizard.ResourceStrings.CredentialsStep()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileImportStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)

                    Case TaskWizard.ResourceStrings.FileImportStep()
                        ' A change in file import can change the source options, so the optional
                        ' step is re-checked first. Then the rules, schedule, column mapping and
                        ' activity views are reset.
                        RefreshViewStates()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ActivityStep(), False)
                    Case TaskWizard.ResourceStrings.MetadataFileStep()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)

                End Select
            End If
        Catch ex As Exception
        Finally
            ' Runs whether or not the reset code threw. Clearing IsDirty here stops the same edits
            ' from resetting the dependent steps again on the next move.
            IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try
    End Sub
    ''' <summary>
    ''' Changes only views already built and stored in Views. Step names with no built view are
    ''' skipped.
    ''' </summary>
    Private Sub SetIsLoaded(ByVal viewName As String, ByVal bvalue As Boolean)
        If Views.ContainsKey(viewName) Then
            CType(Views(viewName), Pelvera.Windows.Application.UI.FormView).IsLoaded = bvalue
        End If
    End Sub
    Private Sub InsertAfterView(ByVal viewName As String, ByVal viewToAdd As String)
        ' Leaves the list as it is if the step is already there, since LinkedList would otherwise
        ' hold it twice. If the anchor step is missing, nothing is inserted.
        If AllViews.Contains(viewToAdd) Then Return
        Dim viewNode As LinkedListNode(Of String) = AllViews.Find(viewName)
        If viewNode IsNot Nothing Then
            AllViews.AddAfter(viewNode, viewToAdd)
        End If
    End Sub
    ''' <summary>
    ''' Takes the step out of the walking order and disposes any view built for it. Removing it from
    ''' Views first means the disposed view is not found again under that name.
    ''' </summary>
    Private Sub RemoveTask(ByVal viewToRemove As String)
        If AllViews.Contains(viewToRemove) Then
            AllViews.Remove(viewToRemove)
        End If

        If Views.ContainsKey(viewToRemove) Then
            Dim view As Pelvera.Windows.Application.UI.FormView = CType(Views(viewToRemove), Pelvera.Windows.Application.UI.FormView)
            Views.Remove(viewToRemove)
            view.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' This single object is passed into every view CreateFormView builds, so all steps of one
    ''' navigator work on the same settings.
    ''' </summary>
    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskSettingsHost.Tasksettings

    Public Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements App2.ITaskSettingsHost.FieldsList

    Public Property Web As ImportResult Implements MappingWizard.ILocalizable.Web

#End Region

End Class
''' <summary>
''' Starts from an import source step instead of credentials and file import, and has nine steps in
''' all. It does not implement ILocalizable.
''' </summary>
Public Class ReportTaskNavigator
    Inherits Pelvera.Windows.Application.UI.NavigatorBase
    Implements App2.ITaskSettingsHost, MappingWizard.IDeactivatable


#Region "Task based navigator"

    Public Sub New(ByVal panel As System.Windows.Forms.Panel, ByVal tTasksettings As App2.TaskSettings2)
        MyBase.New(panel)
        MyBase.IsWelcomeViewAttached = False
        _Tasksettings = tTasksettings
    End Sub

    Protected Overrides Sub Initialize()
        ' ImportSourceStep comes first. The rest of the order matches MainTaskNavigator from the
        ' metadata file step onward.
        AllViews.AddLast(TaskWizard.ResourceStrings.ImportSourceStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MetadataFileStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ColumnMappingStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileFolderRulesStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MappingWizardStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MoveOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ScheduleStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ActivityStep())

    End Sub

    Protected Overrides Sub Validate()

        ' Same order as MainTaskNavigator: the optional step is fixed before the base validation
        ' runs.
        RefreshViewStates()
        MyBase.Validate()
    End Sub

    Public Sub RefreshViewStates()
        If Tasksettings.GetSourceOptions().SkipFileOptions() Then
            RemoveTask(TaskWizard.ResourceStrings.FileOptionsStep())
        Else
            InsertAfterView(TaskWizard.ResourceStrings.MappingWizardStep(), TaskWizard.ResourceStrings.FileOptionsStep())
        End If
    End Sub

    Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
        Dim currentView As Pelvera.Windows.Application.UI.FormView = Nothing

        Select Case viewName

            Case TaskWizard.ResourceStrings.ImportSourceStep()
                ' ImportSourceView gets False and a caption string ahead of the usual name and
                ' settings. Its title and description are set right after it is built.
                currentView = New ImportSourceView(False, TaskWizard.ResourceStrings.ImportSourceCaption(), viewName, Tasksettings)
                currentView.Title = TaskWizard.ResourceStrings.ImportSourceTitle()
                currentView.Description = TaskWizard.ResourceStrings.ImportSourceDescription()

            Case TaskWizard.ResourceStrings.MetadataFileStep()
                currentView = New MetadataFilePage(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView = New ColumnMappingView(viewName, Tasksettings)
                currentView.Title = TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView.Description = TaskWizard.ResourceStrings.ColumnMappingDescription()
            Case TaskWizard.ResourceStrings.FileFolderRulesStep()
                currentView = New FileFolderRulesView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.MappingWizardStep()
                currentView = New MappingWizardView(viewName, Tasksettings, False)
            Case TaskWizard.ResourceStrings.FileOptionsStep()
                currentView = New FileOptionsView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.MoveOptionsStep()
                currentView = New MoveOptionsView(viewName, Tasksettings)
                currentView.Description = TaskWizard.ResourceStrings.MoveOptionsDescription()
                currentView.Title = TaskWizard.ResourceStrings.MoveOptionsTitle()
            Case TaskWizard.ResourceStrings.ScheduleStep()
                currentView = New ScheduleTaskPage(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.ActivityStep()
                currentView = New ActivityView(viewName, Tasksettings)
        End Select

        Return currentView
    End Function

    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            If IsDirty Then
                Select Case CurrentView.ViewName
                    ' A changed import source re-checks the optional step first. It then resets
                    ' file options, metadata file and schedule. If RefreshViewStates has just
                    ' removed file options, no view remains to reset.
                    Case TaskWizard.ResourceStrings.ImportSourceStep()
                        RefreshViewStates()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileOptionsStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.MetadataFileStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)
                    Case TaskWizard.ResourceStrings.MetadataFileStep()
                        ' Changes to the metadata file reset the rules, schedule and column
                        ' mapping views.
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)
                    Case TaskWizard.ResourceStrings.ColumnMappingStep()
                        ' Changed column mappings reset only the file and folder rules view.
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)

                End Select



            End If
        Catch ex As Exception
        Finally
            ' Always reached, even after an exception, so the flag is cleared and the base
            ' deactivation runs.
            IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try

    End Sub
    ''' <summary>
    ''' Skips names with no built view, so resetting a step that has not been visited does nothing.
    ''' </summary>
    Private Sub SetIsLoaded(ByVal viewName As String, ByVal bvalue As Boolean)
        If Views.ContainsKey(viewName) Then
            CType(Views(viewName), Pelvera.Windows.Application.UI.FormView).IsLoaded = bvalue
        End If
    End Sub

    Private Sub InsertAfterView(ByVal viewName As String, ByVal viewToAdd As String)
        ' Without this check, repeated Validate calls would keep adding copies of the file options
        ' step.
        If AllViews.Contains(viewToAdd) Then Return
        Dim viewNode As LinkedListNode(Of String) = AllViews.Find(viewName)
        If viewNode IsNot Nothing Then
            AllViews.AddAfter(viewNode, viewToAdd)
        End If
    End Sub
    Private Sub RemoveTask(ByVal viewToRemove As String)
        ' LinkedList.Remove drops the first node with this name. The built view, if there is one,
        ' is then removed from Views and disposed.
        If AllViews.Contains(viewToRemove) Then
            AllViews.Remove(viewToRemove)
        End If

        If Views.ContainsKey(viewToRemove) Then
            Dim view As Pelvera.Windows.Application.UI.FormView = CType(Views(viewToRemove), Pelvera.Windows.Application.UI.FormView)
            Views.Remove(viewToRemove)
            view.Dispose()
        End If
    End Sub

    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskSettingsHost.Tasksettings

    Public Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements App2.ITaskSettingsHost.FieldsList

#End Region

End Class

''' <summary>
''' A seven-step navigator with no credential, import or file options step. Because its step list
''' never changes, it does not override Validate.
''' </summary>
Friend Class SimpleTaskNavigator
    Inherits Pelvera.Windows.Application.UI.NavigatorBase
    Implements App2.ITaskSettingsHost, MappingWizard.IDeactivatable


#Region "Task based navigator"

    Public Sub New(ByVal panel As System.Windows.Forms.Panel, ByVal tTasksettings As App2.TaskSettings2)
        MyBase.New(panel)
        MyBase.IsWelcomeViewAttached = False
        _Tasksettings = tTasksettings
    End Sub

    Protected Overrides Sub Initialize()
        ' Fixed order. CheckinOptionsStep takes the place that the file and move options steps
        ' hold in the other navigators.
        AllViews.AddLast(TaskWizard.ResourceStrings.MetadataFileStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ColumnMappingStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileFolderRulesStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MappingWizardStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.CheckinOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ScheduleStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ActivityStep())

    End Sub

    Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
        Dim currentView As Pelvera.Windows.Application.UI.FormView = Nothing

        Select Case viewName

            Case TaskWizard.ResourceStrings.MetadataFileStep()
                currentView = New MetadataFilePage(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView = New ColumnMappingView(viewName, Tasksettings)
                currentView.Title = TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView.Description = TaskWizard.ResourceStrings.ColumnMappingDescription()
            Case TaskWizard.ResourceStrings.FileFolderRulesStep()
                currentView = New FileFolderRulesView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.MappingWizardStep()
                ' This navigator passes True to MappingWizardView, where the other three pass
                ' False.
                currentView = New MappingWizardView(viewName, Tasksettings, True)

            Case TaskWizard.ResourceStrings.CheckinOptionsStep()
                ' The check-in options step is built only by this navigator.
                currentView = New CheckinOptionsView(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.ScheduleStep()
                currentView = New ScheduleTaskPage(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.ActivityStep()
                currentView = New ActivityView(viewName, Tasksettings)
        End Select

        Return currentView
    End Function

    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            If IsDirty Then
                ' Only a change to the metadata file resets other steps here: the rules and column
                ' mapping views.
                Select Case CurrentView.ViewName
                    Case TaskWizard.ResourceStrings.MetadataFileStep()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)


                End Select



            End If
        Catch ex As Exception
        Finally
            ' Runs after the switch whatever happens in it, clearing the dirty flag and handing
            ' off to the base.
            IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try

    End Sub
    Private Sub SetIsLoaded(ByVal viewName As String, ByVal bvalue As Boolean)
        If Views.ContainsKey(viewName) Then
            CType(Views(viewName), Pelvera.Windows.Application.UI.FormView).IsLoaded = bvalue
        End If
    End Sub

    ''' <summary>
    ''' Kept the same as in the other navigators. Nothing in this class calls it.
    ''' </summary>
    Private Sub InsertAfterView(ByVal viewName As String, ByVal viewToAdd As String)
        If AllViews.Contains(viewToAdd) Then Return
        Dim viewNode As LinkedListNode(Of String) = AllViews.Find(viewName)
        If viewNode IsNot Nothing Then
            AllViews.AddAfter(viewNode, viewToAdd)
        End If
    End Sub
    ''' <summary>
    ''' Same removal as in the other navigators. Nothing in this class calls it, because its step
    ''' list is fixed.
    ''' </summary>
    Private Sub RemoveTask(ByVal viewToRemove As String)
        If AllViews.Contains(viewToRemove) Then
            AllViews.Remove(viewToRemove)
        End If

        If Views.ContainsKey(viewToRemove) Then
            Dim view As Pelvera.Windows.Application.UI.FormView = CType(Views(viewToRemove), Pelvera.Windows.Application.UI.FormView)
            Views.Remove(viewToRemove)
            view.Dispose()
        End If
    End Sub

    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskSettingsHost.Tasksettings

    Public Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements App2.ITaskSettingsHost.FieldsList

#End Region

End Class
End Namespace
