' Runs a batch-task wizard. It picks an ordered list of step names from the task's action type,
' and CreateFormView builds each step's view when asked, with titles chosen for that action. It
' also holds the task context exposed through ITaskContext: settings, source and destination webs,
' connected list and a service flag. When the user leaves a changed step, OnBeforeDeactiviate
' clears IsLoaded on the views that depend on that step. It then always resets IsDirty and calls
' the base deactivation.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This class handles the navigation control for batch tasks.
    ''' </summary>
    ''' ----------------------------------------------------------------------------
    Public Class BatchTaskNavigator
        Inherits NavigatorBase
        Implements ITaskContext

        ''' <summary>
        ''' Settings passed to the constructor; Initialize and CreateFormView both branch on its
        ''' ActionType and hand it to every view they build.
        ''' </summary>
        Dim _taskSettings As TaskSettings
        Dim _credential As System.Net.ICredentials
        Dim _hasWebServices As Boolean
        Dim _sourceWeb As DocKitWeb
        Dim _destinationWeb As DocKitWeb
        Dim _connectedList As DocKitList

        ''' <summary>
        ''' Stores the settings that decide both the step list and the view titles, and sets
        ''' IsWelcomeViewAttached to False on the base.
        ''' </summary>
        Public Sub New(ByVal containerPanel As System.Windows.Forms.Panel, ByVal settings As Pelvera.Dockit.AllList.Updating.Model.TaskSettings)
            MyBase.New(containerPanel)
            MyBase.IsWelcomeViewAttached = False
            _taskSettings = settings
        End Sub

        Public Property TaskSettings As TaskSettings Implements ITaskContext.TaskSettings
            Get
                Return _taskSettings
            End Get
            Set(value As TaskSettings)
                _taskSettings = value
            End Set
        End Property

        Public Property SourceWeb As DocKitWeb Implements ITaskContext.SourceWeb
            Get
                Return _sourceWeb
            End Get
            Set(value As DocKitWeb)
                _sourceWeb = value
            End Set
        End Property

        Public Property DestinationWeb As DocKitWeb Implements ITaskContext.DestinationWeb
            Get
                Return _destinationWeb
            End Get
            Set(value As DocKitWeb)
                _destinationWeb = value
            End Set
        End Property

        ''' <summary>
        ''' Reads through to the source web's request manager, so SourceWeb must be set first; while
        ''' it is still Nothing this getter throws a NullReferenceException.
        ''' </summary>
        Public ReadOnly Property SourceCredential As System.Net.ICredentials Implements ITaskContext.SourceCredential
            Get
                Return _sourceWeb.RequestManager.CredentialObject
            End Get
        End Property

        ''' <summary>
        ''' Same rule as SourceCredential: DestinationWeb must be set before this is read.
        ''' </summary>
        Public ReadOnly Property DestinationCredential As System.Net.ICredentials Implements ITaskContext.DestinationCredential
            Get
                Return _destinationWeb.RequestManager.CredentialObject
            End Get
        End Property

        Public Property HasDocKITServices As Boolean Implements ITaskContext.HasDocKITServices
            Get
                Return _hasWebServices
            End Get
            Set(value As Boolean)
                _hasWebServices = value
            End Set
        End Property

        Public Property ConnectedList As DocKitList Implements ITaskContext.ConnectedList
            Get
                Return _connectedList
            End Get
            Set(value As DocKitList)
                _connectedList = value
            End Set
        End Property

        ''' <summary>
        ''' Update and Synchronize get the same six steps starting at MappingLoadOption, Rollback
        ''' gets three steps starting at SourceList, and any other action type adds no steps at all.
        ''' </summary>
        Protected Overrides Sub Initialize()
            Select Case _taskSettings.ActionType
                Case BaseActionType.Update
                    ViewNames.AddLast(ViewController.MappingLoadOption)
                    ViewNames.AddLast(ViewController.UpdateColumnMapping)
                    ViewNames.AddLast(ViewController.MappingTemplate)
                    ViewNames.AddLast(ViewController.MetadataCustomizeView)
                    ViewNames.AddLast(ViewController.UrlUpdateRulesView)

                    ViewNames.AddLast(ViewController.SettingsView)

                Case BaseActionType.Rollback
                    ViewNames.AddLast(ViewController.SourceList)
                    ViewNames.AddLast(ViewController.UrlUpdateRulesView)
                    ViewNames.AddLast(ViewController.SettingsView)
                Case BaseActionType.Synchronize
                    ViewNames.AddLast(ViewController.MappingLoadOption)
                    ViewNames.AddLast(ViewController.UpdateColumnMapping)
                    ViewNames.AddLast(ViewController.MappingTemplate)
                    ViewNames.AddLast(ViewController.MetadataCustomizeView)
                    ViewNames.AddLast(ViewController.UrlUpdateRulesView)
                    ViewNames.AddLast(ViewController.SettingsView)

            End Select
        End Sub

        ''' <summary>
        ''' Maps a step name to a new view bound to the shared settings. VB Select Case does not
        ''' fall through, so BatchTaskInfo, ActionView and SaveLoadMapping, whose cases are empty,
        ''' return Nothing, as does any unlisted name.
        ''' </summary>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView

            Dim formView As FormView = Nothing
            Select Case viewName

                Case ViewController.BatchTaskInfo
                Case ViewController.SourceList
                    ' For Rollback this view is titled and described as the destination list;
                    ' Synchronize shares the source title but uses its own description.
                    formView = New LookupFileView(viewName, _taskSettings)
                    Select Case _taskSettings.ActionType
                        Case BaseActionType.Update
                            formView.Title = ViewController.SourceListViewTitle
                            formView.Description = ViewController.SourceListViewDescription

                        Case BaseActionType.Rollback
                            formView.Title = ViewController.DestinationListViewTitle
                            formView.Description = ViewController.DestinationListViewDescription

                        Case BaseActionType.Synchronize
                            formView.Title = ViewController.SourceListViewTitle
                            formView.Description = ViewController.SourceListViewDescription2
                    End Select
                Case ViewController.ActionView

                Case ViewController.UpdateColumnMapping
                    formView = New Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews.ColumnMapping(viewName, _taskSettings)

                Case ViewController.SaveLoadMapping
                Case ViewController.MappingLoadOption
                    ' Gets the same per-action title and description choice as the SourceList view
                    ' above.
                    formView = New MappingLoadOption(viewName, _taskSettings)
                    Select Case _taskSettings.ActionType
                        Case BaseActionType.Update
                            formView.Title = ViewController.SourceListViewTitle
                            formView.Description = ViewController.SourceListViewDescription

                        Case BaseActionType.Rollback
                            formView.Title = ViewController.DestinationListViewTitle
                            formView.Description = ViewController.DestinationListViewDescription

                        Case BaseActionType.Synchronize
                            formView.Title = ViewController.SourceListViewTitle
                            formView.Description = ViewController.SourceListViewDescription2
                    End Select

                Case ViewController.MappingTemplate
                    formView = New MappingTemplates(viewName, _taskSettings)

                Case ViewController.MetadataCustomizeView
                    formView = New FileVersionStatusView(viewName, _taskSettings)

                Case ViewController.UrlUpdateRulesView
                    ' Update and Synchronize share one title and Rollback uses the second one;
                    ' only the title depends on the action here.
                    formView = New UpdateRulesPageView(viewName, _taskSettings)
                    Select Case _taskSettings.ActionType
                        Case BaseActionType.Update, BaseActionType.Synchronize
                            formView.Title = ViewController.UpdateRulesViewTitle
                        Case BaseActionType.Rollback
                            formView.Title = ViewController.UpdateRulesViewTitle2
                    End Select

                Case ViewController.SettingsView
                    formView = New TaskSettingsView(viewName, _taskSettings)

            End Select
            Return formView
        End Function

        ''' <summary>
        ''' Called as the current step is left. Only when that step was changed does it clear
        ''' IsLoaded on the steps that depend on it. For example, leaving a changed
        ''' MappingLoadOption marks the column mapping, metadata, URL rules and remote connection
        ''' views as not loaded.
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If IsDirty Then
                    Select Case CurrentView.ViewName
                        Case ViewController.MappingLoadOption
                            SetStepLoadState(ViewController.UpdateColumnMapping, False)
                            SetStepLoadState(ViewController.MetadataCustomizeView, False)
                            SetStepLoadState(ViewController.UrlUpdateRulesView, False)
                            SetStepLoadState(ViewController.RemoteConnectionView, False)
                        Case ViewController.BatchTaskInfo
                            ' This class does not override Validate, so the base version runs; the
                            ' settings view is then marked not loaded.
                            Validate()
                            If ViewContainer.ContainsKey(ViewController.SettingsView) Then
                                DirectCast(ViewContainer(ViewController.SettingsView), FormView).IsLoaded = False
                            End If

                        Case ViewController.MetadataCustomizeView
                            SetStepLoadState(ViewController.RemoteConnectionView, False)
                    End Select
                End If
            Catch ex As Exception
                ' Any failure in the handling above is logged with its message and not rethrown,
                ' so an error here does not stop the step from being left.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ViewController.ConnectionErrMsg, ViewController.WriteToLogMsgConnection, ex.Message)
            Finally
                ' Runs even after an error, so the changed flag does not carry into the next step
                ' and the base deactivation still happens.
                IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

        ''' <summary>
        ''' Acts only on views already built and cached in ViewContainer; a step never opened has no
        ''' view to reset and is skipped.
        ''' </summary>
        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            If ViewContainer.ContainsKey(stepName) Then
                DirectCast(ViewContainer(stepName), FormView).IsLoaded = state
            End If
        End Sub

        ''' <summary>
        ''' Inserts newStepName right after the first occurrence of stepName. Nothing happens if
        ''' newStepName is already in the order, so no duplicates arise, or if stepName is not
        ''' present.
        ''' </summary>
        Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
            If Not ViewNames.Contains(newStepName) Then
                Dim node = ViewNames.Find(stepName)
                If Not node Is Nothing Then
                    ViewNames.AddAfter(node, newStepName)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Takes a step out of the order and, if its view was built, removes it from the cache
        ''' before disposing it, so the container never holds a disposed view.
        ''' </summary>
        Private Sub RemoveStep(ByVal stepName As String)
            If ViewNames.Contains(stepName) Then
                ViewNames.Remove(stepName)
            End If
            If ViewContainer.ContainsKey(stepName) Then
                Dim formView As FormView = DirectCast(ViewContainer(stepName), FormView)
                ViewContainer.Remove(stepName)
                formView.Dispose()
            End If
        End Sub

    End Class

End Namespace
