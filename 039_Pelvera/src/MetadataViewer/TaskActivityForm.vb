Imports WizardViews

Namespace MetadataViewer

''' <summary>
''' Displays the logs generated during task execution activity.
''' </summary>
''' <remarks></remarks>
Partial Public Class TaskActivityForm

    Private mTaskActivityPageIndex As Int32
    Private mTotalTaskActivityPageCount As Int32
    ''' <summary>
    ''' OnActivated runs on every activation. This flag makes the first-time setup run only once,
    ''' and keeps the TaskActivityView setter from building tabs before the window has been shown.
    ''' </summary>
    Private mWindowShown As Boolean = False
    ''' <summary>
    ''' Suppresses SelectedIndexChanged while tabs are cleared and re-added, so building the
    ''' container does not start a page load for each tab added.
    ''' </summary>
    Private mLoadingInProgress As Boolean = False
    ''' <summary>
    ''' Name of the page last handed to a load or save. The cancel handler uses it to cancel that
    ''' page.
    ''' </summary>
    Private mActiveViewPageName As String

    ''' <summary>
    ''' Gets or sets the current status updater.
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents processStatusUpdater As New ProgressReporter(True)

    ''' <summary>
    ''' This method will be invoked whenever the page update status is changed.
    ''' </summary>
    ''' <param name="sender">The object raised the event.</param>
    ''' <param name="args">The event argument.</param>
    ''' <remarks></remarks>
    Private Sub OnPageStatusChanged(ByVal sender As Object, ByVal args As StatusEventArgs) Handles processStatusUpdater.StatusChanged
        Dim updatingView As String

        'Refresh the form before raising a new event flag.
        ' (Raised on the status dialog's worker: the paint runs on the form's thread.)
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf Me.Refresh)) Else Me.Refresh()

        ' Reset the page updating flag.
        processStatusUpdater.SetPageUpdatingFlag(False)
        ' The updater echoes back the flag given to SetCurrentView. The extraction flag loads the
        ' page, and the import/export flag saves it to the file chosen in the save dialog.
        updatingView = args.GetEventFlag()
        If updatingView = RaiseExtractionStatusEventFlag() Then
            Me.LoadPageView(CType(args.TaskActivityPage, GridControls.ActivityPage))
        ElseIf updatingView = RaiseImportExportToFileViewEventFlag() Then
            Me.SaveViewToDisk(CType(args.TaskActivityPage, GridControls.ActivityPage))
        End If
    End Sub

    ''' <summary>
    ''' Reports back whatever status CancelLoad returns for the active page.
    ''' </summary>
    Private Sub OnCancelPageLoad(ByVal sender As Object, ByVal args As StandardEventArgs) Handles processStatusUpdater.CancelRequested
        args.SetStatus(TaskActivityLogger.CancelLoad(mActiveViewPageName))
    End Sub

#Region "Methods"

    ''' <summary>
    ''' Sets the task execution activity for the window.
    ''' </summary>
    ''' <value>The <see cref="AppHost.IActivityLogViewer">IActivityLogViewer</see></value>
    ''' <remarks></remarks>
    Public WriteOnly Property TaskActivityView() As AppHost.IActivityLogViewer
        Set(ByVal value As AppHost.IActivityLogViewer)
            TaskActivityLogger = value
            ' The viewer must derive from ExportTaskBase or this cast throws.
            CachedActivityFileHandler = CType(TaskActivityLogger, AppHost.ExportTaskBase)
            CachedActivityFileHandler.SetUpdator(processStatusUpdater)
            If mWindowShown Then
                LoadTaskExecutionDetails()
                'Create and add the pages to container.
                CreateAndAddPagesToPageContainer()
                Me.Refresh()
                LoadTaskActivityPage()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets or sets the banner text.
    ''' </summary>
    ''' <value>The banner text</value>
    ''' <remarks></remarks>
    Public Property BannerText() As String
        Get
            Return BannerLabel.Text
        End Get
        Set(ByVal value As String)
            BannerLabel.Text = value
            ' Repaints now so the text shows even while the UI thread is busy.
            BannerLabel.Refresh()
        End Set
    End Property
#End Region

#Region "Windows Events-Mathods"

    '''<summary>
    '''Conatins the Form paint setting logic
    '''</summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        If Not mWindowShown Then
            mWindowShown = True
            'Refreshes the Form before load
            Me.Refresh()
            'Load the Task Details
            LoadTaskExecutionDetails()
            'Set the focus in this screen
            Me.Select()
            'Create and Add the pages to Container
            If TaskActivityLogger IsNot Nothing Then
                ' Built after the task details are loaded, so TaskName, TaskType and
                ' ActivityLogPath are already set on the logger.
                CreateAndAddPagesToPageContainer()
                Me.Refresh()
                'Load the First Page
                LoadTaskActivityPage()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Load the page view
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTaskActivityPage()
        Dim selectedPage As TabPage
        Dim pageView As GridControls.ActivityPage
        If TaskActivityPageContainer.TabPages.Count > 0 Then
            selectedPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
            If selectedPage Is Nothing Then Exit Sub
            ' Each tab holds its ActivityPage as its only control, as
            ' CreateAndAddPagesToPageContainer adds it, so Controls(0) is that page.
            pageView = CType(selectedPage.Controls(0), GridControls.ActivityPage)
            'Enable the buttons
            NextButton.Enabled = ActivityLogFetcher.CanMoveNext()
            PreviousButton.Enabled = ActivityLogFetcher.CanMovePrevious()
            Me.Refresh()

            ' A page is fetched at most once per task. It is marked loaded as soon as the request
            ' is handed off, and Next/Previous clear the mark through ResetPageUpdatingFlag.
            If pageView.IsLoaded = False Then
                'Set the page updating flag
                processStatusUpdater.SetPageUpdatingFlag(False)
                processStatusUpdater.SetCurrentView(Me, RaiseExtractionStatusEventFlag(), pageView)

                ' Tabs stay disabled while the task is not unlocked. LoadPageView likewise skips
                ' Load in that state.
                TaskActivityPageContainer.Enabled = CType(ActivityLogFetcher, AppHost.ITaskNavigationState).Unlock
                selectedPage.ToolTipText = pageView.Description

                'Set the flag as True
                pageView.IsLoaded = True
            End If
        End If
    End Sub

    Private Sub LoadPageView(ByVal pageView As GridControls.ActivityPage)
        mActiveViewPageName = pageView.PageViewName
        ' Initialize always runs for the page. Load runs only when the task is unlocked.
        ' Initialize rebuilds the page's grid: on the form's thread (this runs on the status dialog's worker).
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf TaskActivityLogger.Initialize), pageView.PageViewName)
        Else
            TaskActivityLogger.Initialize(pageView.PageViewName)
        End If
        If CType(ActivityLogFetcher, AppHost.ITaskNavigationState).Unlock Then
            TaskActivityLogger.Load(pageView.PageViewName)
        End If
    End Sub

    Private Sub SaveViewToDisk(ByVal pageView As GridControls.ActivityPage)
        mActiveViewPageName = pageView.PageViewName
        ' Uses the file name from the most recent save dialog. SaveButton_Click sets it before
        ' requesting the save.
        CachedActivityFileHandler.Serialize(pageView.PageViewName, ActivitySaveFileDialog.FileName)
    End Sub

    ''' <summary>
    ''' Function which displays the task execution details
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadTaskExecutionDetails()
        If Not ActivityLogFetcher Is Nothing Then
            TaskNameValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskIdentity).TaskName
            StartTimeValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).StartTime
            EndTimeValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).EndTime
            ElapsedTimeValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).ElapsedTime
            RemarksValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).Remarks
            SourceUserValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).SourceDomainUserName
            DestinationUserValue.Text = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).DestinationDomainUserName
            ' Navigation buttons follow the fetcher's position after every move.
            NextButton.Enabled = ActivityLogFetcher.CanMoveNext
            PreviousButton.Enabled = ActivityLogFetcher.CanMovePrevious
            TaskActivityLogger.TaskName = CType(Me.ActivityLogFetcher, AppHost.ITaskIdentity).TaskName
            TaskActivityLogger.TaskType = CType(Me.ActivityLogFetcher, AppHost.ITaskIdentity).TaskType
            TaskActivityLogger.ActivityLogPath = CType(Me.ActivityLogFetcher, AppHost.ITaskNavigationState).ActivityLogPath
            ' The task is marked as read only after its details have been shown.
            Me.ActivityLogFetcher.SetFlagAsRead()
        End If
    End Sub

    ''' <summary>
    ''' Function which creates the page container and added to the activity window
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateAndAddPagesToPageContainer()
        mLoadingInProgress = True
        If (Not TaskActivityLogger Is Nothing) AndAlso (Not ActivityLogFetcher Is Nothing) Then
            ' Tabs from a previous viewer are discarded before the new page set is added.
            TaskActivityPageContainer.TabPages.Clear()
            'Load the task related proeprties
            TaskActivityLogger.TaskName = CType(Me.ActivityLogFetcher, AppHost.ITaskIdentity).TaskName
            TaskActivityLogger.TaskType = CType(Me.ActivityLogFetcher, AppHost.ITaskIdentity).TaskType
            Dim page As TabPage
            Dim pageView As GridControls.ActivityPage
            For Each pageView In TaskActivityLogger.TaskActivityPages
                'Add the control to the respective page
                pageView.View.Dock = DockStyle.Fill

                'Add the page to the container
                page = New TabPage(pageView.PageViewName)

                'Add view to the page
                page.Controls.Add(pageView)
                page.ToolTipText = pageView.Description

                ' Non-management tasks hide the two compliance pages. Management tasks hide the
                ' seven pages listed below. TaskType is matched by substring, while page names use
                ' case-sensitive Equals.
                If Not TaskActivityLogger.TaskType.Contains(TASK_TYPE_MANAGEMENT) Then
                    If pageView.PageViewName.Equals(PAGEVIEW_NAME_COMPLIANCE) = False Then
                        If pageView.PageViewName.Equals(PAGEVIEW_NAME_COMPLIANCE_FOR_INTERNAL_AUDIT) = False Then
                            TaskActivityPageContainer.TabPages.Add(page)
                        End If
                    End If
                Else
                    If pageView.PageViewName.Equals(PAGEVIEW_NAME_LOGON_INFORMATION) = False Then
                        If pageView.PageViewName.Equals(PAGEVIEW_NAME_DISTRIBUTION_SHARE_DETAIL) = False Then
                            If pageView.PageViewName.Equals(PAGEVIEW_NAME_MIGRATION_SHARE_DETAIL) = False Then
                                If pageView.PageViewName.Equals(PAGEVIEW_NAME_MAIL_BOX_OUT_OFF_OFFICE_DETAILS) = False Then
                                    If pageView.PageViewName.Equals(PAGEVIEW_NAME_HOMEBASE_LOCATION) = False Then
                                        If pageView.PageViewName.Equals(PAGEVIEW_NAME_REPLICATE_COPY_SPACE_LIMIT) = False Then
                                            If pageView.PageViewName.Equals(PAGEVIEW_NAME_REPLICATE_COPY_ACTIVE_SYNC_DEVICE) = False Then
                                                TaskActivityPageContainer.TabPages.Add(page)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            If TaskActivityPageContainer.TabPages.Count > 0 Then
                ' Now select first tab
                TaskActivityPageContainer.TabPages(0).Select()
            End If
        End If

        mLoadingInProgress = False
    End Sub

    ''' <summary>
    ''' Marks every tab as not loaded, so each tab fetches again for the newly selected task when it
    ''' is shown.
    ''' </summary>
    Private Sub ResetPageUpdatingFlag()
        Dim page As TabPage
        Dim pageView As GridControls.ActivityPage

        For Each page In TaskActivityPageContainer.TabPages
            pageView = CType(page.Controls(0), GridControls.ActivityPage)
            pageView.IsLoaded = False
        Next
    End Sub

    ''' <summary>
    ''' Function which loads the task activity when moving from one page to another
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        If mLoadingInProgress = False Then
            LoadTaskActivityPage()
        End If

    End Sub

    ''' <summary>
    ''' Function which loads the task execution activity log for the next task
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Moves first, so the details and pages below reflect the new task.
        ActivityLogFetcher.DoNext()

        ' Cursor.Current holds only while this handler runs synchronously. It is reset at the end.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'Load the task details
        LoadTaskExecutionDetails()

        ' Reset page updating flag.
        ResetPageUpdatingFlag()
        ' First need to load all pages. Because activity log is stored in memory.
        LoadTaskActivityPage()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Function which loads the task execution activity log for the previous task
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PreviousButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PreviousButton.Click
        ActivityLogFetcher.DoPrevious()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'Load the task details 
        LoadTaskExecutionDetails()

        ' Must run before LoadTaskActivityPage, or the selected tab would keep showing the
        ' previous task's log.
        ResetPageUpdatingFlag()
        'First need to load all pages. Because activity log is stored in memory.
        LoadTaskActivityPage()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' This method is called when we click the save button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        If CachedActivityFileHandler.IsExportAllowed() Then
            If ActivitySaveFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                ' The save dialog can change the process current directory. This puts it back to
                ' the application start-up path.
                Environment.CurrentDirectory = AppHost.AccountSettingsStore.ApplicationStartUpPath()

                If TaskActivityPageContainer.TabPages.Count > 0 Then
                    Dim selectedPage As TabPage
                    Dim pageView As GridControls.ActivityPage
                    selectedPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
                    If selectedPage Is Nothing Then Exit Sub
                    pageView = CType(selectedPage.Controls(0), GridControls.ActivityPage)

                    ' The save itself happens when the updater reports the import/export flag back
                    ' to OnPageStatusChanged.
                    processStatusUpdater.SetCurrentView(Me, RaiseImportExportToFileViewEventFlag(), pageView)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the log folder.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OpenLogFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        ' Rechecked here even though the button's visibility was set from the same check in the
        ' constructor.
        If CachedActivityFileHandler.IsImportAllowed() Then
            CachedActivityFileHandler.OpenContainingFolder()
        End If
    End Sub
#End Region

#Region "Non-Windows Event Methods"

    ''' <summary>
    ''' Initializes the task activity window.
    ''' </summary>
    ''' <param name="fetcher">The fetcher.</param>
    ''' <param name="ActivityLogPageFetcher">The fetcher which fetches the pages to be displayed.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal fetcher As AppHost.IActivityLogController, ByVal ActivityLogPageFetcher As AppHost.IActivityLogViewer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ActivityLogFetcher = fetcher
        TaskActivityLogger = ActivityLogPageFetcher
        ' The same object as TaskActivityLogger, viewed as ExportTaskBase. Construction fails if
        ' the viewer does not derive from it.
        CachedActivityFileHandler = CType(TaskActivityLogger, AppHost.ExportTaskBase)
        ' Register events.
        CachedActivityFileHandler.SetUpdator(processStatusUpdater)
        ' Both buttons appear only when their action is allowed. The click handlers check again.
        SaveButton.Visible = CachedActivityFileHandler.IsExportAllowed()
        OpenLogFolderButton.Visible = CachedActivityFileHandler.IsImportAllowed()
    End Sub

#End Region
End Class
End Namespace
