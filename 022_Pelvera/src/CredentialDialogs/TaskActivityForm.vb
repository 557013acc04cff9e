' Shows one task's details (name, times, remarks, user) from an ITaskNavigator, and one tab per
' ActivityPage from an IActivityViewer. Each page's content is loaded only when its tab is first
' selected. Page loads and saves are started through ProcessStatusUpdater.StartProcess, which
' raises ProcessStart; its handler picks the work by process name and sends grid work to the
' form's thread. Setup runs on the first activation, and the ActivityViewer setter repeats it when
' a viewer arrives after that. Next and Previous move the navigator, redisplay the task and clear
' every page's loaded flag so pages load again for the new task.
Imports Pelvera.Windows.Application.UI

Namespace CredentialDialogs
Public Class TaskActivityForm
    Inherits Form

    ''Signifies the ActivitylogList
    Private activityTaskListSource As ITaskNavigator
    Private activityViewerSource As IActivityViewer
    ''' <summary>
    ''' Always the same object as activityViewerSource, cast to IViewerController; the constructor
    ''' and the ActivityViewer setter assign both together, and CType throws InvalidCastException if
    ''' the viewer lacks that interface.
    ''' </summary>
    Private activityViewContentAccessors As CredentialHelpers.IViewerController

    ''' <summary>
    ''' Declared WithEvents so the ProcessStart and ProcessCancel handlers below are wired; the
    ''' viewer also receives it through SetProcessStatusUpdater.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.WorkerThread)

    ''' <summary>
    ''' Name of the page most recently handed to load or serialize; ProcessCancel passes it to the
    ''' viewer to say which load to stop.
    ''' </summary>
    Private strLastPageLoaded As String

    ''' <summary>
    ''' ProcessStartInfo carries the ActivityPage given as the third argument of StartProcess; a
    ''' process name other than the two handled here does nothing.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' (Raised on the status dialog's worker: the paint runs on the form's thread.)
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf Me.Refresh)) Else Me.Refresh()
        processStatusUpdater.CanCancel = False

        Select Case e.ProcessName
            Case "LoadTaskActivityPage" : LoadTaskActivityPage(CType(e.ProcessStartInfo, ActivityPage))
            Case "SerializeTaskActivityPage" : SerializeTaskActivityPage(CType(e.ProcessStartInfo, ActivityPage))
        End Select

    End Sub

    ''' <summary>
    ''' The cancel outcome is whatever the viewer's CancelLoad reports for the last page named in
    ''' strLastPageLoaded.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        Dim pageViewName As String
        pageViewName = strLastPageLoaded
        e.Cancel = activityViewerSource.CancelLoad(pageViewName)
    End Sub

    'Sets the ActivityViewer
    Public WriteOnly Property ActivityViewer() As IActivityViewer
        Set(ByVal Value As IActivityViewer)
            activityViewerSource = Value
            activityViewContentAccessors = CType(activityViewerSource, CredentialHelpers.IViewerController)
            activityViewContentAccessors.SetProcessStatusUpdater(processStatusUpdater)
            SaveButton.Visible = activityViewContentAccessors.HasSerializeSupport()
            OpenLogFolderButton.Visible = activityViewContentAccessors.HasActivityOpenLogFolderSupport()
            ' OnActivated builds the form only once, so a viewer set after that point needs the
            ' same rebuild here: master data, fresh tabs, then a load of the selected tab.
            If WasActivated Then
                DisplayTaskMasterData()
                DisplayTaskActivityPages()
                Me.Refresh()
                CurrentTaskActivityPageChanged()
            End If
        End Set
    End Property

    ''Sets the value of BannerLabel
    Public Property BannerText() As String
        Get
            Return BannerLabel.Text
        End Get
        Set(ByVal Value As String)
            ' store the text
            BannerLabel.Text = Value
            ' Refresh repaints the label at once, so new text appears without waiting for the next
            ' paint.
            BannerLabel.Refresh()
        End Set
    End Property

    ''Overrides OnActivated
    Private WasActivated As Boolean = False
    ''' <summary>
    ''' All setup runs on the first activation only. Activated is raised on every activation.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        MyBase.OnActivated(e)
        ' Guard keeps the setup below to the first activation; later activations only run the base
        ' handler.
        If Not WasActivated Then
            WasActivated = True

            ' redraw the form
            Me.Refresh()

            DisplayTaskMasterData()

            Me.Select()

            ' Tabs are built only when a viewer exists; otherwise the tab strip stays empty until
            ' the ActivityViewer setter supplies one.
            If (activityViewerSource IsNot Nothing) Then
                DisplayTaskActivityPages()
                Me.Refresh()

                CurrentTaskActivityPageChanged()
            End If

        End If
    End Sub

    Private Sub CurrentTaskActivityPageChanged()
        ' With no tabs SelectedIndex is -1, so the index below would fail; the guard skips the
        ' whole update.
        If TaskActivityPageContainer.TabPages.Count > 0 Then
            Dim SelectedTabPage As TabPage
            SelectedTabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
            If Not SelectedTabPage Is Nothing Then
                ' Each tab holds exactly one control, the ActivityPage added by
                ' DisplayTaskActivityPages, which Controls(0) relies on.
                Dim taskPage As ActivityPage = CType(SelectedTabPage.Controls(0), ActivityPage)

                'Enables/Disables the ActitityLog next or previous buttons based of CanMoveNext() and CanMovePrevious() of activityLog
                cmdNext.Enabled = activityTaskListSource.CanMoveNext()
                cmdPrevious.Enabled = activityTaskListSource.CanMovePrevious()
                Refresh()

                ' Lazy load: only a page whose IsLoaded is False is loaded, and setting it True
                ' afterwards stops reloads when the tab is revisited, until
                ' SetPageControlsInvisible clears the flags.
                If taskPage.IsLoaded = False Then
                    processStatusUpdater.CanCancel = False
                    processStatusUpdater.StartProcess(Me, "LoadTaskActivityPage", taskPage)
                    ' The tab strip is enabled only when the navigator reports Unlock, the same
                    ' flag that decides in LoadTaskActivityPage whether data is loaded.
                    TaskActivityPageContainer.Enabled = activityTaskListSource.Unlock
                    SelectedTabPage.ToolTipText = taskPage.Description
                    taskPage.IsLoaded = True
                End If
            End If
        End If
    End Sub


    Private Sub LoadTaskActivityPage(ByVal taskPage As ActivityPage)
        ' Recorded before loading starts, so a cancel raised during the load names this page.
        strLastPageLoaded = taskPage.PageViewName
        ' Initialize rebuilds the page's grid: on the form's thread (this runs on the status dialog's worker).
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of String)(AddressOf activityViewerSource.Initialize), taskPage.PageViewName)
        Else
            activityViewerSource.Initialize(taskPage.PageViewName)
        End If
        ' Without Unlock the page is only initialized and shows no data.
        If activityTaskListSource.Unlock Then
            activityViewerSource.Load(taskPage.PageViewName)
        End If
    End Sub

    Private Sub SerializeTaskActivityPage(ByVal taskPage As ActivityPage)
        strLastPageLoaded = taskPage.PageViewName
        ' Writes to the file chosen in ActivitySaveFileDialog, which SaveButton_Click requires to
        ' have returned OK before starting this process.
        activityViewContentAccessors.Serialize(taskPage.PageViewName, ActivitySaveFileDialog.FileName)
    End Sub

    'Displays TaskMaster Data like StartTime,EndTime,Remarks, etc
    Private Sub DisplayTaskMasterData()
        ' Without a navigator nothing is shown or changed.
        If Not (activityTaskListSource Is Nothing) Then
            txtTaskName.Text = activityTaskListSource.TaskName
            txtStartTime.Text = activityTaskListSource.StartTime
            txtEndTime.Text = activityTaskListSource.EndTime
            txtElapsedTime.Text = activityTaskListSource.ElapsedTime
            txtRemarks.Text = activityTaskListSource.Remarks
            txtDestinationUser.Text = activityTaskListSource.DomainUserName

            cmdNext.Enabled = activityTaskListSource.CanMoveNext()
            cmdPrevious.Enabled = activityTaskListSource.CanMovePrevious()

            ' Task identity and log path go into the viewer before any page of this task is
            ' loaded.
            activityViewerSource.TaskName = activityTaskListSource.TaskName
            activityViewerSource.TaskType = activityTaskListSource.TaskType
            activityViewerSource.ActivityLogPath = activityTaskListSource.ActivityLogPath

            ' The task is marked read each time it is displayed, including after every Next or
            ' Previous.
            activityTaskListSource.SetFlagAsRead()

        End If
    End Sub

    Private Sub DisplayTaskActivityPages()
        ' Raised while tabs are cleared and re-added so SelectedIndexChanged starts no loads on
        ' the half-built strip; callers load the selected page themselves afterwards.
        IsRefreshingContainer = True
        If Not (activityViewerSource Is Nothing) AndAlso Not (activityTaskListSource Is Nothing) Then
            TaskActivityPageContainer.TabPages.Clear()

            activityViewerSource.TaskName = activityTaskListSource.TaskName
            activityViewerSource.TaskType = activityTaskListSource.TaskType
            Dim ActivityTabPage As TabPage
            Dim SourceActivityPage As ActivityPage
            Dim SourceActivityPageEnumerator As IEnumerator = activityViewerSource.TaskActivityPages.GetEnumerator()
            While SourceActivityPageEnumerator.MoveNext()
                ' Items that are Nothing or not an ActivityPage are skipped, so there may be fewer
                ' tabs than enumerated items.
                If SourceActivityPageEnumerator.Current IsNot Nothing AndAlso TypeOf SourceActivityPageEnumerator.Current Is ActivityPage Then
                    SourceActivityPage = CType(SourceActivityPageEnumerator.Current, ActivityPage)
                    SourceActivityPage.View.Dock = DockStyle.Fill
                    ActivityTabPage = New TabPage(SourceActivityPage.PageViewName)
                    ActivityTabPage.Controls.Add(SourceActivityPage)
                    ActivityTabPage.ToolTipText = SourceActivityPage.Description
                    TaskActivityPageContainer.TabPages.Add(ActivityTabPage)
                End If
            End While
            If TaskActivityPageContainer.TabPages.Count > 0 Then
                TaskActivityPageContainer.TabPages(0).Select()
            End If
        End If

        IsRefreshingContainer = False
    End Sub

    ' setting IsLoaded to False
    Private Sub SetPageControlsInvisible()
        ' Clears every page's loaded flag after the task changes, so the selected tab reloads now
        ' and each other tab reloads when next selected.
        Dim DestinationActivityTabPage As TabPage
        Dim ActivityTab As ActivityPage
        For Each DestinationActivityTabPage In TaskActivityPageContainer.TabPages
            ActivityTab = CType(DestinationActivityTabPage.Controls(0), ActivityPage)
            ActivityTab.IsLoaded = False
        Next DestinationActivityTabPage

    End Sub

    ''' <summary>
    ''' Set only by DisplayTaskActivityPages for the span of its rebuild.
    ''' </summary>
    Dim IsRefreshingContainer As Boolean = False

    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        If Not IsRefreshingContainer Then
            CurrentTaskActivityPageChanged()
        End If
    End Sub

    ''Moves to the next task activity
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' The navigator moves first so DisplayTaskMasterData reads the new task.
        activityTaskListSource.DoNext()
        ' Wait cursor covers the redisplay and the reload of the selected page.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        DisplayTaskMasterData()
        SetPageControlsInvisible()
        CurrentTaskActivityPageChanged()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    'Moves to the previous task activity
    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        ' Same sequence as cmdNext_Click, moving backward.
        activityTaskListSource.DoPrevious()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        DisplayTaskMasterData()
        SetPageControlsInvisible()
        CurrentTaskActivityPageChanged()

        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''Saves the selected activity page to a file
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click

        If (activityViewContentAccessors.HasSerializeSupport()) Then
            If ActivitySaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' The current directory is reset to the application's path after the dialog, since
                ' a file dialog can change it.
                Environment.CurrentDirectory = CredentialHelpers.AppPaths.CurrentDirectory()
                If (TaskActivityPageContainer.TabPages.Count > 0) Then


                    ' Only the selected tab's page is saved.
                    Dim DestinationActivityTabPage As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)

                    If Not (DestinationActivityTabPage Is Nothing) Then
                        Dim SelectedActivityPage As ActivityPage
                        SelectedActivityPage = CType(DestinationActivityTabPage.Controls(0), ActivityPage)

                        ' Saving runs through the status updater, reaching
                        ' SerializeTaskActivityPage via ProcessStart.
                        processStatusUpdater.StartProcess(Me, "SerializeTaskActivityPage", SelectedActivityPage)


                    End If
                End If
            End If

        End If
    End Sub

    ''Opens The Log Folder
    Private Sub OpenLogFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        ' Checks support again although the button is hidden without it.
        If activityViewContentAccessors.HasActivityOpenLogFolderSupport() Then
            activityViewContentAccessors.OpenActivityLogFolder()
        End If
    End Sub

    ''' <summary>
    ''' No tabs or task data are shown here; that waits for the first activation, when the form is
    ''' on screen.
    ''' </summary>
    Public Sub New(ByVal TaskActivities As ITaskNavigator, ByVal TaskViewer As IActivityViewer)
        MyBase.New()

        InitializeComponent()

        activityTaskListSource = TaskActivities

        activityViewerSource = TaskViewer

        ' Same cast as in the ActivityViewer setter: the viewer must also implement
        ' IViewerController.
        activityViewContentAccessors = CType(activityViewerSource, CredentialHelpers.IViewerController)

        activityViewContentAccessors.SetProcessStatusUpdater(processStatusUpdater)

        ' The ActivityViewer setter sets the button visibility again for a new viewer.
        SaveButton.Visible = activityViewContentAccessors.HasSerializeSupport()

        'If ActivityViewer has OpenActivityLogFolder Support then OpenLogFolderButton is shown
        OpenLogFolderButton.Visible = activityViewContentAccessors.HasActivityOpenLogFolderSupport()


    End Sub

End Class
End Namespace
