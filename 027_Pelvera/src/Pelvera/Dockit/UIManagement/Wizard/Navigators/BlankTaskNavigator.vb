' Runs a wizard for a blank task. Initialize fixes the order of step names in ViewNames, and
' CreateFormView builds the page for a step name, passing it the one TaskSettings held here.
' ViewNames and ViewContainer both use step names as keys. The flag
' TaskSettings.IncrementalMigrationDetails.PerformIncrementalMigration decides whether
' FileOptionsStep stays in the sequence; DoIncrementAction applies that flag during validation and
' when the user leaves a changed item selection step. When a changed step is left, pages that
' depend on it and have already been built are marked not loaded, and IsDirty is then cleared.
#Region "Imports"

Imports Pelvera.Dockit.Importing
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Constants
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.UIManagement.Dialogs.WizardConstants
Imports Pelvera.Dockit.UIManagement.Wizard.Pages

#End Region

Namespace Pelvera.Dockit.UIManagement.Wizard.Navigators
    ''' <summary>
    ''' Every page this class builds gets _taskSettings. FieldsList and Web are auto-properties that
    ''' this class never assigns.
    ''' </summary>
    Friend Class BlankTaskNavigator
        Inherits NavigatorBase
        Implements IFilesystemImporttoLibrary, ISPSite, ITaskcontext
#Region "Variables"

        Dim _taskSettings As TaskSettings

#End Region

#Region "Property"

        Public Property Tasksettings As TaskSettings Implements ITaskcontext.Tasksettings
            Get
                Return _taskSettings
            End Get
            Set(ByVal value As TaskSettings)
                _taskSettings = value
            End Set
        End Property
        Public Property FieldsList As System.Collections.Generic.Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements ITaskcontext.FieldsList
        Public Property Web As Pelvera.Dockit.Web Implements ISPSite.Web
#End Region

#Region "Constructor"

        ''' <summary>
        ''' The settings given here are the object that CreateFormView passes to every page and that
        ''' DoIncrementAction reads.
        ''' </summary>
        Sub New(ByVal containerPanel As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerPanel)
            MyBase.IsWelcomeViewAttached = False
            _taskSettings = settings
        End Sub

#End Region

#Region "Overridden Methods"
        ''' <summary>
        ''' Sets the default order, with FileOptionsStep placed just after MappingStep.
        ''' DoIncrementAction relies on that position when it removes the step or puts it back.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ViewNames.AddLast(UrlSelectionStep)
            ViewNames.AddLast(ItemsSelectionStep)
            ViewNames.AddLast(MappingLoadStep)
            ViewNames.AddLast(ColumnMappingStep)
            ViewNames.AddLast(FilterConditionsStep)
            ViewNames.AddLast(MappingStep)
            ViewNames.AddLast(FileOptionsStep)
            ViewNames.AddLast(PostMigrationSettingsStep)
            ViewNames.AddLast(TaskSettingsStep)
        End Sub
        ''' <summary>
        ''' Updates the step list to match the incremental flag before the base validation runs
        ''' against the sequence.
        ''' </summary>
        Protected Overrides Sub Validate()
            DoIncrementAction()
            MyBase.Validate()
        End Sub

        ''' <summary>
        ''' For example, with the flag on, "…MappingStep, FileOptionsStep,
        ''' PostMigrationSettingsStep…" becomes "…MappingStep, PostMigrationSettingsStep…". Turning
        ''' the flag off later inserts FileOptionsStep after MappingStep again, which restores the
        ''' original order. Repeating either branch changes nothing.
        ''' </summary>
        Public Sub DoIncrementAction()
            If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                RemoveStep(FileOptionsStep)
            Else
                AddStep(MappingStep, FileOptionsStep)
            End If

        End Sub

        ''' <summary>
        ''' Builds a new page for the given step name, using the shared settings. Only the column
        ''' mapping and post-migration pages get their Title and Description set here. A name not
        ''' listed returns Nothing.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            Dim form As FormView = Nothing
            Select Case viewName

                Case UrlSelectionStep
                    form = New URLSelectionPage(viewName, _taskSettings)
                Case ItemsSelectionStep
                    form = New ItemsSelectionPage(viewName, _taskSettings)
                Case MappingLoadStep
                    form = New MappingLoadPage(viewName, _taskSettings)
                Case ColumnMappingStep
                    form = New ColumnMappingPage(viewName, _taskSettings)
                    form.Title = ColumnMappingStep
                    form.Description = ColumnMappingDescription
                Case FilterConditionsStep
                    form = New FilterConditionsPage(viewName, _taskSettings)
                Case MappingStep
                    form = New MappingPage(viewName, _taskSettings, False)
                Case FileOptionsStep
                    form = New FileOptionsPage(viewName, _taskSettings)
                Case PostMigrationSettingsStep
                    form = New PostMigrationSettingsPage(viewName, _taskSettings)
                    form.Description = PostMigrationSettingsDescription
                    form.Title = PostMigrationSettingsTitle
                Case TaskSettingsStep
                    form = New TaskSettingsPage(viewName, _taskSettings)
            End Select
            Return form
        End Function

        ''' <summary>
        ''' Runs only when the step being left was changed. Each case clears the loaded state of
        ''' later steps that depend on it, and leaving the item selection step also reapplies the
        ''' incremental flag to the sequence.
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If IsDirty Then
                    Select Case CurrentView.ViewName
                        Case UrlSelectionStep
                            SetStepLoadState(ItemsSelectionStep, False)
                            SetStepLoadState(TaskSettingsStep, False)
                        Case ItemsSelectionStep
                            DoIncrementAction()
                            SetStepLoadState(TaskSettingsStep, False)
                        Case MappingLoadStep
                            SetStepLoadState(ColumnMappingStep, False)
                    End Select
                End If
            Catch ex As Exception
            Finally
                ' This runs even if a call above throws, so IsDirty is always reset and the base
                ' method is always reached.
                IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub
        ''' <summary>
        ''' Affects only pages already held in ViewContainer. A step whose page has not been created
        ''' yet is skipped.
        ''' </summary>
        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            If ViewContainer.ContainsKey(stepName) = True Then
                CType(ViewContainer(stepName), FormView).IsLoaded = state

            End If
        End Sub
        ''' <summary>
        ''' Inserts newStepName directly after stepName. Nothing happens if newStepName is already
        ''' present, so no duplicates arise, or if stepName is not in the list.
        ''' </summary>
        Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
            Dim nd As LinkedListNode(Of String)
            If ViewNames.Contains(newStepName) = False Then
                nd = ViewNames.Find(stepName)
                If nd Is Nothing = False Then
                    ViewNames.AddAfter(nd, newStepName)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Removes the step from the sequence, then takes its cached page out of ViewContainer
        ''' before disposing it. A later lookup of that step therefore never finds the disposed
        ''' form.
        ''' </summary>
        Private Sub RemoveStep(ByVal stepName As String)
            If ViewNames.Contains(stepName) Then
                ViewNames.Remove(stepName)
            End If
            If ViewContainer.ContainsKey(stepName) Then
                Dim frm As FormView = CType(ViewContainer(stepName), FormView)
                ViewContainer.Remove(stepName)
                frm.Dispose()
            End If
        End Sub

#End Region


    End Class
End Namespace
