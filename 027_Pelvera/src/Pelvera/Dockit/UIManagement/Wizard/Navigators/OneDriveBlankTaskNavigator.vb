' Drives a step-by-step wizard that builds a OneDrive import task into one TaskSettings object,
' which it passes to every page it creates. Initialize fixes the step order in the ViewNames
' linked list. CreateFormView builds the page for a step name, and ViewContainer holds the pages
' already built. Whether incremental migration is on decides if the file-options step comes right
' after the OneDrive step; Validate, DoIncrementAction and the item-selection branch of
' OnBeforeDeactiviate each apply that rule again. Leaving a page that was changed clears IsLoaded
' on the later pages that depend on it.
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.UIManagement.Wizard.Pages
Imports Pelvera.Dockit.Importing.Model
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Pelvera.Dockit.UIManagement.Wizard

Namespace Pelvera.Dockit.UIManagement.Wizard.Navigators
    Friend Class OneDriveBlankTaskNavigator
        Inherits NavigatorBase
        Implements IFilesystemImporttoLibrary, ITaskcontext
        ''' <summary>
        ''' The same object is handed to every page built by CreateFormView, so those pages share
        ''' one set of task settings.
        ''' </summary>
        Dim _taskSettings As TaskSettings

        Property Web As ClientContext

        '''<summary>
        ''' Start a new wizard
        ''' </summary>
        Sub New(ByVal containerPanel As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerPanel)
            Me.IsWelcomeViewAttached = False
            Me._taskSettings = settings
        End Sub

        Public Property Tasksettings As TaskSettings Implements ITaskcontext.Tasksettings
            Get
                Return _taskSettings
            End Get
            Set(ByVal value As TaskSettings)
                _taskSettings = value
            End Set
        End Property

        Public Property FieldsList As Dictionary(Of String, Pelvera.SharePoint.Remoting.SPFieldCollection) Implements ITaskcontext.FieldsList

        ''' <summary>
        ''' Applies the incremental rule on demand, the same check Validate makes. Repeated calls do
        ''' no harm, because AddStep skips a step already listed and RemoveStep skips one already
        ''' gone.
        ''' </summary>
        Public Sub DoIncrementAction()
            If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                RemoveStep(dialogs.StepCustomizeListDescriptor)
            Else
                AddStep(dialogs.StepOneDrive, dialogs.StepCustomizeListDescriptor)
            End If

        End Sub

        Protected Overrides Sub Initialize()
            'registering the views to be visible to the end user.
            'The Order Added thorugh the ViewNames becomes the order that would be followed while executing the wizard.
            ViewNames.AddLast(dialogs.Steponedrivewebtargetselection)
            ViewNames.AddLast(dialogs.StepSelectItems)
            ViewNames.AddLast(dialogs.StepLoadingMapping)
            ViewNames.AddLast(dialogs.StepColumnMapping)
            ViewNames.AddLast(dialogs.StepOneDrive)
            ' Listed by default. When incremental migration removes it, AddStep later puts it back
            ' directly after StepOneDrive, which is its place here.
            ViewNames.AddLast(dialogs.StepCustomizeListDescriptor)
            ViewNames.AddLast(dialogs.StepSettings)
        End Sub

        ''' <summary>
        ''' Applies the incremental rule before the base validation, so the step list reflects the
        ''' current setting when that validation runs.
        ''' </summary>
        Protected Overrides Sub Validate()
            If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                RemoveStep(dialogs.StepCustomizeListDescriptor)

            Else
                AddStep(dialogs.StepOneDrive, dialogs.StepCustomizeListDescriptor)

            End If
            MyBase.Validate()
        End Sub

        ''' <summary>
        ''' Returns Nothing for any name without a case. Each name registered in Initialize has one.
        ''' Only the column mapping page has its title and description set here.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As Pelvera.Windows.Application.UI.FormView
            Dim view As FormView = Nothing

            Select Case viewName

                Case dialogs.Steponedrivewebtargetselection
                    view = New OneDriveURLSelectionPage(viewName, _taskSettings)

                Case dialogs.StepSelectItems
                    view = New ItemsSelectionPage(viewName, _taskSettings)

                Case dialogs.StepLoadingMapping
                    view = New MappingLoadPage(viewName, _taskSettings)

                Case dialogs.StepColumnMapping
                    view = New ColumnMappingPage(viewName, _taskSettings)
                    view.Title = dialogs.StepColumnMapping
                    view.Description = dialogs.descripcolumnmapp

                Case dialogs.StepOneDrive
                    view = New MappingPage(viewName, _taskSettings, False)

                Case dialogs.StepCustomizeListDescriptor
                    view = New FileOptionsPage(viewName, _taskSettings)

                Case dialogs.StepSettings
                    view = New TaskSettingsPage(viewName, _taskSettings)

            End Select

            Return view
        End Function

        ''' <summary>
        ''' Runs when leaving the current page, and acts only if that page was changed. For example,
        ''' changing the target selection clears IsLoaded on the item selection and settings pages.
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If Me.IsDirty Then
                    Select Case CurrentView.ViewName
                        Case dialogs.Steponedrivewebtargetselection
                            SetStepLoadState(dialogs.StepSelectItems, False)
                            SetStepLoadState(dialogs.StepSettings, False)
                            Exit Select
                        ' Changing the item selection can switch incremental migration on or off,
                        ' so the file-options step is added or removed here as well as in
                        ' Validate.
                        Case dialogs.StepSelectItems
                            If _taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration Then
                                RemoveStep(dialogs.StepCustomizeListDescriptor)
                            Else
                                AddStep(dialogs.StepOneDrive, dialogs.StepCustomizeListDescriptor)
                            End If
                            SetStepLoadState(dialogs.StepSettings, False)
                            Exit Select

                        Case dialogs.StepLoadingMapping
                            ' Takes effect only if a view under this name is already in
                            ' ViewContainer, because SetStepLoadState checks that first.
                            SetStepLoadState(dialogs.StepRules, False)
                            SetStepLoadState(dialogs.StepColumnMapping, False)

                            Exit Select

                    End Select
                End If
            Catch ex As Exception
                'supress the Exception
            Finally

                ' Cleared whatever happened above, even after a swallowed exception, so the next
                ' page starts with IsDirty false before the base handler runs.
                Me.IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub
        ''' <summary>
        ''' Does nothing for a step whose page has not been built yet.
        ''' </summary>
        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            If ViewContainer.ContainsKey(stepName) Then
                CType(ViewContainer(stepName), FormView).IsLoaded = state
            End If
        End Sub
        ''' <summary>
        ''' Inserts newStepName right after stepName. Nothing happens if newStepName is already
        ''' listed or stepName is missing. Example: with the file-options step removed, the order
        ''' OneDrive, Settings becomes OneDrive, CustomizeListDescriptor, Settings.
        ''' </summary>
        Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
            If Not ViewNames.Contains(newStepName) Then
                Dim ln As LinkedListNode(Of String) = ViewNames.Find(stepName)
                If ln IsNot Nothing Then
                    ViewNames.AddAfter(ln, newStepName)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Takes the step out of the order. If its page was built, it also drops the page from
        ''' ViewContainer and disposes it.
        ''' </summary>
        Private Sub RemoveStep(ByVal stepName As String)
            If ViewNames.Contains(stepName) Then
                ViewNames.Remove(stepName)

            End If
            If ViewContainer.ContainsKey(stepName) Then
                Dim vwelement As FormView = CType(ViewContainer(stepName), FormView)
                ' The page is removed from the container before Dispose, so the container never
                ' holds a disposed page under this name.
                ViewContainer.Remove(stepName)
                vwelement.Dispose()
            End If

        End Sub
    End Class
End Namespace
