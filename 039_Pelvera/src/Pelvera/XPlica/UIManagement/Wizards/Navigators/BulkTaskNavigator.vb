' Drives the bulk-task wizard and picks its pages from three inputs in the shared TaskSettings:
' the retry option, the task type, and the general settings. Initialize builds the first page
' order, and CreateFormView builds a page the first time its name is needed. Validate rewrites the
' order after the general settings change. OnBeforeDeactiviate connects these steps: leaving a
' changed general settings page calls Validate, then clears the loaded state of the pages after
' it. All pages are built with the same TaskSettings instance. Source and destination accessors
' and service flags are exposed through ITaskContext.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Dockit.UIManagement.Navigators
Imports System.Net
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica.UIManagement.Wizards
Imports Pelvera.XPlica.UIManagement.Wizards.Views
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.DMS.RemoteManagers
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.DMS

Namespace Pelvera.XPlica.UIManagement.Wizards.Navigators

    Public Class BulkTaskNavigator
        Inherits NavigatorBase
        Implements ITaskContext

        Private _taskSettings As TaskSettings
        Private _sourceWeb As IServiceAccessor
        Private _destinationWeb As IServiceAccessor
        Private _credential As ICredentials
        Private _hasWebServices, _hasSourceWebServices As Boolean

        Public Sub New(ByVal containerPanel As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerPanel)
            ' Turns off the base navigator's welcome page and keeps the settings object that every
            ' page will be built with.
            IsWelcomeViewAttached = False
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

        Public Property SourceWeb() As IServiceAccessor
            Get
                Return _sourceWeb
            End Get
            Set(ByVal value As IServiceAccessor)
                _sourceWeb = value
            End Set
        End Property

        Public Property DestinationWeb() As IServiceAccessor
            Get
                Return _destinationWeb
            End Get
            Set(ByVal value As IServiceAccessor)
                _destinationWeb = value
            End Set
        End Property

        Public ReadOnly Property SourceCredential() As System.Net.ICredentials Implements ITaskContext.SourceCredential
            Get
                ' SourceWeb must be set before this is read; otherwise the read through
                ' RequestManager fails with a NullReferenceException. DestinationCredential has
                ' the same need for DestinationWeb.
                Return _sourceWeb.RequestManager.Credential
            End Get
        End Property

        Public ReadOnly Property DestinationCredential() As System.Net.ICredentials Implements ITaskContext.DestinationCredential
            Get
                Return _destinationWeb.RequestManager.Credential
            End Get
        End Property

        Public Property HasXPlicaServices() As Boolean Implements ITaskContext.HasXPlicaServices
            Get
                Return _hasWebServices
            End Get
            Set(ByVal value As Boolean)
                _hasWebServices = value
            End Set
        End Property


        Public Property HasSourceXPlicaServices() As Boolean Implements ITaskContext.HasSourceXPlicaServices
            Get
                Return _hasSourceWebServices
            End Get
            Set(ByVal value As Boolean)
                _hasSourceWebServices = value
            End Set
        End Property

        Protected Overrides Sub Initialize()

            ' The bulk credentials page is always first and the task settings page is always last.
            ' The pages between them depend on the settings checked below.
            ViewNames.AddLast(ViewNames_Vars.BulkImportFuser)


            ' Any retry option other than no adds the batch file and version pages. It also adds
            ' the general settings page unless the task type contains BulkUserExport, and the
            ' overwrite page only when it contains BulkWebExport. Example: with retry on and a
            ' task type that holds only BulkWebExport, the order is credentials, batch file,
            ' general settings, version, overwrite, user info, task settings.
            If _taskSettings.retry.option <> RetrySettings.retry.no Then
                ViewNames.AddLast(ViewNames_Vars.BulkBatchFile)
                If Not _taskSettings.TaskType.Contains(TaskType.BulkUserExport) Then
                    ViewNames.AddLast(ViewNames_Vars.BulkImportOption)
                End If

                ViewNames.AddLast(ViewNames_Vars.BulkImportVersion)
                If _taskSettings.TaskType.Contains(TaskType.BulkWebExport) Then
                    ViewNames.AddLast(ViewNames_Vars.BulkImportDoubt)
                End If
            End If

            ViewNames.AddLast(ViewNames_Vars.BulkImportInfo)

            ' Or evaluates both Contains calls. Either import type adds the security page and then
            ' the web parts page after user info.
            If _taskSettings.TaskType.Contains(TaskType.BulkLibraryImport) Or _taskSettings.TaskType.Contains(TaskType.BulkWebImport) Then

                ViewNames.AddLast(ViewNames_Vars.BulkImportSec)
                ViewNames.AddLast(ViewNames_Vars.WebPartBulk)
            End If
            ViewNames.AddLast(ViewNames_Vars.BA_TaskSettings)
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            Dim formView As FormView = Nothing
            ' A name with no matching case returns Nothing. BulkBatchFile is shown with
            ' BatchFileView, and BA_TaskSettings with TaskSettingsView rather than the batch
            ' variant.
            Select Case viewName

                Case ViewNames_Vars.CCredentialSettings
                    formView = New CredentialSettingsView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportVersion
                    formView = New BulkExportVersionView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportInfo
                    formView = New BulkImportUserInfo(viewName, _taskSettings)

                Case ViewNames_Vars.BulkBatchFile
                    formView = New BatchFileView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportSec
                    formView = New BulkSecurityView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportFuser
                    formView = New BulkCredentialsView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportDoubt
                    formView = New BulkOverwriteOptions(viewName, _taskSettings)

                Case ViewNames_Vars.WebPartBulk
                    formView = New BulkWebPartsView(viewName, _taskSettings)

                Case ViewNames_Vars.BulkImportOption
                    formView = New BulkGeneralSettingsView(viewName, _taskSettings)

                Case ViewNames_Vars.CEFILEOPTIONS
                    formView = New FileOptionsView(viewName, _taskSettings)

                Case ViewNames_Vars.CEITEMOPTIONS
                    formView = New ItemOptionsView(viewName, _taskSettings)

                Case ViewNames_Vars.BE_DOCUMENTVERSIONING
                    formView = New DocumentVersioningView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_TaskSettings
                    formView = New TaskSettingsView(viewName, _taskSettings)
            End Select

            Return formView
        End Function

        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                If IsDirty Then
                    Select Case CurrentView.ViewName
                        ' Validate runs before the reset so the page list already matches the new
                        ' general settings. The four pages after it are then marked not loaded.
                        ' SetStepLoadState skips any page that Validate just removed and disposed,
                        ' because that page is no longer in ViewContainer.
                        Case ViewNames_Vars.BulkImportOption
                            Validate()
                            SetStepLoadState(ViewNames_Vars.BulkImportVersion, False)
                            SetStepLoadState(ViewNames_Vars.BulkImportInfo, False)
                            SetStepLoadState(ViewNames_Vars.WebPartBulk, False)
                            SetStepLoadState(ViewNames_Vars.BulkImportDoubt, False)
                        Case ViewNames_Vars.BA_BatchFile
                            SetStepLoadState(ViewNames_Vars.BA_TaskSettings, False)
                        Case ViewNames_Vars.BA_VERSIONSETTINGS
                            SetStepLoadState(ViewNames_Vars.CEFILEOPTIONS, False)
                    End Select
                End If
            Catch ex As Exception
                ' Errors are logged and not rethrown. The Finally block still clears IsDirty and
                ' runs the base deactivation.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogConstants.CLeadService, "Error: ", ex.Message)
            Finally
                IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

        Protected Overrides Sub Validate()
            ' This is an equality test on the whole task type, not a Contains check, so only a
            ' value exactly equal to BulkUserExport skips the rewrite.
            If _taskSettings.TaskType <> TaskType.BulkUserExport Then
                ' Choosing Specify removes the version, user info, web parts and overwrite pages
                ' and disposes any of them that were already built. The security page stays in the
                ' list.
                If _taskSettings.BulkGeneralSettings.option = BulkGeneralSettings.IncludeDescendants.Specify Then
                    RemoveStep(ViewNames_Vars.BulkImportVersion)
                    RemoveStep(ViewNames_Vars.BulkImportInfo)
                    RemoveStep(ViewNames_Vars.WebPartBulk)
                    RemoveStep(ViewNames_Vars.BulkImportDoubt)
                Else
                    ' Otherwise the chain is rebuilt after BulkImportOption, with each insert
                    ' anchored to the page added just before it. For web exports the result is
                    ' BulkImportOption, BulkImportVersion, BulkImportDoubt, BulkImportInfo; for
                    ' other types it is BulkImportOption, BulkImportVersion, BulkImportInfo,
                    ' BulkImportSec, WebPartBulk. AddStep skips names already present, so a
                    ' security page left in place by the Specify branch keeps its old position. If
                    ' BulkImportOption is not listed, as when retry is no, the first insert finds
                    ' no anchor.
                    AddStep(ViewNames_Vars.BulkImportOption, ViewNames_Vars.BulkImportVersion)
                    If _taskSettings.TaskType.Contains(TaskType.BulkWebExport) Then
                        AddStep(ViewNames_Vars.BulkImportVersion, ViewNames_Vars.BulkImportDoubt)
                        AddStep(ViewNames_Vars.BulkImportDoubt, ViewNames_Vars.BulkImportInfo)
                    Else
                        AddStep(ViewNames_Vars.BulkImportVersion, ViewNames_Vars.BulkImportInfo)
                        AddStep(ViewNames_Vars.BulkImportInfo, ViewNames_Vars.BulkImportSec)
                        AddStep(ViewNames_Vars.BulkImportSec, ViewNames_Vars.WebPartBulk)
                    End If
                End If
            End If

            ' The base validation runs only after the page list is final.
            MyBase.Validate()
        End Sub

        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            ' Does nothing for a page that has not been built yet.
            If ViewContainer.ContainsKey(stepName) Then
                DirectCast(ViewContainer(stepName), FormView).IsLoaded = state
            End If
        End Sub
        Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
            ' Inserts only when newStepName is absent and stepName is present, so calling Validate
            ' again does not add duplicate pages.
            If Not ViewNames.Contains(newStepName) Then
                Dim _node As LinkedListNode(Of String) = ViewNames.Find(stepName)
                If _node IsNot Nothing Then ViewNames.AddAfter(_node, newStepName)
            End If
        End Sub

        Private Sub RemoveStep(ByVal stepName As String)
            ' Removes the name from the order and disposes the cached page if one exists, so a
            ' later AddStep and visit build a new page object.
            If ViewNames.Contains(stepName) Then ViewNames.Remove(stepName)

            If ViewContainer.ContainsKey(stepName) Then
                Dim viewObject As FormView = DirectCast(ViewContainer(stepName), FormView)
                ViewContainer.Remove(stepName)
                DirectCast(viewObject, System.ComponentModel.Component).Dispose()
            End If
        End Sub
    End Class

End Namespace
