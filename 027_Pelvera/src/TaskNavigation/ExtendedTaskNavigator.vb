' Runs an eight-step task wizard inside a Windows Forms panel, built on NavigatorBase. Initialize
' sets the order of step names in AllViews. CreateFormView builds each step's view on demand from
' its name, and every view it builds gets the same TaskSettings2 object held here. The file
' options step is removed, or spliced back in after the mapping step, according to the source
' options each time Validate or RefreshViewStates runs. When a step is left with unsaved changes,
' OnBeforeDeactiviate clears the loaded flag of other steps that depend on it.
Imports App.Scheduling
Imports TaskNavigation
Namespace TaskNavigation
Friend Class ExtendedTaskNavigator
    Inherits Pelvera.Windows.Application.UI.NavigatorBase
    Implements App2.ITaskSettingsHost, MappingWizard.ILocalizable, MappingWizard.IDeactivatable

#Region "Task based navigator"

    ''' <summary>
    ''' The panel goes to the base navigator and the welcome view is switched off. The settings
    ''' object is written straight into the auto-property's backing field.
    ''' </summary>
    Public Sub New(ByVal panel As System.Windows.Forms.Panel, ByVal tTasksettings As App2.TaskSettings2)
        MyBase.New(panel)
        MyBase.IsWelcomeViewAttached = False
        _Tasksettings = tTasksettings
    End Sub

    Public Property Tasksettings As App2.TaskSettings2 Implements App2.ITaskSettingsHost.Tasksettings

    Public Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements App2.ITaskSettingsHost.FieldsList

    ''' <summary>
    ''' Public way to re-apply the optional-step rule outside Validate. SkipFileOptions True removes
    ''' the file options step and disposes its view; False puts the step back after the mapping
    ''' step. Calling it again with the same settings leaves the list as it is.
    ''' </summary>
    Public Sub RefreshViewStates()
        If Tasksettings.GetSourceOptions().SkipFileOptions() Then
            RemoveTask(TaskWizard.ResourceStrings.FileOptionsStep())
        Else
            InsertAfterView(TaskWizard.ResourceStrings.MappingWizardStep(), TaskWizard.ResourceStrings.FileOptionsStep())
        End If
    End Sub

    Protected Overrides Sub Initialize()

        ' The order of the AddLast calls is the order the wizard walks through the steps.
        ' FileOptionsStep starts directly after MappingWizardStep, which is the same place
        ' InsertAfterView puts it back.
        AllViews.AddLast(TaskWizard.ResourceStrings.CredentialsWizardStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileImportStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MetadataFileStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ColumnMappingStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.MappingWizardStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.FileOptionsStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ScheduleStep())
        AllViews.AddLast(TaskWizard.ResourceStrings.ActivityStep())

    End Sub

    Protected Overrides Sub Validate()

        ' The step list is adjusted before the base validation runs, so the base works on the list
        ' that matches the current source options.
        If Tasksettings.GetSourceOptions().SkipFileOptions() Then
            RemoveTask(TaskWizard.ResourceStrings.FileOptionsStep())
        Else
            InsertAfterView(TaskWizard.ResourceStrings.MappingWizardStep(), TaskWizard.ResourceStrings.FileOptionsStep())
        End If
        MyBase.Validate()
    End Sub

    Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
        Dim currentView As Pelvera.Windows.Application.UI.FormView = Nothing

        ' The Case values are resource-string calls evaluated at run time in order, so the first
        ' equal name wins. A name that matches no case returns Nothing.
        Select Case viewName


            Case TaskWizard.ResourceStrings.CredentialsWizardStep()
                currentView = New CredentialsWizardView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.FileImportStep()
                currentView = New FileImportView(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.MetadataFileStep()

                currentView = New MetadataFilePage(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.ColumnMappingStep()

                currentView = New ColumnMappingView(viewName, Tasksettings)
                ' Only this step gets a title and description from this method.
                currentView.Title = TaskWizard.ResourceStrings.ColumnMappingStep()
                currentView.Description = TaskWizard.ResourceStrings.ColumnMappingDescription()

            Case TaskWizard.ResourceStrings.MappingWizardStep()
                currentView = New MappingWizardView(viewName, Tasksettings, False)
            Case TaskWizard.ResourceStrings.FileOptionsStep()
                currentView = New FileOptionsView(viewName, Tasksettings)

            Case TaskWizard.ResourceStrings.ScheduleStep()
                currentView = New ScheduleTaskPage(viewName, Tasksettings)
            Case TaskWizard.ResourceStrings.ActivityStep()
                currentView = New ActivityView(viewName, Tasksettings)
        End Select

        Return currentView
    End Function



    Protected Overrides Sub OnBeforeDeactiviate()
        Try
            ' Dependent steps are reset only when the step being left was changed. Because the
            ' Finally block clears IsDirty, each batch of edits triggers the reset once.
            If IsDirty Then
                Select Case CurrentView.ViewName
                    Case TaskWizard.ResourceStrings.CredentialsWizardStep()

                        ' Changed credentials clear the loaded flag on the file import and
                        ' schedule views, if those views have been built.
                        SetIsLoaded(TaskWizard.ResourceStrings.FileImportStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)

                    Case TaskWizard.ResourceStrings.SourceSelectionStep()
                        ' The same add-or-remove rule as RefreshViewStates, applied before the
                        ' schedule and column mapping views are reset.
                        If Tasksettings.GetSourceOptions().SkipFileOptions() Then
                            RemoveTask(TaskWizard.ResourceStrings.FileOptionsStep())
                        Else
                            InsertAfterView(TaskWizard.ResourceStrings.MappingWizardStep(), TaskWizard.ResourceStrings.FileOptionsStep())
                        End If
                        SetIsLoaded(TaskWizard.ResourceStrings.ScheduleStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)

                    Case TaskWizard.ResourceStrings.MetadataFileStep()
                        SetIsLoaded(TaskWizard.ResourceStrings.FileFolderRulesStep(), False)
                        SetIsLoaded(TaskWizard.ResourceStrings.ColumnMappingStep(), False)

                End Select

            End If
        Catch ex As Exception
        Finally
            ' This runs even if the reset code throws, since the Catch takes the exception. The
            ' flag is cleared and the base deactivation always runs.
            IsDirty = False
            MyBase.OnBeforeDeactiviate()
        End Try
    End Sub
    ''' <summary>
    ''' Only views already present in Views are changed. Names that have no built view are skipped,
    ''' so the call has no effect before that step has been created.
    ''' </summary>
    Private Sub SetIsLoaded(ByVal viewName As String, ByVal bvalue As Boolean)
        If Views.ContainsKey(viewName) Then
            CType(Views(viewName), Pelvera.Windows.Application.UI.FormView).IsLoaded = bvalue
        End If
    End Sub
    Private Sub InsertAfterView(ByVal viewName As String, ByVal viewToAdd As String)
        ' The guard is needed because LinkedList accepts duplicates; without it, each Validate
        ' would add another copy. If the anchor step is not in the list, nothing is inserted.
        If AllViews.Contains(viewToAdd) Then Return
        Dim viewNode As LinkedListNode(Of String) = AllViews.Find(viewName)
        If viewNode IsNot Nothing Then
            AllViews.AddAfter(viewNode, viewToAdd)
        End If
    End Sub

    ''' <summary>
    ''' The name leaves the step order, and any view already built for it is taken out of Views and
    ''' disposed. This way no disposed view stays under that name if the step is inserted again.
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

    Public Property Web As ImportResult Implements MappingWizard.ILocalizable.Web

#End Region

End Class

End Namespace
