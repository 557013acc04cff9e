' Main window partial that caches the fields of the selected activity-log row and exposes them,
' along with row navigation, through its IActionHost members. Navigation first moves
' lastSelectedRowIndex. SelectCurrentRow then bounds-checks it, reloads the cached fields through
' LoadSelectedEntry and moves the grid's current cell. The form also relays status text as
' ProcessStatusUpdate events and writes annotations onto the selected task row's FileEntry. It can
' clear the task and log grids, and clearing the log grid resets the navigation index and row
' count.
Imports Core
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Usage

Namespace Tasks
    Partial Public Class MainForm
        Implements IActivityLogView
        Implements IActivityLogFilter
        Implements IActionHost
        Implements IActivityLogDialog
        Implements IProcessStatusUpdatable
        Implements RibbonLibrary.IActions


        Public ReadOnly Property TaskName() As String Implements IActivityLogView.TaskName
            Get
                Return _taskName
            End Get
        End Property

        Public ReadOnly Property TaskType() As String Implements IActivityLogView.TaskType
            Get
                Return _taskType
            End Get
        End Property

        Public ReadOnly Property IsManagementTaskType() As Boolean Implements IActivityLogView.IsManagementTaskType
            Get
                ' This is a substring match, so any task type that contains the management keyword
                ' anywhere counts as a management type.
                Return _taskType.Contains(Resources2.ManagementTaskKeyword())
            End Get
        End Property
