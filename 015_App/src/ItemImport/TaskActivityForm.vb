' A Windows form shows one task's activity log as a set of tabs, one per ActivityPage that the
' activity viewer supplies. The ITaskActivityContext supplies the task details and drives next and
' previous navigation, and the IActivityViewer builds and loads page content. Work goes through
' the shared ProcessStatusReporter: the form raises StatusChanged with an event name and a page,
' and Handles_Update routes it by name to the load, generate-log or export routine. The same
' reporter carries cancel requests back to the viewer. Tabs are built on first activation, or when
' a viewer is assigned after that, and each page loads only when its tab is first selected, as its
' IsLoaded flag records.
Imports System.IO
Imports App.ImportOptions
Imports App.Strings
Imports Pelvera.SPListX.Exporting
Imports WizardViews
Imports ReportPages
Imports __na963f81adc3205f5338c655e
Imports TreeGridControls


Namespace ItemImport
Partial Public Class TaskActivityForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This reporter is the single channel between the form and the viewer: it is registered with
    ''' the viewer through AddHandler, its ProcessChanged event runs Handles_Update, and its
    ''' StartCancel event runs CancelLogGeneration.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusReporter = New ProcessStatusReporter(True)
    Dim ActivityPageIndex As Integer
    Dim ActivityPageCount As Integer
    ''' <summary>
    ''' Becomes True on the first OnActivated, so the ActivityViewer setter rebuilds the tabs itself
    ''' only once the form has been shown.
    ''' </summary>
    Dim FirstActivation As Boolean = False
    ''' <summary>
    ''' While True, SelectedIndexChanged is ignored, because UpdateCurrentPage clears and refills
    ''' the tabs and would otherwise trigger page loads on half-built tabs.
    ''' </summary>
    Dim DisableTabControlEvents As Boolean = False
    ''' <summary>
    ''' Created in SaveButton_Click before the save event is raised; btnSave_Onclick reads its
    ''' FolderPath and SelectedTasks, so it must not run before that.
    ''' </summary>
    Dim ExportCriteria As ExportOptionsForm
    Dim TabPageLoaded As Boolean = False
    ''' <summary>
    ''' Read by CancelLogGeneration, so a cancel request targets the page whose load was started
    ''' last.
    ''' </summary>
    Dim CurrentlyLoadingPageName As String 'To Store the page name which is loading
    Dim CurrentTaskBrowser As ITaskActivityContext
    Dim m_TaskViewer As IActivityViewer
    Dim ExportManager As IProcessStatusHost

    'Summary: Dispatches the status notifications raised for an activity page.
    'Parameters:
    '	sender: Object raising the event
    '	e: Carries the event name and the activity page.
    'Return Type: Void
    Private Sub Handles_Update(ByVal sender As Object, ByVal e As ActionEventArgs) Handles processStatusUpdater.ProcessChanged
        ' The cancel flag is cleared before dispatching, so a cancel left over from an earlier
        ' load does not stop the new work; event names matching none of the three strings are
        ' ignored.
        Me.Refresh()
        processStatusUpdater.SetCancelRequested(False)
        Dim EventName As String = e.EventName()
        If EventName = StringTable.GetTableText004() Then
            btnSaveEvent(CType(e.Value(), ActivityPage))
        ElseIf EventName = StringTable.GenerateLogEventName() Then
            btnGenerateLogEvent(CType(e.Value(), ActivityPage))
        ElseIf EventName = StringTable.SaveEventName() Then
            btnSave_Onclick(CType(e.Value(), ActivityPage))
        End If
    End Sub

    Private Sub CancelLogGeneration(ByVal sender As Object, ByVal e As StartCancelEventArgs) Handles processStatusUpdater.StartCancel

        ' The viewer's answer for the page being loaded is passed back to the reporter through the
        ' event arguments.
        e.SetTaskResult(m_TaskViewer.CancelLoad(CurrentlyLoadingPageName))

    End Sub

    Public WriteOnly Property ActivityViewer() As IActivityViewer
        Set(ByVal value As IActivityViewer)
            m_TaskViewer = value
            ' The viewer must also implement IProcessStatusHost, since CType throws otherwise; the
            ' reporter is then registered with this viewer.
            ExportManager = CType(m_TaskViewer, IProcessStatusHost)
            ExportManager.[AddHandler](processStatusUpdater)
            ' If the form has already been activated, the task details and tabs are refreshed at
            ' once; otherwise OnActivated does it later.
            If FirstActivation Then
                SetTaskViewerInfo()
                UpdateCurrentPage()
                Me.Refresh()
                SetCurrentTaskInfo()
            End If

        End Set
    End Property

    Public Property BannerText() As String
        Get
            Return BannerLabel.Text
        End Get
        Set(ByVal Value As String)
            BannerLabel.Text = Value
            BannerLabel.Refresh()
        End Set
    End Property

    '<summary>
    'On the first activation fills in the task details and builds the activity pages.
    '</summary>
    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        MyBase.OnActivated(e)
        ' Every later activation returns here, so the tabs are built only once per form.
        If FirstActivation Then Return
        FirstActivation = True
        Me.Refresh() 'This refresh is required, for atleast the banner label to be visible.
        SetTaskViewerInfo()
        Me.Select()
        ' Without a viewer the tabs stay empty until the ActivityViewer property is set.
        If m_TaskViewer IsNot Nothing Then

            ' Tabs must exist before SetCurrentTaskInfo, which loads the selected tab and does
            ' nothing when there are none.
            UpdateCurrentPage()
            Me.Refresh()
            SetCurrentTaskInfo()
        End If


    End Sub

    '<summary>
    'Creates the activity log container.
    '</summary>
    Sub New(ByVal parent As ITaskActivityContext, ByVal target As IActivityViewer)
        InitializeComponent()
        Me.CurrentTaskBrowser = parent
        m_TaskViewer = target
        ExportManager = CType(m_TaskViewer, IProcessStatusHost)
        ExportManager.[AddHandler](processStatusUpdater)
        ' Whether the Save button shows is decided once, when the form is built.
        Me.SaveButton.Visible = ExportManager.IsExportEnabled()
    End Sub

    ''' <summary>
    ''' Returns True only when the signature file exists, at least one row of the activities table
    ''' has a non-empty value in the checked column, and the task settings have ExportPhysicalFile
    ''' set. For example, a log whose two rows are both empty in that column gives False. An
    ''' exception while reading leaves the flags as they were at that point.
    ''' </summary>
    Private Function CheckExportedLogLength() As Boolean
        Dim DataExists As Boolean = False
        Dim PhysicalFileSaveCheck As Boolean = False
        Dim ActivityLogXML As String = m_TaskViewer.ActivityLogPath + StringTable.GetTableText062()
        Dim settings As Pelvera.SPListX.Exporting.Model.TaskSettings


        ' Without the signature file the method returns False without reading the XML or the
        ' settings.
        If File.Exists(m_TaskViewer.ActivityLogPath + StringTable.ActivitySignatureFileSuffix()) Then
            Try
                Dim ActivityLogDs As New ActivityLogDataSet("", "", "", Nothing, Nothing, False, False, "") : Dim ActivitiesInformation As System.Data.DataTable
                If File.Exists(ActivityLogXML) Then ActivityLogDs.DS().ReadXml(ActivityLogXML)
                ActivitiesInformation = ActivityLogDs.DS().Tables(StringTable.GetTableText063())
                For Each ActivityInformation As DataRow In ActivitiesInformation.Rows
                    If Not String.IsNullOrEmpty(ActivityInformation(StringTable.GetTableText064()).ToString()) Then DataExists = True
                Next
                If (Not ActivitiesInformation Is Nothing) Then ActivitiesInformation.Dispose()
                ' The settings file is looked up under the same activity log path that was copied
                ' into the viewer by SetTaskViewerInfo.
                settings = Pelvera.SPListX.Exporting.Model.TaskSettings.LoadSettings(m_TaskViewer.TaskName, m_TaskViewer.TaskType, m_TaskViewer.ActivityLogPath + StringTable.GetTableText020())
                PhysicalFileSaveCheck = settings.FileOptions.ExportPhysicalFile

            Catch curException As Exception
            End Try

        Else
            Return False
        End If

        If DataExists = False Or PhysicalFileSaveCheck = False Then
            Return False
        End If
        Return True
    End Function


    'Summary: Loads the activity page of the selected tab, if it is not loaded yet.
    'Return Type: Void
    Private Sub SetCurrentTaskInfo()

        ' The tab's first control is cast to ActivityPage, which holds because UpdateCurrentPage
        ' adds exactly one ActivityPage to each tab.
        If TaskActivityPageContainer.TabPages.Count > 0 Then
            Dim ctab As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
            If Not ctab Is Nothing Then
                Dim TaskActivityPage As ActivityPage = CType(ctab.Controls(0), ActivityPage)
                ' The navigation buttons are refreshed on every tab change, because the context's
                ' position may have moved.
                cmdNext.Enabled = CurrentTaskBrowser.CanMoveNext()
                cmdPrevious.Enabled = CurrentTaskBrowser.CanMovePrevious()
                Me.Refresh()

                ' The two branches decide which of the page's tree and grid views stay visible,
                ' and which load event the page raises.
                If CheckExportedLogLength() Then
                    'When export is enabled in settings.
                    If ctab.TabIndex = 4 Or ctab.TabIndex = 5 Then
                        Dim TaskTree As ActivityTreeView = CType(TaskActivityPage.ContentTreeView, ActivityTreeView), TaskGrid As DataGridView = CType(TaskActivityPage.ContentView, DataGridView)
                        If ctab.Text = StringTable.DecodeAt23852Len12() Then TaskTree.Visible = False
                        If ctab.Text = StringTable.DecodeAt20526Len22() Then TaskGrid.Visible = False
                    ElseIf ctab.TabIndex < 4 Then
                        Dim TaskTree As ActivityTreeView = CType(TaskActivityPage.ContentTreeView, ActivityTreeView)
                        TaskTree.Visible = False


                    End If
                    ' A page is loaded once; IsLoaded is set afterwards so reselecting the tab
                    ' does not reload it until InitializeActivityPages clears it.
                    If Not TaskActivityPage.IsLoaded Then
                        processStatusUpdater.SetCancelRequested(False)
                        processStatusUpdater.StatusChanged(Me, StringTable.GetTableText004(), TaskActivityPage)
                        ' The tab container is enabled only while the context reports Unlock as
                        ' True.
                        TaskActivityPageContainer.Enabled = Me.CurrentTaskBrowser.Unlock
                        ctab.ToolTipText = TaskActivityPage.Description
                        TaskActivityPage.IsLoaded = True
                    End If
                Else
                    If Not TaskActivityPage.IsLoaded Then
                        processStatusUpdater.SetCancelRequested(False)
                        'If the export option is not selected in settings, remove the content tree & its value
                        If ctab.Text = StringTable.DecodeAt20526Len22() Then
                            Dim TaskGrid As DataGridView = CType(TaskActivityPage.ContentView, DataGridView)
                            TaskGrid.Visible = True
                            processStatusUpdater.StatusChanged(Me, StringTable.GenerateLogEventName(), TaskActivityPage)
                        Else

                            ' The tree-hiding rules of the export branch are repeated here, before
                            ' the ordinary load event is raised.
                            If ctab.TabIndex < 4 Then
                                Dim TaskTree As ActivityTreeView = CType(TaskActivityPage.ContentTreeView, ActivityTreeView)
                                TaskTree.Visible = False
                            End If
                            If ctab.Text = StringTable.DecodeAt23852Len12() Then
                                Dim TaskTree As ActivityTreeView = CType(TaskActivityPage.ContentTreeView, ActivityTreeView)
                                TaskTree.Visible = False
                            End If
                            processStatusUpdater.StatusChanged(Me, StringTable.GetTableText004(), TaskActivityPage)

                        End If


                        TaskActivityPageContainer.Enabled = Me.CurrentTaskBrowser.Unlock
                        ctab.ToolTipText = TaskActivityPage.Description
                        TaskActivityPage.IsLoaded = True

                    End If
                End If
            End If
        End If

    End Sub


    '<Summary>
    'Loads the given activity page.
    '</Summary>
    Private Sub btnSaveEvent(ByVal TaskActivityPage As ActivityPage)
        ' The name is recorded before loading starts, so a cancel raised during the load names the
        ' right page.
        CurrentlyLoadingPageName = TaskActivityPage.PageViewName 'Set the page name which is currently getting loaded
        m_TaskViewer.Initialize(TaskActivityPage.PageViewName)
        ' The viewer is always initialized, but it loads content and receives this form as its
        ' dialog only when Unlock is True.
        If CurrentTaskBrowser.Unlock Then
            m_TaskViewer.Load(TaskActivityPage.PageViewName)
            m_TaskViewer.ActivityDialog = Me
        End If
    End Sub

    Private Sub btnGenerateLogEvent(ByVal TaskActivityPage As ActivityPage)
        CurrentlyLoadingPageName = TaskActivityPage.PageViewName 'Set the page name which is currently getting loaded
        ' The viewer loads a fixed view taken from the string table, while
        ' CurrentlyLoadingPageName still holds the page's own name for cancels.
        m_TaskViewer.Initialize(StringTable.GetTableText279())
        If CurrentTaskBrowser.Unlock Then
            m_TaskViewer.Load(StringTable.GetTableText279())
            m_TaskViewer.ActivityDialog = Me
        End If
    End Sub

    Private Sub btnSave_Onclick(ByVal TaskActivityPage As ActivityPage)
        CurrentlyLoadingPageName = TaskActivityPage.PageViewName
        ' Relies on ExportCriteria having been filled in by SaveButton_Click before the save event
        ' was raised.
        ExportManager.Serialize(TaskActivityPage.PageViewName, CStr(ExportCriteria.FolderPath), ExportCriteria.SelectedTasks)
    End Sub

    Private Sub SetTaskViewerInfo()

        ' Besides filling the text boxes, this copies the task name, type and log path into the
        ' viewer; later file checks build their paths from that log path. The task is then flagged
        ' as read.
        If Not CurrentTaskBrowser Is Nothing Then
            Me.txtTaskName.Text = CurrentTaskBrowser.TaskName
            Me.txtStartTime.Text = CurrentTaskBrowser.StartTime
            Me.txtEndTime.Text = CurrentTaskBrowser.EndTime
            Me.txtElapsedTime.Text = CurrentTaskBrowser.ElapsedTime
            Me.txtRemarks.Text = CurrentTaskBrowser.Remarks
            Me.txtDestinationUser.Text = CurrentTaskBrowser.SourceDomainUserName
            Me.cmdNext.Enabled = CurrentTaskBrowser.CanMoveNext()
            Me.cmdPrevious.Enabled = CurrentTaskBrowser.CanMovePrevious()
            m_TaskViewer.TaskName = CurrentTaskBrowser.TaskName
            m_TaskViewer.TaskType = CurrentTaskBrowser.TaskType
            m_TaskViewer.ActivityLogPath = CurrentTaskBrowser.ActivityLogPath
            CurrentTaskBrowser.SetFlagAsRead()
        End If


    End Sub

    Private Sub UpdateDestinationAddress()
        Try
            If String.IsNullOrEmpty(m_TaskViewer.ActivityLogPath) = False Then
                Dim ActivtyLogDs As New ActivityLogDataSet("", "", "", Nothing, Nothing, False, False, "") : Dim ActivityLogXML As String = m_TaskViewer.ActivityLogPath + StringTable.GetTableText062()
                If File.Exists(ActivityLogXML) Then ActivtyLogDs.DS().ReadXml(ActivityLogXML)
                Dim dr As DataRow
                Dim dt As DataTable = ActivtyLogDs.DS().Tables(StringTable.GetTableText063())
                dr = dt.Rows(0)
                Dim DestinationUserName As String = CStr(IIf(dr(StringTable.GetTableText168()) Is DBNull.Value, "", dr(StringTable.GetTableText168())))
                Me.txtDestinationUser.Text = DestinationUserName
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub UpdateCurrentPage()
        ' Clearing and adding tabs changes the selection, so tab events are muted until the
        ' rebuild is finished.
        DisableTabControlEvents = True
        If Not m_TaskViewer Is Nothing AndAlso Not CurrentTaskBrowser Is Nothing Then
            TaskActivityPageContainer.TabPages.Clear()

            m_TaskViewer.TaskName = CurrentTaskBrowser.TaskName
            m_TaskViewer.TaskType = CurrentTaskBrowser.TaskType
            For Each item As Object In m_TaskViewer.TaskActivityPages
                ' Items that are not ActivityPage objects are skipped without a tab.
                If Not item Is Nothing AndAlso TypeOf item Is ActivityPage Then
                    Dim PageItem As ActivityPage = CType(item, ActivityPage)
                    PageItem.View.dockStyle = DockStyle.Fill
                    ' The tab caption is the page's PageViewName, which SetCurrentTaskInfo later
                    ' compares through ctab.Text.
                    Dim ctab As New TabPage(PageItem.PageViewName)
                    ctab.Controls.Add(PageItem)

                    ctab.ToolTipText = PageItem.Description
                    TaskActivityPageContainer.TabPages.Add(ctab)
                End If
            Next


            If TaskActivityPageContainer.TabPages.Count > 0 Then
                TaskActivityPageContainer.TabPages(0).Select()
            End If
        End If
        DisableTabControlEvents = False

    End Sub

    ''' <summary>
    ''' Clears every page's IsLoaded flag, so after moving to another task each tab reloads its
    ''' content when it is next selected.
    ''' </summary>
    Private Sub InitializeActivityPages()
        For Each ctab As TabPage In TaskActivityPageContainer.TabPages
            Dim TaskActivityPage As ActivityPage = CType(ctab.Controls(0), ActivityPage)
            TaskActivityPage.IsLoaded = False
        Next
    End Sub

    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        ' Every user tab change loads the newly selected page, unless a rebuild is in progress.
        If Not DisableTabControlEvents Then SetCurrentTaskInfo()
    End Sub

    '<Summary>
    'This function moves to next activity log page.
    '</Summary>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' The order matters: the context moves first, the new task's details reach the viewer,
        ' pages are marked unloaded, and only then is the current tab loaded. The tabs and their
        ' pages are reused, not rebuilt.
        CurrentTaskBrowser.DoNext()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        TabPageLoaded = True
        SetTaskViewerInfo()
        InitializeActivityPages()
        SetCurrentTaskInfo()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        CurrentTaskBrowser.DoPrevious()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        TabPageLoaded = True
        SetTaskViewerInfo()
        InitializeActivityPages()
        SetCurrentTaskInfo()
        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    '<Summary>
    'Exports the activity log of the selected page to the chosen folder.
    '</Summary>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If ExportManager.IsExportEnabled() Then

            ' The options form is told whether exactly 9 tabs are present.
            ExportCriteria = New ExportOptionsForm(TaskActivityPageContainer.TabPages.Count = 9)
            If ExportCriteria.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Environment.CurrentDirectory = AppDataPaths.GetPhysicalApplicationPath()
                ' The export folder is the chosen path joined with the task name, a separator
                ' string, the current time in the log timestamp format and a suffix string.
                ExportCriteria.FolderPath = Path.Combine(ExportCriteria.ExportPathTextBox.Text, txtTaskName.Text & StringTable.DecodeAt80Len2() & Date.Now.ToString(AppDataPaths.LogTimeStamp()) & StringTable.DecodeAt51268Len10())
                If TaskActivityPageContainer.TabPages.Count > 0 Then
                    Dim ctab As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
                    If Not ctab Is Nothing Then
                        Dim TaskActivityPage As ActivityPage = CType(ctab.Controls(0), ActivityPage)
                        ' The export itself runs through the reporter: Handles_Update gets the
                        ' save event name and calls btnSave_Onclick with this page.
                        processStatusUpdater.StatusChanged(Me, StringTable.SaveEventName(), TaskActivityPage)
                    End If
                End If

            End If
        End If

    End Sub

    Private Sub OpenLogFolderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        ' The folder is opened only when the prompt returns True.
        If ExportManager.PromptForActivityLogFolderDisplay() Then
            ExportManager.OpenLogFolder()
        End If
    End Sub

End Class
End Namespace
