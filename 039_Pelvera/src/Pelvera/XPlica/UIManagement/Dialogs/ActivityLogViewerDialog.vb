' Shows the activity log of one task at a time in a dialog. A controller supplies the header
' fields and moves between tasks, while a viewer supplies one page view per tab and loads or saves
' each page's content. Pages load lazily: only the selected tab is loaded, through the shared
' ProcessStatusUpdater, whose ProcessStart handler dispatches on the names "Load" and "Save" that
' are passed to StartProcess. The first activation, or setting ActivityViewer after it, fills the
' header, builds the tabs and loads the selected page. Next and Previous repeat that sequence
' after marking every page stale.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.XPlica.Controls
Imports System.Windows.Forms

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class ActivityLogViewerDialog
    ''' <summary>
    ''' Declared WithEvents so the ProcessStart and ProcessCancel handlers below bind to it; the
    ''' same instance is handed to the viewer through SetProcessStatusUpdater.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True)
    Private totalProcessCount As Integer
    Private startProcessIndex As Integer

#Region "Process Status Updater"

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' Raised on the status dialog's worker: the paint runs on the window's thread.
        If Me.InvokeRequired Then Me.Invoke(New MethodInvoker(AddressOf Me.Refresh)) Else Me.Refresh()
        ' Cancelling stays disabled while either a load or a save runs.
        processStatusUpdater.CanCancel = False

        ' Process names other than "Load" and "Save" fall through and do nothing.
        Select Case e.ProcessName
            Case "Load"
                LoadTaskActivityPage(e.ProcessStartInfo)
            Case "Save"
                SaveTaskActivityPage(e.ProcessStartInfo)
        End Select
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Whether the cancel goes ahead is the viewer's answer for the page named in
        ' _pageViewName, which the load and save steps record before they start work.
        e.Cancel = _activityViewer.CancelLoad(_pageViewName)
    End Sub

#End Region

#Region "Property"

    Private _activityViewer As ITaskActivityViewer
    Private isActivated As Boolean = False

    ''' <summary>
    ''' Repeats the constructor's wiring for the new viewer. The value must derive from
    ''' TaskActivityViewerBase, or the CType cast throws. Before the first activation, only the
    ''' wiring happens, and OnActivated does the loading; after it, the header, tabs and selected
    ''' page are reloaded at once.
    ''' </summary>
    WriteOnly Property ActivityViewer() As ITaskActivityViewer
        Set(ByVal value As ITaskActivityViewer)
            Me._activityViewer = value
            _viewerBase = CType(_activityViewer, TaskActivityViewerBase)
            _viewerBase.SetProcessStatusUpdater(processStatusUpdater)
            Me.SaveButton.Visible = _viewerBase.CanSerialize
            Me.OpenLogFolderButton.Visible = _viewerBase.CanOpenLogFolder
            If Me.isActivated Then
                Me.LoadTaskActivity()
                LoadTaskActivityPages()
                Me.Refresh()
                LoadSelectedTaskActivityPage()
            End If
        End Set
    End Property

#End Region

#Region "Dialog Method"

    Property BannerText() As String
        Get
            Return Me.BannerLabel.Text
        End Get
        Set(ByVal Value As String)
            Me.BannerLabel.Text = Value
            ' Repaints the label right away, so new text shows even while the window's thread is
            ' busy.
            BannerLabel.Refresh()
        End Set
    End Property

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Activated fires each time the form regains focus; the flag limits loading, and the call
        ' to the base handler, to the first activation.
        If Not Me.isActivated Then
            Me.isActivated = True
            MyBase.OnActivated(e)
            Me.Refresh()
            Me.LoadTaskActivity()
            Me.Select()
            ' Tabs and page content need a viewer; without one, only the header is filled.
            If Not Me._activityViewer Is Nothing Then
                LoadTaskActivityPages()
                Me.Refresh()
                LoadSelectedTaskActivityPage()
            End If
        End If
    End Sub

#End Region

#Region "Load"

    ''' <summary>
    ''' The tab's first control must be the IActivityPageView that LoadTaskActivityPages added. The
    ''' Next and Previous buttons follow the controller's position, and a page already marked loaded
    ''' is shown without reloading.
    ''' </summary>
    Private Sub LoadSelectedTaskActivityPage()
        If Me.TaskActivityPageContainer.TabPages.Count > 0 Then
            Dim selectedTabPage As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
            If Not selectedTabPage Is Nothing Then
                Dim pageView As IActivityPageView = DirectCast(selectedTabPage.Controls(0), IActivityPageView)
                cmdNext.Enabled = _activityController.CanMoveNext
                cmdPrevious.Enabled = _activityController.CanMovePrevious
                Me.Refresh()
                If Not pageView.IsLoaded Then
                    processStatusUpdater.CanCancel = False
                    processStatusUpdater.StartProcess(Me, "Load", pageView)
                    ' When the controller reports Unlock as False, the whole tab control is
                    ' disabled, and LoadTaskActivityPage skips the viewer's Load, so only
                    ' Initialize runs.
                    Me.TaskActivityPageContainer.Enabled = _activityController.Unlock
                    selectedTabPage.ToolTipText = pageView.Description
                    ' The page is marked loaded once the Load process has been started, so
                    ' switching back to its tab does not load it again until
                    ' ReloadTaskActivityPages clears the flag.
                    pageView.IsLoaded = True
                End If
            End If
        End If
    End Sub

    Private Sub LoadTaskActivityPage(ByVal pageView As IActivityPageView)
        _pageViewName = pageView.PageViewName
        ' Initialize rebuilds the page's grid: on the window's thread (this runs on the status dialog's worker).
        If Me.InvokeRequired Then
            ' Control.Invoke waits until Initialize has finished on the window's thread, so the
            ' grid is rebuilt before Load below starts filling it.
            Me.Invoke(New Action(Of String)(AddressOf _activityViewer.Initialize), pageView.PageViewName)
        Else
            _activityViewer.Initialize(pageView.PageViewName)
        End If
        If _activityController.Unlock Then
            _activityViewer.Load(pageView.PageViewName)
        End If
    End Sub

    Private Sub SaveTaskActivityPage(ByVal pageView As IActivityPageView)
        Me._pageViewName = pageView.PageViewName
        ' The target file is the one the user confirmed in SaveButton_Click before the Save
        ' process started.
        _viewerBase.Serialize(pageView.PageViewName, Me.ActivitySaveFileDialog.FileName)
    End Sub

    Private _activityController As ITaskActivityController
    Private _pageViewName As String
    Private _viewerBase As TaskActivityViewerBase

    ''' <summary>
    ''' Does nothing without a controller. Otherwise it copies the task's header fields into the
    ''' text boxes, passes the task name, type and log path to the viewer, and marks the entry as
    ''' read, so each navigation step marks the newly shown task.
    ''' </summary>
    Private Sub LoadTaskActivity()
        If Not _activityController Is Nothing Then
            Me.txtTaskName.Text = _activityController.TaskName
            Me.txtStartTime.Text = _activityController.StartTime
            Me.txtEndTime.Text = _activityController.EndTime
            Me.txtElapsedTime.Text = _activityController.ElapsedTime
            Me.txtRemarks.Text = _activityController.Remarks
            cmdNext.Enabled = _activityController.CanMoveNext
            cmdPrevious.Enabled = _activityController.CanMovePrevious
            _activityViewer.TaskName = _activityController.TaskName
            _activityViewer.TaskType = _activityController.TaskType
            _activityViewer.ActivityLogPath = _activityController.ActivityLogPath
            _activityController.SetFlagAsRead()
        End If
    End Sub

    ''' <summary>
    ''' While set, SelectedIndexChanged events raised by rebuilding the tabs do not load a page; the
    ''' callers load the selected page themselves once the rebuild is done.
    ''' </summary>
    Private bSelectionByLoadTaskActivityPages As Boolean = False

    Private Sub LoadTaskActivityPages()
        bSelectionByLoadTaskActivityPages = True
        If Not _activityViewer Is Nothing AndAlso Not _activityController Is Nothing Then
            ' The tabs are rebuilt from scratch on every call, with each page view added as the
            ' only control of a new TabPage titled by its PageViewName.
            Me.TaskActivityPageContainer.TabPages.Clear()
            _activityViewer.TaskName = _activityController.TaskName
            _activityViewer.TaskType = _activityController.TaskType
            Dim e As System.Collections.IEnumerator = _activityViewer.TaskActivityPages.GetEnumerator
            While e.MoveNext
                ' Entries that are Nothing, or that are not IActivityPageView, are skipped.
                If Not e.Current Is Nothing AndAlso TypeOf e.Current Is IActivityPageView Then
                    Dim activityPage As IActivityPageView = CType(e.Current, IActivityPageView)
                    activityPage.View.Dock = DockStyle.Fill
                    Dim tabPage As New System.Windows.Forms.TabPage(activityPage.PageViewName)
                    tabPage.Controls.Add(activityPage)
                    tabPage.ToolTipText = activityPage.Description
                    ' String.Contains is case-sensitive, so only a task type holding "Inventory"
                    ' with that exact casing takes the Else branch. For example, a type containing
                    ' "Inventory" keeps "Server Inventory Report" but drops "Baseline", and any
                    ' other type does the reverse.
                    If (Not _activityViewer.TaskType.Contains("Inventory")) Then
                        If (Not (activityPage.PageViewName.Equals("Server Inventory Report") Or activityPage.PageViewName.Equals("Server Inventory Email Log"))) Then
                            Me.TaskActivityPageContainer.TabPages.Add(tabPage)
                        End If
                    Else
                        If (Not (activityPage.PageViewName.Equals("Comparison") Or
                               activityPage.PageViewName.Equals("Baseline") Or
                               activityPage.PageViewName.Equals("Audit Report") Or
                               activityPage.PageViewName.Equals("User Server Right") Or
                               activityPage.PageViewName.Equals("SymbolicLink Server Right") Or
                               activityPage.PageViewName.Equals("Group Server Right") Or
                               activityPage.PageViewName.Equals("Shared Resources"))) Then
                            Me.TaskActivityPageContainer.TabPages.Add(tabPage)
                        End If
                    End If

                End If
            End While
            ' Adding the first tab can change SelectedIndex; the flag set above keeps that from
            ' starting a load here.
            If Me.TaskActivityPageContainer.TabPages.Count > 0 Then
                Me.TaskActivityPageContainer.TabPages(0).Select()
            End If
        End If
        bSelectionByLoadTaskActivityPages = False
    End Sub

    ''' <summary>
    ''' Clears IsLoaded on every page view now shown as a tab, so the next selection reloads it for
    ''' the task the controller has just moved to.
    ''' </summary>
    Private Sub ReloadTaskActivityPages()
        For Each tabPage As TabPage In Me.TaskActivityPageContainer.TabPages
            CType(tabPage.Controls(0), IActivityPageView).IsLoaded = False
        Next
    End Sub

    Private Sub TaskActivityPageContainer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskActivityPageContainer.SelectedIndexChanged
        ' A tab the user selects is loaded on demand.
        If Not bSelectionByLoadTaskActivityPages Then
            LoadSelectedTaskActivityPage()
        End If
    End Sub

#End Region

#Region "Navigation"

    ''' <summary>
    ''' The controller moves first, then the header is refreshed, every page is marked stale, the
    ''' tab set is rebuilt for the task type, and only the visible page is reloaded.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        _activityController.DoNext()
        ' The wait cursor covers the reload steps, which follow the order given in the summary.
        Cursor.Current = Cursors.WaitCursor
        LoadTaskActivity()
        ReloadTaskActivityPages()
        LoadTaskActivityPages()
        LoadSelectedTaskActivityPage()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Mirrors cmdNext_Click with the controller moving back; the order of the reload steps is the
    ''' same.
    ''' </summary>
    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        _activityController.DoPrevious()
        Cursor.Current = Cursors.WaitCursor
        LoadTaskActivity()
        ReloadTaskActivityPages()
        LoadTaskActivityPages()
        LoadSelectedTaskActivityPage()
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Save"

    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        ' The button is hidden when the viewer cannot serialize, and this check guards the click
        ' as well.
        If _viewerBase.CanSerialize Then
            If Me.ActivitySaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                'Added to change the current directory to the save location of log files.
                System.Environment.CurrentDirectory = TaskManagerBase.CommonUserDataPath
                ' Only the selected tab is saved, and the save runs through the status updater
                ' under the process name "Save", like a load.
                If Me.TaskActivityPageContainer.TabPages.Count > 0 Then
                    Dim selectedTabPage As TabPage = TaskActivityPageContainer.TabPages(TaskActivityPageContainer.SelectedIndex)
                    If Not selectedTabPage Is Nothing Then
                        Dim pageView As IActivityPageView = DirectCast(selectedTabPage.Controls(0), IActivityPageView)
                        processStatusUpdater.StartProcess(Me, "Save", pageView)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "Open Log Folder"

    Private Sub OpenLogFolderButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenLogFolderButton.Click
        ' Guarded the same way as Save: the button is visible only when the viewer reports
        ' CanOpenLogFolder.
        If _viewerBase.CanOpenLogFolder Then
            _viewerBase.OpenActivityLogFolder()
        End If
    End Sub

#End Region

#Region "Constructor"

    ''' <summary>
    ''' activityViewer must derive from TaskActivityViewerBase. The Save and Open Log Folder buttons
    ''' are shown or hidden here, and again when ActivityViewer is set, from the viewer's capabilities.
    ''' </summary>
    Public Sub New(ByVal activityController As ITaskActivityController, ByVal activityViewer As ITaskActivityViewer)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' With no controller, LoadTaskActivity and LoadTaskActivityPages skip their work and no
        ' tabs are created. As a result, LoadSelectedTaskActivityPage, which uses the controller
        ' unchecked, never reaches that code.
        Me._activityController = activityController
        Me._activityViewer = activityViewer
        _viewerBase = CType(_activityViewer, TaskActivityViewerBase)
        _viewerBase.SetProcessStatusUpdater(processStatusUpdater)
        Me.SaveButton.Visible = _viewerBase.CanSerialize
        Me.OpenLogFolderButton.Visible = _viewerBase.CanOpenLogFolder
    End Sub

#End Region

End Class
End Namespace