#Region " Properties "

        Public Property Annotation() As String
            Get
                Return _annotation
            End Get
            Set(ByVal value As String)
                ' A blank or whitespace-only value falls back to the current user, built as domain
                ' name, separator and user name.
                If value.Trim() <> String.Empty Then
                    _annotation = value
                Else
                    _annotation = String.Concat(Environment.UserDomainName, Resources2.DomainSeparator(), Environment.UserName)
                End If
                ' Only the last entry in SelectedRows gets the annotation, even when several rows
                ' are selected; with no selection only the field changes.
                If TaskGrid.SelectedRows.Count > 0 Then
                    Dim selectedRow As DataGridViewRow = TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1)
                    If selectedRow IsNot Nothing Then
                        Dim entry As FileEntry = CType(selectedRow.Tag, FileEntry)
                        entry.Annotation = _annotation
                        selectedRow.Tag = entry
                    End If
                End If
            End Set
        End Property

        Public ReadOnly Property ActivityLogPath() As String Implements IActivityLogDialog.ActivityLogPath
            Get
                Return _activityLogPath
            End Get
        End Property
        Public ReadOnly Property EndTime() As String Implements IActionHost.EndTime
            Get
                Return _endTime
            End Get
        End Property
        Public ReadOnly Property ElapsedTime() As String Implements IActionHost.ElapsedTime
            Get
                Return _elapsedTime
            End Get
        End Property
        Public ReadOnly Property Remarks() As String Implements IActionHost.Remarks
            Get
                Return _remarks
            End Get
        End Property

        Public ReadOnly Property DomainUserName() As String Implements IActionHost.DomainUserName
            Get
                Return _domainUserName
            End Get
        End Property
        Public ReadOnly Property StartTime() As String Implements IActionHost.StartTime
            Get
                Return _startTime
            End Get
        End Property

        Public Property Unread() As Boolean Implements IActionHost.Unread
            Get
                Return _unread
            End Get
            Set(ByVal value As Boolean)
                _unread = value
            End Set
        End Property

        Public Property Unlock() As Boolean Implements IActionHost.Unlock
            Get
                Return _unlock
            End Get
            Set(ByVal value As Boolean)
                _unlock = value
            End Set
        End Property

        ''' <summary>
        ''' Refreshes the cached fields from the row at lastSelectedRowIndex. The fields are reset
        ''' first, so an empty grid or a negative index leaves empty strings, Unread True and Unlock
        ''' False. It does not check the index against the row count; SelectCurrentRow does that
        ''' before calling it.
        ''' </summary>
        Private Sub LoadSelectedEntry()
            Me._startTime = ""
            Me._endTime = ""
            Me._elapsedTime = ""
            Me._remarks = ""
            Me._activityLogPath = ""
            Me._unread = True
            Me._unlock = False
            If LogGrid.Rows.Count >= 1 And lastSelectedRowIndex >= 0 Then
                Dim row As DataGridViewRow = LogGrid.Rows(lastSelectedRowIndex)
                Me._startTime = row.Cells(Resources2.StartTimeColumnName()).Value.ToString()
                Me._endTime = row.Cells(Resources2.EndTimeColumnName()).Value.ToString()
                Me._elapsedTime = row.Cells(Resources2.ElapsedTimeColumnName()).Value.ToString()
                Me._remarks = row.Cells(Resources2.RemarksColumnName()).Value.ToString()
                ' The log file path comes from the row's Tag, not from a cell.
                Me._activityLogPath = row.Tag.ToString()
                ' Unread status is read from how the row is drawn: a bold inherited font counts as
                ' unread.
                Me._unread = row.InheritedStyle.Font.Bold
                Me._unlock = CBool(row.Cells(Resources2.UnlockColumnName()).Value)
            End If
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' Next moves toward row index 0, and the bounds use _logRowCount, not the grid's current
        ''' row count. With _logRowCount 5, index 0 cannot move next, and index 4 cannot move
        ''' previous because 4 &gt; 4 is false.
        ''' </summary>
        Public Function CanMoveNext() As Boolean Implements IActionHost.CanMoveNext
            Return lastSelectedRowIndex > 0
        End Function

        Public Function CanMovePrevious() As Boolean Implements IActionHost.CanMovePrevious
            Return _logRowCount - 1 > lastSelectedRowIndex
        End Function

        Public Function DoNext() As Boolean Implements IActionHost.DoNext
            If CanMoveNext() Then
                ' The index changes before selection and stays changed if SelectCurrentRow returns
                ' False.
                lastSelectedRowIndex -= 1
                Return SelectCurrentRow()
            End If
            Return False
        End Function

        Public Function DoPrevious() As Boolean Implements IActionHost.DoPrevious
            If CanMovePrevious() Then
                lastSelectedRowIndex += 1
                Return SelectCurrentRow()
            End If
            Return False
        End Function

        Public ReadOnly Property UnreadItemCount() As Integer Implements IActionHost.UnreadItemCount
            Get
                Return _unreadItemCount
            End Get
        End Property

        Private Function SelectCurrentRow() As Boolean
            Dim result As Boolean = False
            Try
                ' An index outside 0 to Rows.Count - 1 returns False. VB's And evaluates every
                ' comparison, which does no harm here because they are plain comparisons.
                If LogGrid.Rows.Count >= 1 And lastSelectedRowIndex >= 0 And lastSelectedRowIndex < LogGrid.Rows.Count Then
                    LoadSelectedEntry()
                    Dim row As DataGridViewRow = LogGrid.Rows(lastSelectedRowIndex)
                    ' The flag is set only around the CurrentCell assignment, and Finally clears
                    ' it even if that assignment throws.
                    IsRowSelecting = True
                    ' Making a cell of the row current moves the grid's selection to that row.
                    LogGrid.CurrentCell = row.Cells(Resources2.StartTimeColumnName())
                    result = True
                End If
            Finally
                IsRowSelecting = False
            End Try
            Return result
        End Function

        Private Property IsRowSelecting() As Boolean
            Get
                Return _isRowSelecting
            End Get
            Set(ByVal value As Boolean)
                _isRowSelecting = value
            End Set
        End Property

        ''' <summary>
        ''' Both supported viewer types open the same modal dialog, owned by this form, and dispose
        ''' it once it closes; any other viewer type opens nothing.
        ''' </summary>
        Public Sub LoadActivityLogViewerDialog(ByVal controller As IActionHost, ByVal viewer As ILogViewer) Implements IActivityLogDialog.LoadActivityLogViewerDialog
            If TypeOf viewer Is Legacy.LegacyLogViewer Then
                Dim dialog As New SharePointConnection.ActivityLogDialog(controller, viewer)
                dialog.ShowDialog(Me)
                dialog.Dispose()
                dialog = Nothing
            ElseIf TypeOf viewer Is Loaders.LoaderLogViewer Then
                Dim viewerDialog As New SharePointConnection.ActivityLogDialog(controller, viewer)
                viewerDialog.ShowDialog(Me)
                viewerDialog.Dispose()
                viewerDialog = Nothing
            End If
        End Sub

#End Region

#Region " IProcessStatusUpdatable Members "

        Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
            RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
        End Sub

        ''' <summary>
        ''' The percentage is not passed on; both overloads raise the event with the status text
        ''' alone.
        ''' </summary>
        Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
            RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText))
        End Sub

        Public Event ProcessStatusUpdate As IProcessStatusUpdatable.ProcessStatusUpdateEventHandler Implements IProcessStatusUpdatable.ProcessStatusUpdate

#End Region


        ''' <summary>
        ''' Marks the status viewer as the session's current view, titles the window with the
        ''' application name and registers this form with the session as a status updatable.
        ''' </summary>
        Private Sub InitializeTitle()
            AppHost.UI.Application.Session.SetCurrentView(Resources2.StatusViewerKey())

            Me.Text = Product.ApplicationName
            AppSession.RegisterStatusUpdatable(Me)

        End Sub

        Private Sub ClearTasks()
            ' Grid events are switched off while the rows are removed and switched back on
            ' afterwards.
            _allowGridEvents = False
            TaskGrid.GetRows().Clear()
            _allowGridEvents = True
        End Sub

        Private Sub ResetLogGrid()
            GridUpdateHelper.EndControlCursor(LogGrid)
            ' When called from a thread other than the grid's, the rows are cleared through the
            ' helper's invoke path instead of directly.
            If LogGrid.InvokeRequired Then
                GridUpdateHelper.ClearRowsInvoke(LogGrid)
            Else
                LogGrid.Rows.Clear()
            End If
            ' With both values at 0, CanMoveNext (0 > 0) and CanMovePrevious (-1 > 0) stay false
            ' until new rows are counted.
            lastSelectedRowIndex = 0
            _logRowCount = 0
        End Sub

    End Class

End Namespace
