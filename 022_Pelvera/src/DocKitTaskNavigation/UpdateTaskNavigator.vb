' A wizard navigator for update tasks whose step sequence depends on the task's BaseActionType.
' Initialize adds one of three fixed step lists to ListItems. CreateFormView builds the
' AllListUpdatingWizard view for a requested step, taking its title and description from the same
' action type. When a changed step is left, OnBeforeDeactiviate flags later views as not loaded,
' or runs Validate, according to which step is current. Every view gets the shared TaskSettings,
' and the two remote webs supply the source and destination credentials on demand.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DocKit.UIManagement
Imports Pelvera.DocKIT.Management
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms
Imports System.Web
Imports Pelvera.DocKIT
Imports System.Net
Imports BdcRecordLookup
Imports RemoteWeb = Pelvera.SharePoint.Remoting.SPWeb

Namespace DocKitTaskNavigation

    ''' <summary>
    ''' Update task navigator.
    ''' </summary>
    Public Class UpdateTaskNavigator
        Inherits NavigatorBase
        Implements ITaskWizardNavigator

        ''' <summary>
        ''' Passed to every view's constructor, and read for BaseActionType by both Initialize and
        ''' CreateFormView.
        ''' </summary>
        Private _TaskSettings As TaskSettings
        Dim _sourceCredential As ICredentials
        Private spSourceWeb As RemoteWeb
        Private spDestinationWeb As RemoteWeb

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UpdateTaskNavigator" /> class.
        ''' </summary>
        ''' <param name="parent">The parent.</param>
        Public Sub New(ByVal parent As Panel, ByVal taskSettings As TaskSettings)
            MyBase.New(parent)
            MyBase.IsWelcomeViewAttached = True
            ' Initialize reads BaseActionType through the TaskSettings property, so the settings
            ' stored here must not be Nothing when Initialize runs.
            Me._TaskSettings = taskSettings
        End Sub

        ''' <summary>
        ''' Gets or sets Task Settings.
        ''' </summary>
        ''' <value>The task settings.</value>
        Public Property TaskSettings() As TaskSettings Implements ITaskWizardNavigator.TaskSettings
            Get
                Return _TaskSettings
            End Get
            Set(ByVal value As TaskSettings)
                _TaskSettings = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the source web.
        ''' </summary>
        ''' <value>The source web.</value>
        Public Property SourceWeb() As RemoteWeb Implements ITaskWizardNavigator.SourceWeb
            Get
                Return spSourceWeb
            End Get
            Set(ByVal value As RemoteWeb)
                spSourceWeb = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the dest web.
        ''' </summary>
        ''' <value>The dest web.</value>
        Public Property DestinationWeb() As RemoteWeb Implements ITaskWizardNavigator.DestinationWeb
            Get
                Return spDestinationWeb
            End Get
            Set(ByVal value As RemoteWeb)
                spDestinationWeb = value
            End Set
        End Property

        Public ReadOnly Property SourceCredential() As ICredentials Implements ITaskWizardNavigator.SourceCredential
            Get
                ' Taken from the source web's request manager on each read, so SourceWeb must be
                ' assigned before this property is used.
                Return spSourceWeb.RequestManager.GetCredential
            End Get
        End Property

        Public ReadOnly Property DestinationCredential() As ICredentials Implements ITaskWizardNavigator.DestinationCredential
            Get
                ' Same precondition as SourceCredential: DestinationWeb must be set first.
                Return spDestinationWeb.RequestManager.GetCredential
            End Get
        End Property

        Private _HasDocKITServices As Boolean
        Public Property HasDocKITServices() As Boolean Implements ITaskWizardNavigator.HasDocKITServices
            Get
                Return Me._HasDocKITServices
            End Get
            Set(ByVal value As Boolean)
                Me._HasDocKITServices = value
            End Set
        End Property

        Private _ConnectedList As ConnectedList

        ''' <summary>
        ''' Gets or sets the connected list.
        ''' </summary>
        ''' <value>The connected list.</value>
        Public Property ConnectedList() As ConnectedList Implements ITaskWizardNavigator.ConnectedList
            Get
                Return _ConnectedList
            End Get
            Set(ByVal value As ConnectedList)
                _ConnectedList = value
            End Set
        End Property

        ''' <summary>
        ''' Initializes this instance.
        ''' </summary>
        Protected Overrides Sub Initialize()

            ' Each known action type gets its own ordered step sequence. Any other BaseActionType
            ' matches no case, so no steps are added.
            Select Case TaskSettings.BaseActionType

                Case BaseActionType.CopyAndMoveFolderFilesToDocLibrary

                    ' Move uses six steps in this order: cbc, cbj, bnw, cbk, cbl, caw. Synchronize
                    ' below repeats this sequence exactly.
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbc)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbj)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.bnw)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbk)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbl)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.caw)

                Case BaseActionType.CopyAndUpdateFolderFilesToDocLibrary

                    ' Update uses the shorter cbc, cbo, cbl, caw: the cbo step stands where the
                    ' move sequence has cbj, bnw and cbk.
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbc)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbo)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbl)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.caw)

                Case BaseActionType.SynchronizeFolderFilesToDocLibrary
                    ' We should initialize the list
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbc)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbj)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.bnw)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbk)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.cbl)
                    ListItems.AddLast(AllListUpdatingWizard.ResourceStrings.caw)

            End Select


        End Sub


        ''' <summary>
        ''' Creates the form view.
        ''' </summary>
        ''' <param name="viewName">Name of the view.</param>
        ''' <returns>FormView.</returns>
        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            ' A name that matches no case leaves view as Nothing, and Nothing is returned.
            Dim view As FormView = Nothing
            Select Case viewName

                Case AllListUpdatingWizard.ResourceStrings.cbc
                    view = New AllListUpdatingWizard.TaskSummaryView(viewName, _TaskSettings)

                Case AllListUpdatingWizard.ResourceStrings.cbn

                Case AllListUpdatingWizard.ResourceStrings.cbo
                    view = New AllListUpdatingWizard.MetadataImportView(viewName, _TaskSettings)
                    ' Texts follow BaseActionType. Move and synchronize share title cbp but differ
                    ' in description, cbq against cbt; update uses cbr with cbs. Any other action
                    ' leaves Title and Description as the view set them.
                    Select Case TaskSettings.BaseActionType
                        Case BaseActionType.CopyAndMoveFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbp
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbq

                        Case BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbr
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbs

                        Case BaseActionType.SynchronizeFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbp
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbt
                    End Select

                Case AllListUpdatingWizard.ResourceStrings.cbu

                Case AllListUpdatingWizard.ResourceStrings.cbj
                    ' The lookup view gets the same title and description choice as the cbo step,
                    ' case for case.
                    view = New AllListUpdatingWizard.MetadataLookupView(viewName, _TaskSettings)
                    Select Case TaskSettings.BaseActionType
                        Case BaseActionType.CopyAndMoveFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbp
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbq

                        Case BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbr
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbs

                        Case BaseActionType.SynchronizeFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbp
                            view.Description = AllListUpdatingWizard.ResourceStrings.cbt
                    End Select

                Case AllListUpdatingWizard.ResourceStrings.bnw
                    ' Built for the bnw step, which only the move and synchronize sequences
                    ' include.
                    view = New AllListUpdatingWizard.LookupSettingsView(viewName, _TaskSettings)

                Case AllListUpdatingWizard.ResourceStrings.cbv

                Case AllListUpdatingWizard.ResourceStrings.cbk
                    view = New AllListUpdatingWizard.UpdateOptionsView(viewName, _TaskSettings)
                Case AllListUpdatingWizard.ResourceStrings.cbl
                    view = New AllListUpdatingWizard.UpdateRulesView(viewName, _TaskSettings)
                    ' Move and synchronize share title cbw; update gets cbx. The description is
                    ' left as the view set it.
                    Select Case TaskSettings.BaseActionType
                        Case BaseActionType.CopyAndMoveFolderFilesToDocLibrary, BaseActionType.SynchronizeFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbw
                        Case BaseActionType.CopyAndUpdateFolderFilesToDocLibrary
                            view.Title = AllListUpdatingWizard.ResourceStrings.cbx
                    End Select
                Case AllListUpdatingWizard.ResourceStrings.caw
                    ' caw is the last step of every sequence Initialize builds.
                    view = New AllListUpdatingWizard.ExportTaskSettingsView(viewName, _TaskSettings)
            End Select
            Return view
        End Function


        ''' <summary>
        ''' Called when [before deactiviate].
        ''' </summary>
        Protected Overrides Sub OnBeforeDeactiviate()
            ' The current view's name selects which dependent views lose their loaded state; a
            ' step that is not dirty skips all of this.
            Try
                If Me.IsDirty Then

                    Select Case MyBase.CurrentView.ViewName

                        ' Leaving cbj flags cbk, cbl and cbm as not loaded; EnsureForm skips any
                        ' of these that were never built.
                        Case AllListUpdatingWizard.ResourceStrings.cbj

                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cbk, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cbl, False)
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cbm, False)

                        Case AllListUpdatingWizard.ResourceStrings.cbn
                            ' This class does not override Validate, so this is the base
                            ' navigator's Validate; caw is then flagged as not loaded directly.
                            Validate()
                            ' Clear buffer of Document Library view if this one is active
                            If FormViewsHash.ContainsKey(AllListUpdatingWizard.ResourceStrings.caw) Then
                                CType(FormViewsHash(AllListUpdatingWizard.ResourceStrings.caw), FormView).IsLoaded = False
                            End If

                        Case AllListUpdatingWizard.ResourceStrings.cbk
                            ' Leaving cbk affects only cbm.
                            EnsureForm(AllListUpdatingWizard.ResourceStrings.cbm, False)

                    End Select
                End If
            Catch ex As Exception
                ' Only the exception message is logged, and the exception is not rethrown, so the
                ' step change still goes ahead.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListUpdatingWizard.ResourceStrings.cba, AllListUpdatingWizard.ResourceStrings.cbb, ex.Message)
            Finally
                ' Runs after success or error: IsDirty is cleared before the base handler runs, so
                ' a later deactivation acts only if the step changes again.
                Me.IsDirty = False
                MyBase.OnBeforeDeactiviate()
            End Try
        End Sub

        ''' <summary>
        ''' Ensures the form.
        ''' </summary>
        ''' <param name="viewName">Name of the view.</param>
        ''' <param name="load">if set to <c>true</c> [load].</param>
        Private Sub EnsureForm(ByVal viewName As String, ByVal load As Boolean)
            ' A name with no built view is ignored, so callers can pass step names whose views may
            ' not exist yet.
            If FormViewsHash.ContainsKey(viewName) Then
                CType(FormViewsHash(viewName), FormView).IsLoaded = load
            End If
        End Sub

        ''' <summary>
        ''' Inserts the list item.
        ''' </summary>
        ''' <param name="previous">The previous.</param>
        ''' <param name="current">The current.</param>
        Private Sub InsertListItem(ByVal previous As String, ByVal current As String)
            ' It does nothing if current is already listed or previous is missing. Example:
            ' InsertListItem(cbc, cbo) on the list cbc, cbl gives cbc, cbo, cbl, and a second
            ' identical call leaves that unchanged.
            If Not ListItems.Contains(current) Then
                Dim node As LinkedListNode(Of String) = ListItems.Find(previous)
                If Not node Is Nothing Then
                    Me.ListItems.AddAfter(node, current)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removes the form list.
        ''' </summary>
        ''' <param name="name">The name.</param>
        Private Sub RemoveFormList(ByVal name As String)
            ' Only the first node equal to name is removed. If a view was built, it leaves
            ' FormViewsHash before Dispose, so the cache never hands out a disposed view.
            If ListItems.Contains(name) Then
                ListItems.Remove(name)
            End If
            ' this is destroy the form
            If FormViewsHash.ContainsKey(name) Then
                Dim form As FormView = CType(FormViewsHash(name), FormView)
                FormViewsHash.Remove(name)
                form.Dispose()
            End If
        End Sub
    End Class
End Namespace
