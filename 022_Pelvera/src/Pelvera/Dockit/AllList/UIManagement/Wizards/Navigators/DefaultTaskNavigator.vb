' Runs the default-task wizard, which starts with three fixed steps: credentials, URL selection
' and settings. Their titles and descriptions depend on whether the action is Export. It holds the
' same task context as the batch navigator, exposed through ITaskContext. When a changed step is
' left, OnBeforeDeactiviate may call Validate, which adds or removes the service-dependent steps
' according to HasDocKITServices, and it clears IsLoaded on the steps that follow. Errors in that
' handling are logged and swallowed, and IsDirty is reset either way.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This class handles the navigation control for a default task.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Class DefaultTaskNavigator
        Inherits NavigatorBase
        Implements ITaskContext

        ''' <summary>
        ''' Settings given to the constructor; ActionType drives the Export branches below and every
        ''' view receives this object.
        ''' </summary>
        Dim _taskSettings As TaskSettings
        Dim _credential As System.Net.ICredentials
        Dim _hasWebServices As Boolean
        Dim _sourceWeb As DocKitWeb
        Dim _destinationWeb As DocKitWeb
        Dim _connectedList As DocKitList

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

        Public ReadOnly Property SourceCredential As System.Net.ICredentials Implements ITaskContext.SourceCredential
            Get
                Return _sourceWeb.RequestManager.CredentialObject
            End Get
        End Property

        Public ReadOnly Property DestinationCredential As System.Net.ICredentials Implements ITaskContext.DestinationCredential
            Get
                Return _destinationWeb.RequestManager.CredentialObject
            End Get
        End Property

        ''' <summary>
        ''' Read by Validate to decide whether the service-only steps are added or removed.
        ''' </summary>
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
        ''' Every action type starts with the same three steps; further steps enter only through
        ''' Validate.
        ''' </summary>
        Protected Overrides Sub Initialize()
            ViewNames.AddLast(ViewController.UrlCredentialView)
            ViewNames.AddLast(ViewController.UrlSelectionView)
            ViewNames.AddLast(ViewController.SettingsView)
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView

            Dim formView As FormView = Nothing
            Select Case viewName
                Case ViewController.UrlCredentialView
                    formView = New Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews.UrlCredentialView(viewName, _taskSettings)
                    ' Export gets its own credential description; every other action type gets the
                    ' alternative one.
                    If _taskSettings.ActionType = BaseActionType.Export Then
                        formView.Description = ViewController.UrlCredentialViewDescription
                    Else
                        formView.Description = ViewController.UrlCredantialViewDescription1
                    End If

                Case ViewController.UrlSelectionView
                    formView = New Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews.UrlSelectionView(viewName, _taskSettings)
                    ' Export is titled as the source location and any other action as the
                    ' destination location, with the description switched to match.
                    If _taskSettings.ActionType = BaseActionType.Export Then
                        formView.Title = ViewController.SourceLocationTitle
                        formView.Description = ViewController.UrlLocationViewDescription
                    Else
                        formView.Title = ViewController.DestinationLocationTitle
                        formView.Description = ViewController.UrlLocationViewDescription1
                    End If

                Case ViewController.SettingsView
                    ' Passes the TaskSettings property, which returns the same field that the
                    ' other views receive.
                    formView = New Pelvera.Dockit.AllList.UIManagement.Wizards.QuickUpdateViews.TaskSettingsView(viewName, TaskSettings)

            End Select
            Return formView
        End Function

        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If IsDirty Then
                    Select Case CurrentView.ViewName
                        ' Rebuilds the step list first, then marks settings as not loaded and
                        ' resets the classification name view through ITaskView. If that cached
                        ' view does not implement ITaskView the cast throws, and the Catch below
                        ' logs it.
                        Case ViewController.QuickUpdateUrlClassificationView
                            Validate()
                            If ViewContainer.ContainsKey(ViewController.SettingsView) Then
                                DirectCast(ViewContainer(ViewController.SettingsView), FormView).IsLoaded = False
                            End If
                            If ViewContainer.ContainsKey(ViewController.QuickUpdateClassificationNameView) Then
                                DirectCast(ViewContainer(ViewController.QuickUpdateClassificationNameView), ITaskView).Reset()
                            End If
                            SetStepLoadState(ViewController.QuickUpdateSiteUrlView, False)

                        Case ViewController.QuickUpdateClassificationNameView
                            Validate()
                            SetStepLoadState(ViewController.QuickUpdateSiteUrlView, False)

                        ' Changed connection info clears IsLoaded on every step built from it,
                        ' including the service-only steps Validate may have added.
                        Case ViewController.QuickUpdateConnectionInfo
                            SetStepLoadState(ViewController.FileNameTemplateSettingView, False)
                            SetStepLoadState(ViewController.QuickUpdateSiteUrlLocationView, False)
                            SetStepLoadState(ViewController.UrlClassificationNameSettingView, False)
                            SetStepLoadState(ViewController.DeltaRuleMappingView, False)
                            SetStepLoadState(ViewController.UpdateRules, False)
                    End Select
                End If
            Catch ex As Exception
                ' Failures are logged with their message and not rethrown, so leaving the step
                ' goes ahead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ViewController.ConnectionErrMsg, ViewController.WriteToLogMsgConnection, ex.Message)
            Finally
                ' Runs even after an error, so IsDirty is cleared and the base deactivation always
                ' happens.
                IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

        ''' <summary>
        ''' The second AddStep anchors on the step the first one inserts, so their order matters.
        ''' Example: starting from [QuickUpdateConnectionInfo, DeltaRuleMappingView] with services,
        ''' the result is [QuickUpdateConnectionInfo, QuickUpdateSiteUrlLocationView,
        ''' UrlClassificationNameSettingView, DeltaRuleMappingView, UpdateRules]. Without services
        ''' those three steps are removed and any cached views for them are disposed.
        ''' </summary>
        Protected Overrides Sub Validate()

            If _hasWebServices Then
                AddStep(ViewController.QuickUpdateConnectionInfo, ViewController.QuickUpdateSiteUrlLocationView)
                AddStep(ViewController.QuickUpdateSiteUrlLocationView, ViewController.UrlClassificationNameSettingView)
                AddStep(ViewController.DeltaRuleMappingView, ViewController.UpdateRules)
            Else
                RemoveStep(ViewController.QuickUpdateSiteUrlLocationView)
                RemoveStep(ViewController.UrlClassificationNameSettingView)
                RemoveStep(ViewController.UpdateRules)
            End If
            ' The base Validate runs in both branches, after the step list has been adjusted.
            MyBase.Validate()
        End Sub

        ''' <summary>
        ''' Acts only on views already created in ViewContainer; unopened steps are skipped.
        ''' </summary>
        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            If ViewContainer.ContainsKey(stepName) Then
                DirectCast(ViewContainer(stepName), FormView).IsLoaded = state
            End If
        End Sub

        ''' <summary>
        ''' Inserts after the first match of stepName; it does nothing when newStepName is already
        ''' present or stepName is missing, so repeated Validate calls add no duplicates.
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
        ''' Removing from the cache before Dispose keeps a disposed view from being found again
        ''' under that name.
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
