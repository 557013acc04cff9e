' Shows one activity-log record: header text boxes filled from the controller in ActivityManager,
' plus one tab per page from the viewer in ActivityViewManager. Each page's grid is filled only
' when its tab is first shown. Loading and saving go through processStatusUpdater, whose
' ProcessStart event sends each job by process name to LoadActivity or SaveActivityToHTML. Next
' and Previous move the controller, refresh the header, mark every page unloaded and reload only
' the selected one. The header and tabs are built on first activation, or at once when a viewer is
' assigned after that.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI

Namespace SharePointConnection
Public Class ActivityLogDialog

#Region "Private Members"

    ''' <summary>
    ''' WithEvents lets processStatusUpdater_ProcessStart and processStatusUpdater_ProcessCancel
    ''' handle this updater; the constructor and the ActivityViewer setter subscribe it to the
    ''' viewer's FormBase.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.UIThread)

    Private CurrentPageIndex As Int32
    Private CurrentTab As Int32
    ''' <summary>
    ''' Set on first activation so OnActivated builds the form only once; the ActivityViewer setter
    ''' also reads it to decide whether it must rebuild the form itself.
    ''' </summary>
    Private headerProcessed As Boolean = False
    ''' <summary>
    ''' True while ProcessTabs clears and refills the tabs, so the SelectedIndexChanged events this
    ''' raises do not call Navigate on a half-built tab set.
    ''' </summary>
    Private ChangingTab As Boolean = False
    ''' <summary>
    ''' PageViewName of the page last loaded or saved; ProcessCancel passes it to CancelLoad.
    ''' </summary>
    Private ActivityOutputFilePath As String

#End Region

#Region "Private Methods and Event Handlers"

    ''' <summary>
    ''' Receives what Navigate and SaveButton_Click1 pass to StartProcess; e.ProcessStartInfo is the
    ''' GridContainer given there, and any other process name is ignored.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Me.Refresh()
        Me.processStatusUpdater.CanCancel = False
        Dim currentProcess As String = e.ProcessName

        Select Case currentProcess

            Case Constants.LoadActivityProcess
                ' Direct call..
                LoadActivity(e.ProcessStartInfo)

            Case Constants.SaveAsHTMLActivityProcess
                ' direct call..
                SaveActivityToHTML(e.ProcessStartInfo)

        End Select

    End Sub

    ''' <summary>
    ''' Whether the cancel goes ahead is left to the viewer, which is told which page path was being
    ''' worked on.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        ' notify the activity manager

        e.Cancel = Me.ActivityViewManager.CancelLoad(ActivityOutputFilePath)

    End Sub

    ''' <summary>
    ''' Swapping the viewer repeats the constructor's wiring; if the form has already been
    ''' activated, OnActivated will not rebuild again, so the header and tabs are rebuilt here.
    ''' </summary>
    Public WriteOnly Property ActivityViewer() As AppEnvironmentHost.IActivityLogViewer
        Set(ByVal Value As AppEnvironmentHost.IActivityLogViewer)
            Me.ActivityViewManager = Value
            Me.ActivityViewBase = CType(Me.ActivityViewManager, AppEnvironmentHost.FormBase)
            Me.ActivityViewBase.Subscribe(processStatusUpdater)
            Me.SaveButton.Visible = Me.ActivityViewBase.CanSaveAs()
            Me.OpenLogFolderButton.Visible = Me.ActivityViewBase.CanBrowseLogFolder()

            If Me.headerProcessed = True Then
                Me.ProcessHeader()
                ' Now we can fill the activities..
                Me.ProcessTabs()
                Me.Refresh()
                Me.Navigate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Refresh repaints the label at once, so the new text shows even while the UI thread stays
    ''' busy.
    ''' </summary>
    Public Property BannerText() As String
        Get
            Return Me.BannerLabel.Text
        End Get
        Set(ByVal Value As String)
            Me.BannerLabel.Text = Value
            Me.BannerLabel.Refresh()
        End Set
    End Property

    ''' <summary>
    ''' Only the first activation does any work; later activations skip the whole body.
    ''' </summary>
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Changed to handle Alt+Tab and clicking the task bar icon..
        ' Otherwise, screen enters freeze mode...

        If Me.headerProcessed = False Then
            Me.headerProcessed = True
            MyBase.OnActivated(e)
            Me.Refresh()
            Me.ProcessHeader()
            Me.Select()
            ' Without a viewer the tabs wait until the ActivityViewer setter supplies one.
            If Not Me.ActivityViewManager Is Nothing Then
                Me.ProcessTabs()
                Me.Refresh()
                Me.Navigate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads the selected tab's grid if it has not been loaded for the current record; it is called
    ''' on tab change, after Next or Previous, and after the form is built.
    ''' </summary>
    Private Sub Navigate()

        If Me.TaskActivityPageContainer.TabPages.Count > 0 Then
            Dim currentTabpage As TabPage = Me.TaskActivityPageContainer.TabPages(Me.TaskActivityPageContainer.SelectedIndex)
            If Not currentTabpage Is Nothing Then


                ' Controls(0) is the GridContainer that ProcessTabs placed on the tab.
                Dim tmppage As WizardFramework.GridContainer = CType(currentTabpage.Controls(0), WizardFramework.GridContainer)

                Me.cmdNext.Enabled = Me.ActivityManager.CanMoveNext()
                Me.cmdPrevious.Enabled = Me.ActivityManager.CanMovePrevious()

                Me.Refresh()

                If tmppage.IsLoaded = False Then

                    Me.processStatusUpdater.CanCancel = False
                    ' Runs LoadActivity for this page through the ProcessStart handler.
                    Me.processStatusUpdater.StartProcess(Me, Constants.LoadActivityProcess, tmppage)
                    ' While the navigator reports Unlock as False, the tab control is disabled so
                    ' other pages cannot be picked.
                    Me.TaskActivityPageContainer.Enabled = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).Unlock

                    currentTabpage.ToolTipText = tmppage.Description
                    ' The page is marked loaded even when Unlock was False and LoadActivity
                    ' skipped Load, so it is not retried until InvalidateActivities clears the
                    ' flag.
                    tmppage.IsLoaded = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Initialize always runs for the page, but Load runs only when the navigator is unlocked.
    ''' </summary>
    Private Sub LoadActivity(ByVal pageInfo As WizardFramework.GridContainer)
        Me.ActivityOutputFilePath = pageInfo.PageViewName
        Me.ActivityViewManager.Initialize(pageInfo.PageViewName)
        If CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).Unlock = True Then
            Me.ActivityViewManager.Load(pageInfo.PageViewName)
        End If
    End Sub

    ''' <summary>
    ''' Writes the page to the file name picked in SaveButton_Click1.
    ''' </summary>
    Private Sub SaveActivityToHTML(ByVal pageInfo As WizardFramework.GridContainer)
        Me.ActivityOutputFilePath = pageInfo.PageViewName
        ' Call the baseclass function because the HTML class does not have the overload..
        Me.ActivityViewBase.Serialize(pageInfo.PageViewName, ActivitySaveFileDialog.FileName)
    End Sub

    ''' <summary>
    ''' Copies the record's fields from the controller through its IActivityLogRecord and
    ''' IActivityLogNavigator interfaces; the controller must implement both, or CType throws
    ''' InvalidCastException.
    ''' </summary>
    Private Sub ProcessHeader()

        If Not Me.ActivityManager Is Nothing Then
            Me.txtTaskName.Text = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogRecord).TaskName
            Me.txtStartTime.Text = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).StartTime
            Me.txtEndTime.Text = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).EndTime
            Me.txtElapsedTime.Text = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).ElapsedTime
            Me.txtRemarks.Text = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).Remarks
            Me.cmdNext.Enabled = Me.ActivityManager.CanMoveNext()
            Me.cmdPrevious.Enabled = Me.ActivityManager.CanMovePrevious()

            ' Also Set the ActivityViewer's TaskName and Task Type
            Me.ActivityViewManager.TaskName = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogRecord).TaskName
            Me.ActivityViewManager.TaskType = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogRecord).TaskType
            ' Sends the task name, type and log path to the viewer, so its later loads and saves
            ' use the record now shown.
            Me.ActivityViewManager.ActivityLogPath = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogNavigator).ActivityLogPath

            ' Now mark the current activity as 'read'
            Me.ActivityManager.SetFlagAsRead()

        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the tabs from TaskActivityPages, one per GridContainer, titled with its
    ''' PageViewName; Nothing or other item types are skipped. For example, three containers and one
    ''' Nothing give three tabs.
    ''' </summary>
    Private Sub ProcessTabs()

        Me.ChangingTab = True
        If Not Me.ActivityViewManager Is Nothing Then
            If Not Me.ActivityManager Is Nothing Then
                Me.TaskActivityPageContainer.TabPages.Clear()

                ' Set the Task Name and Task Type for the ActivityViewer
                Me.ActivityViewManager.TaskName = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogRecord).TaskName
                Me.ActivityViewManager.TaskType = CType(Me.ActivityManager, AppEnvironmentHost.IActivityLogRecord).TaskType

                Dim table As System.Collections.IEnumerator
                table = Me.ActivityViewManager.TaskActivityPages.GetEnumerator

                While table.MoveNext

                    If Not table.Current Is Nothing AndAlso TypeOf table.Current Is WizardFramework.GridContainer Then
                        Dim item As WizardFramework.GridContainer
                        item = CType(table.Current, WizardFramework.GridContainer)

                        ' Fill makes the view resize with its tab page.
                        item.View.Dock = System.Windows.Forms.DockStyle.Fill

                        ' Add the VIEW to the Tabpage control which is in the Tab for this item
                        Dim tmppage As New System.Windows.Forms.TabPage(item.PageViewName)
                        tmppage.Controls.Add(item)
                        tmppage.ToolTipText = item.Description
                        Me.TaskActivityPageContainer.TabPages.Add(tmppage)
                    End If

                End While
                If Me.TaskActivityPageContainer.TabPages.Count > 0 Then
                    Me.TaskActivityPageContainer.TabPages(0).Select()

                End If
            End If
        End If
        Me.ChangingTab = False


    End Sub

    ''' <summary>
    ''' Called after the controller moves to another record, so every page's grid is reloaded when
    ''' its tab is next shown.
    ''' </summary>
    Private Sub InvalidateActivities()
        For Each activityTab As TabPage In Me.TaskActivityPageContainer.TabPages
            Dim viewPage As WizardFramework.GridContainer = DirectCast(activityTab.Controls(0), WizardFramework.GridContainer)
            viewPage.IsLoaded = False
        Next
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        If Me.ChangingTab = False Then
            Me.Navigate()
        End If
    End Sub

    ''' <summary>
    ''' The controller moves first, so the header and the reloaded page show the new record; the
    ''' wait cursor covers only the header refresh and the reload.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        Me.ActivityManager.DoNext()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.ProcessHeader()
        Me.InvalidateActivities()
        Me.Navigate()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same order as cmdNext_Click, moving back one record.
    ''' </summary>
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        Me.ActivityManager.DoPrevious()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.ProcessHeader()
        Me.InvalidateActivities()
        Me.Navigate()
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Saves only the selected tab, and only if the viewer supports Save As.
    ''' </summary>
    Private Sub SaveButton_Click1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' The current tab is saved, since it is in display..

        If Me.ActivityViewBase.CanSaveAs() = True Then

            If Me.ActivitySaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                ' reset the directory to the current directory of the application..
                System.Environment.CurrentDirectory = AppEnvironmentHost.CredentialLookup.DirectoryPath()

                ' directly handle here..

                If Me.TaskActivityPageContainer.TabPages.Count > 0 Then

                    Dim currentTabpage As TabPage = Me.TaskActivityPageContainer.TabPages(Me.TaskActivityPageContainer.SelectedIndex)
                    If Not currentTabpage Is Nothing Then

                        Dim activitypage As WizardFramework.GridContainer = CType(currentTabpage.Controls(0), WizardFramework.GridContainer)

                        Me.processStatusUpdater.StartProcess(Me, Constants.SaveAsHTMLActivityProcess, activitypage)

                    End If
                End If


            End If
        End If


    End Sub

    ''' <summary>
    ''' The button is hidden when the viewer cannot browse folders, but it is checked again here
    ''' before browsing.
    ''' </summary>
    Private Sub OpenLogFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click

        ' Now, open the log folder path to view all the logs

        If Me.ActivityViewBase.CanBrowseLogFolder() = True Then
            Me.ActivityViewBase.BrowseLogFolder()
        End If


    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' InitializeComponent must run first, because the buttons are used below. The viewer must be
    ''' non-null and derive from FormBase, or the CType or Subscribe call fails.
    ''' </summary>
    Public Sub New(ByVal activitymanage As AppEnvironmentHost.IActivityLogController, ByVal activityviewmanage As AppEnvironmentHost.IActivityLogViewer)
        ' Initialize the controls
        Me.InitializeComponent()

        ' init...

        Me.ActivityManager = activitymanage

        ' assign and ensure its not nothing..
        Me.ActivityViewManager = activityviewmanage
        Me.ActivityViewBase = CType(Me.ActivityViewManager, AppEnvironmentHost.FormBase)
        Me.ActivityViewBase.Subscribe(Me.processStatusUpdater)

        ' Visibility of SAVE button depends on the instance of the class which implements
        ' IActivityLogViewer
        Me.SaveButton.Visible = Me.ActivityViewBase.CanSaveAs()

        ' Visibility of 'Open Log Folder' button depends on the instance of the class which implements
        ' IActivityLogViewer
        Me.OpenLogFolderButton.Visible = Me.ActivityViewBase.CanBrowseLogFolder()

    End Sub

#End Region

End Class
End Namespace
