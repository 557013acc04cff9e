' Runs a step-by-step export task wizard. It keeps an ordered list of step names and builds each
' step's view from its name, handing every view the same TaskSettings object. Initialize sets the
' default step order. When the user leaves a changed step, OnBeforeDeactiviate validates it and
' marks dependent steps as not loaded. Through ITaskContext the class also exposes the source and
' destination sites, their credentials and the service-availability flags.
Imports System.Collections.Generic
Imports System.Net
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.UIManagement.Wizards.Views

Namespace Pelvera.XPlica.UIManagement.Wizards.Navigators

    Public Class DefaultTaskNavigator
		Inherits NavigatorBase
		Implements ITaskContext

        ''' <summary>
        ''' CreateFormView hands this same instance to every view it builds.
        ''' </summary>
        Private _taskSettings As TaskSettings
		Private _credential As ICredentials
		Private _hasWebServices As Boolean
		''' <summary>
		''' Starts as True, so PermissionsOptionsView receives True unless a caller clears this
		''' before that view is created.
		''' </summary>
		Private _hasSourceWebServices As Boolean = True

#Region "Constructor & Properties"
		Public Sub New(ByVal containerPanel As Panel, ByVal settings As TaskSettings)
			MyBase.New(containerPanel)
			MyBase.IsWelcomeViewAttached = False
			_taskSettings = settings
		End Sub

		Public Property TaskSettings() As TaskSettings Implements ITaskContext.TaskSettings
			Get
				Return _taskSettings
			End Get
			Set(ByVal value As TaskSettings)
				_taskSettings = value
			End Set
		End Property

        Public Property SourceWeb As Pelvera.SharePoint.Remoting.ISharePointSite

        Public Property DestinationWeb As Pelvera.SharePoint.Remoting.ISharePointSite

        Public ReadOnly Property SourceCredential As ICredentials Implements ITaskContext.SourceCredential
            Get
                ' Reads the backing field of the SourceWeb auto-property, so SourceWeb must be
                ' assigned before this property is read.
                Return _sourceWeb.RequestManager.ICredentials
            End Get
        End Property


        Public ReadOnly Property DestinationCredential As ICredentials Implements ITaskContext.DestinationCredential
            Get
                ' Reads the backing field of the DestinationWeb auto-property, so DestinationWeb
                ' must be assigned first.
                Return _destinationWeb.RequestManager.ICredentials
            End Get
        End Property


        Public Property HasXPlicaServices As Boolean Implements ITaskContext.HasXPlicaServices
			Get
				Return _hasWebServices
			End Get
			Set(ByVal value As Boolean)
				_hasWebServices = value
			End Set
		End Property

		Public Property HasSourceXPlicaServices As Boolean Implements ITaskContext.HasSourceXPlicaServices
			Get
				Return _hasSourceWebServices
			End Get
			Set(ByVal value As Boolean)
				_hasSourceWebServices = value
			End Set
		End Property

#End Region

		Protected Overrides Sub Initialize()
			' Default order is credentials, items export, web page settings, mapping, then task
			' settings. AddStep and RemoveStep change this list at runtime.
			ViewNames.AddLast(Resources.CredentialViewName)
            ViewNames.AddLast(Resources.ItemsExportViewName)
            ViewNames.AddLast(Resources.WebPageSettingsViewName)
			ViewNames.AddLast(Resources.MappingViewName)
			ViewNames.AddLast(Resources.TaskSettingsViewName)
		End Sub


		''' <summary>
		''' Maps a step name to a new view. A name matched by no Case returns Nothing. Several names
		''' here, such as the source and destination URL views, are not in the default order, so
		''' they appear only after AddStep inserts them.
		''' </summary>
		Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
			Dim view As FormView = Nothing
			Select Case viewName
				Case Resources.WelcomeViewName
					view = New WelcomeView(viewName, _taskSettings)
				Case Resources.SourceUrlViewName
                    view = New SourceUrlView(viewName, _taskSettings)
                Case Resources.DestinationUrlViewName
                    view = New DestinationUrlView(viewName, _taskSettings)
                Case Resources.CredentialViewName
                    view = New CrendentialView(viewName, _taskSettings)

                Case Resources.ItemsExportViewName
					view = New ItemsExportView(viewName, _taskSettings)
				Case Resources.VersionSettingsViewName
					view = New VersionSettingsView(viewName, _taskSettings)
				Case Resources.ListViewsSettingsViewName
					view = New ListViewsSettingsView(viewName, _taskSettings)
				Case Resources.ListColumnsViewName
					view = New SourceListColumnView(viewName, _taskSettings)
				Case Resources.LookupFileViewName
					view = New LookupFileView(viewName, _taskSettings)
				Case Resources.MappingViewName
					view = New MappingView(viewName, _taskSettings)
				Case Resources.ContentTypeViewName
					view = New ContentTypeView(viewName, _taskSettings)
				Case Resources.FileOptionsViewName
					view = New FileOptionsView(viewName, _taskSettings)
				Case Resources.ItemOptionsViewName
					view = New ItemOptionsView(viewName, _taskSettings)
				Case Resources.PermissionsOptionsViewName
					' This is the only view that also receives the source service flag.
					view = New PermissionsOptionsView(viewName, _taskSettings, _hasSourceWebServices)
				Case Resources.DocumentVersioningViewName
                    view = New DocumentVersioningView(viewName, _taskSettings)
                Case Resources.TaskSettingsViewName
                    view = New TaskSettingsView(viewName, _taskSettings)
				Case Resources.WebPageSettingsViewName
					view = New WebPageSettingsView(viewName, _taskSettings)
			End Select
			Return view
        End Function

        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                ' Validation and invalidation happen only when the step being left was changed.
                If IsDirty Then
                    Select Case CurrentView.ViewName
                        Case Resources.SourceUrlViewName

                            Validate()

                            If ViewContainer.ContainsKey(Resources.DestinationUrlViewName) Then
                                ' A changed source resets the destination view if that view has
                                ' already been built.
                                CType(Me.ViewContainer(Resources.DestinationUrlViewName), ITaskView).Reset()
                            End If


                            ' Clearing IsLoaded on the dependent steps marks them to load again,
                            ' so they pick up the changed settings.
                            SetStepLoadState(Resources.ItemsExportViewName, False)
                            SetStepLoadState(Resources.PermissionsOptionsViewName, False)
                            SetStepLoadState(Resources.TaskSettingsViewName, False)

                        Case Resources.DestinationUrlViewName

                            Validate()

                            SetStepLoadState(Resources.ItemsExportViewName, False)
                            SetStepLoadState(Resources.TaskSettingsViewName, False)

                        Case Resources.CredentialViewName

                            Validate()

                            SetStepLoadState(Resources.ItemsExportViewName, False)
                            SetStepLoadState(Resources.TaskSettingsViewName, False)


                        ' The version settings and lookup file steps only invalidate later steps
                        ' and do not call Validate.
                        Case Resources.VersionSettingsViewName
                            SetStepLoadState(Resources.FileOptionsViewName, False)

                        Case Resources.LookupFileViewName
                            SetStepLoadState(Resources.ListColumnsViewName, False)
                            SetStepLoadState(Resources.LookupListViewName, False)
                            SetStepLoadState(Resources.FileOptionsViewName, False)
                            SetStepLoadState(Resources.ItemOptionsViewName, False)
                    End Select

                End If


            Catch ex As Exception
                ' An exception is logged with its message and not rethrown, so leaving the step
                ' still goes ahead.
                Dim errLogger As ILogWriter = ErrorLog.ActiveErrorLogWriter
                errLogger.WriteToLog(Resources.MessageSourceNavigator, Resources.MessageErrorOnNext, ex.Message)

            Finally
                ' Runs on success and on error alike. The dirty flag is always cleared, and the
                ' base deactivation always runs.
                Me.IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try

        End Sub

        Protected Overrides Sub Validate()
            MyBase.Validate()
        End Sub

		''' <summary>
		''' Changes only views that already exist in ViewContainer. Steps whose view has not yet
		''' been created are skipped.
		''' </summary>
		Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
			If (ViewContainer.ContainsKey(stepName)) Then
				CType(ViewContainer(stepName), FormView).IsLoaded = state
			End If
		End Sub

		''' <summary>
		''' Inserts newStepName right after stepName. For example, with Credential then ItemsExport,
		''' calling AddStep(Credential, X) gives Credential, X, ItemsExport. Nothing happens if
		''' newStepName is already listed or stepName is not found.
		''' </summary>
		Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
			If Not ViewNames.Contains(newStepName) Then
				Dim currentNodeList As LinkedListNode(Of String) = ViewNames.Find(stepName)
				If Not currentNodeList Is Nothing Then
					ViewNames.AddAfter(currentNodeList, newStepName)
				End If
			End If
		End Sub

		''' <summary>
		''' Takes the name out of the step order and also removes and disposes any view already
		''' built for it, so ViewContainer holds no disposed view.
		''' </summary>
		Private Sub RemoveStep(ByVal stepName As String)
			If ViewNames.Contains(stepName) Then
				ViewNames.Remove(stepName)
			End If
			If ViewContainer.ContainsKey(stepName) Then
				Dim view As FormView = Me.ViewContainer(stepName)
				Me.ViewContainer.Remove(stepName)
				view.Dispose()
			End If
		End Sub
	End Class
End Namespace
