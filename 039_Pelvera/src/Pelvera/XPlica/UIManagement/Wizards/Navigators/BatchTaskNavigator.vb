' Drives the batch-task wizard. It sets the order of the wizard pages, builds each page when it is
' needed, and marks later pages for reloading when an earlier page changes. Initialize fills the
' base class's ViewNames linked list with page names. CreateFormView turns a name into a page
' object, and finished pages live in the base's ViewContainer. OnBeforeDeactiviate runs as the
' user leaves a page. Every page gets the same TaskSettings object, so a change made on one page
' is visible to the others. Source and destination accessors and service flags are exposed through
' ITaskContext.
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

    Public Class BatchTaskNavigator
        Inherits NavigatorBase
        Implements ITaskContext

        Private _taskSettings As TaskSettings
        Private _sourceWeb As IServiceAccessor
        Private _destinationWeb As IServiceAccessor
        Private _credential As ICredentials
        Private _hasWebServices, _hasSourceWebServices As Boolean

        Public Sub New(ByVal containerPanel As Panel, ByVal settings As TaskSettings)
            MyBase.New(containerPanel)
            ' Turns off the base navigator's welcome page. The settings object is kept here and
            ' passed to every page that CreateFormView builds later.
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
                ' Reads through the source accessor, so SourceWeb must be set before this property
                ' is read; otherwise the read fails with a NullReferenceException.
                Return _sourceWeb.RequestManager.Credential
            End Get
        End Property

        Public ReadOnly Property DestinationCredential() As System.Net.ICredentials Implements ITaskContext.DestinationCredential
            Get
                ' Like SourceCredential, this needs DestinationWeb to be set first.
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
            ' Each AddLast appends to the end of the list, so the call order is the page order:
            ' the batch file page comes first and the task settings page comes last.
            ViewNames.AddLast(ViewNames_Vars.BA_BatchFile)
            ViewNames.AddLast(ViewNames_Vars.WebPageSettings)
            ViewNames.AddLast(ViewNames_Vars.FolderLookup)
            ViewNames.AddLast(ViewNames_Vars.BA_MANAGEMAPPING)
            ViewNames.AddLast(ViewNames_Vars.CECONDITIONALEXPORT)
            ViewNames.AddLast(ViewNames_Vars.BA_TaskSettings)
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            Dim formView As FormView = Nothing
            ' Matches the requested name to a page class. A name with no matching case leaves
            ' formView as Nothing, and Nothing is returned. Only the permissions page gets the
            ' extra True argument.
            Select Case viewName
                Case ViewNames_Vars.sWelcome
                    formView = New WelcomeView(viewName, _taskSettings)

                Case ViewNames_Vars.CCredentialSettings
                    formView = New CredentialSettingsView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_BatchFile
                    formView = New BatchFileView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_VERSIONSETTINGS
                    formView = New VersionSettingsView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_LISTVIEWSETTINGS
                    formView = New ListViewsSettingsView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_COLUMNMAPPING
                    formView = New SourceListColumnView(viewName, _taskSettings)

                Case ViewNames_Vars.FolderLookup
                    formView = New LookupFileView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_MANAGEMAPPING
                    formView = New MappingView(viewName, _taskSettings)

                Case ViewNames_Vars.CECTYPESELECTION
                    formView = New ContentTypeView(viewName, _taskSettings)

                Case ViewNames_Vars.CEFILEOPTIONS
                    formView = New FileOptionsView(viewName, _taskSettings)

                Case ViewNames_Vars.CEITEMOPTIONS
                    formView = New ItemOptionsView(viewName, _taskSettings)

                Case ViewNames_Vars.CEDOCUMENTINTEGRITY
                    formView = New PermissionsOptionsView(viewName, _taskSettings, True)
                Case ViewNames_Vars.BE_DOCUMENTVERSIONING
                    formView = New DocumentVersioningView(viewName, _taskSettings)
                Case ViewNames_Vars.CECONDITIONALEXPORT
                    formView = New ConditionPageView(viewName, _taskSettings)

                Case ViewNames_Vars.BA_TaskSettings
                    formView = New TaskSettingsBatchView(viewName, _taskSettings)

                Case ViewNames_Vars.WebPageSettings
                    formView = New WebPageSettingsView(viewName, _taskSettings)

            End Select

            Return formView
        End Function

        Protected Overrides Sub OnBeforeDeactiviate()
            Try
                ' Only a page the user changed causes invalidation. Pages that depend on it have
                ' IsLoaded cleared. For example, leaving a changed folder lookup page clears the
                ' column mapping, SharePoint export, file options and item options pages.
                If IsDirty Then
                    Select Case CurrentView.ViewName

                        Case ViewNames_Vars.FolderLookup
                            SetStepLoadState(ViewNames_Vars.BA_COLUMNMAPPING, False)
                            SetStepLoadState(ViewNames_Vars.ExportToSharePoint, False)
                            SetStepLoadState(ViewNames_Vars.CEFILEOPTIONS, False)
                            SetStepLoadState(ViewNames_Vars.CEITEMOPTIONS, False)


                        Case ViewNames_Vars.BA_BatchFile
                            SetStepLoadState(ViewNames_Vars.BA_TaskSettings, False)

                        Case ViewNames_Vars.BA_VERSIONSETTINGS
                            SetStepLoadState(ViewNames_Vars.CEFILEOPTIONS, False)
                    End Select
                End If
            Catch ex As Exception
                ' A failure during invalidation is only logged. The Finally block still clears
                ' IsDirty and calls the base, so the user can still leave the page and the next
                ' page starts with a clean flag.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorLogConstants.CLeadService, "Error: ", ex.Message)
            Finally
                IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

        Protected Overrides Sub Validate()
            MyBase.Validate()
        End Sub


        Private Sub SetStepLoadState(ByVal stepName As String, ByVal state As Boolean)
            ' A page that was never opened has no entry in ViewContainer, so the reset is skipped
            ' for it.
            If ViewContainer.ContainsKey(stepName) Then
                DirectCast(ViewContainer(stepName), FormView).IsLoaded = state
            End If
        End Sub
        Private Sub AddStep(ByVal stepName As String, ByVal newStepName As String)
            ' Inserts newStepName right after stepName. Nothing happens if the new name is already
            ' listed or the anchor name is missing, so repeated calls never add a page twice.
            If Not ViewNames.Contains(newStepName) Then
                Dim _node As LinkedListNode(Of String) = ViewNames.Find(stepName)
                If _node IsNot Nothing Then ViewNames.AddAfter(_node, newStepName)
            End If
        End Sub

        Private Sub RemoveStep(ByVal stepName As String)
            ' Takes the name out of the page order. If the page was already built, it is also
            ' removed from ViewContainer and disposed, so the container never holds a disposed
            ' page.
            If ViewNames.Contains(stepName) Then ViewNames.Remove(stepName)

            If ViewContainer.ContainsKey(stepName) Then
                Dim viewObject As FormView = DirectCast(ViewContainer(stepName), FormView)
                ViewContainer.Remove(stepName)
                DirectCast(viewObject, System.ComponentModel.Component).Dispose()
            End If
        End Sub

    End Class

End Namespace
