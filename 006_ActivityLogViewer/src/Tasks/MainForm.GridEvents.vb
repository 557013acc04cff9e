' Wires the task grid's expand, collapse, selection, editing and keyboard handling to the form,
' and handles the title bar and resize edges itself because the form has no border. Row selection
' runs in two steps: the selecting handler clears a node's children and shows the wait cursor,
' then the changed handler starts an expand process through one of two status updaters. Name
' editing places the floating serachBox over column 1 of the task grid instead of using the grid's
' own editor. WndProc sets the hover flags maxA, maxD and maxX, which OnFormResize also clears,
' and isEditFilter is shared between the layout-load and background-completion handlers.
Imports Pelvera.Windows.Application.Logging
Imports V = Pelvera.Windows.Application.UI

Namespace Tasks

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form
    Implements Core.IActivityLogView, Core.IActivityLogFilter, Core.IActionHost, Core.IActivityLogDialog, V.IProcessStatusUpdatable, RibbonLibrary.IActions

    ''' <summary>
    ''' Every column of TaskGrid is made read-only, and any failure is written to the error log
    ''' instead of being thrown.
    ''' </summary>
    Private Sub MakeColumnsReadOnly()
        Try
            Dim clm As DataGridViewColumn
            For Each clm In TaskGrid.Columns
                clm.ReadOnly = True
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.ColumnsReadOnlyError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A node's children are rebuilt only when sorting is on or the node has at most one child;
    ''' otherwise its existing children are kept. Both branches pass the node and an empty string to
    ''' the same expand process and differ only in the status updater: the primary one while sorting
    ''' is enabled, the secondary one otherwise.
    ''' </summary>
    Private Sub OnRowSelectionChanged(ByVal sender As Object, ByVal e As GridEvents.RowSelectionChangedArgs)
        Try
            If (sortEnabled = True Or e.Node.Nodes.Count <= 1) Then
                e.Node.Nodes.Clear()

                If sortEnabled = True Then
                    PrimaryStatusUpdater.StartProcess(Me, Resources2.ExpandProcess(), New Object() {e.Node, ""})
                Else
                    SecondaryStatusUpdater.StartProcess(Me, Resources2.ExpandProcess(), New Object() {e.Node, ""})
                End If
            End If
            ' Restores the default cursor after OnRowSelectingShowWait switched to the wait
            ' cursor.
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.RowSelectionError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Right and Left mirror each other and act only when exactly one row is selected, with the
    ''' Boolean stored in the icon bitmap's Tag deciding the move. For a row tagged True, Right
    ''' leaves the key unhandled and Left collapses the parent row. For a row tagged False, Right
    ''' expands the row and Left collapses it, and the row stays selected.
    ''' </summary>
    Private Sub OnGridKeyDown(sender As Object, keyEArg As KeyEventArgs)
        Try
            If keyEArg.KeyCode = Keys.Right Then
                Try
                    If TaskGrid.SelectedRows.Count = 1 Then

                        Dim bln As Boolean = CBool(CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1).Cells(Resources2.IconColumn()).Value, Bitmap).Tag)

                        If bln = True Then
                            Return
                        Else
                            With CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1), GridEvents.ExportItem)
                                .Expand()
                                .Selected = True
                            End With
                            ' Marking the key handled stops the grid's default arrow-key handling
                            ' from also running.
                            keyEArg.Handled = True
                            Return
                        End If
                    End If
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.KeyDownError(), ex.Message)
                End Try
            ElseIf keyEArg.KeyCode = Keys.Left Then
                ' This branch has no inner handler, so an exception here reaches the outer catch
                ' and is logged with the same message.
                If TaskGrid.SelectedRows.Count = 1 Then
                    Dim blnIcon As Boolean = CBool(CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1).Cells(Resources2.IconColumn()).Value, Bitmap).Tag)
                    If blnIcon = True Then

                        CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1), GridEvents.ExportItem).GetParentRow.Collapse()
                        keyEArg.Handled = True
                        Return
                    Else
                        With CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1), GridEvents.ExportItem)
                            .Collapse()
                            .Selected = True
                        End With
                        keyEArg.Handled = True
                        Return
                    End If
                End If
            ElseIf keyEArg.KeyCode = Keys.Down Then
                ' Down returns without setting Handled, which keeps the grid's normal row
                ' navigation.
                Return
            ElseIf keyEArg.KeyCode = Keys.F5 Then
                ' F5 and F1 go through the same DoAction entry point as other actions, passing an
                ' empty argument and False.
                DoAction(Resources2.RefreshAction(), "", False)
                Return
            ElseIf keyEArg.KeyCode = Keys.F1 Then
                DoAction(Resources2.HelpAction(), "", False)
                Return
            ElseIf keyEArg.KeyCode = Keys.Menu Or keyEArg.KeyCode = Keys.LMenu Or keyEArg.KeyCode = Keys.RMenu Then
                CType(ViewerHost.Child, RibbonLibrary.RibbonControl).Focus()
                CType(ViewerHost.Child, RibbonLibrary.RibbonControl).RaiseKeyKevents(System.Windows.Input.Key.LeftAlt)
                Return
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.KeyDownError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs before a selection change, applies the same clearing rule as OnRowSelectionChanged and
    ''' shows the wait cursor. That handler or OnBackgroundWorkCompleted later sets the cursor back
    ''' to the default.
    ''' </summary>
    Private Sub OnRowSelectingShowWait(ByVal sender As Object, ByVal e As GridEvents.RowChangingArgs)
        Try
            If sortEnabled = True Or e.Node.Nodes.Count <= 1 Then
                e.Node.Nodes.Clear()
            End If
            Cursor.Current = Cursors.WaitCursor
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.RowSelectingError(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' isEditFilter stays True from the start of OnLoadGridLayout until this handler runs, and this
    ''' is the only place in the file that sets it back to False.
    ''' </summary>
    Private Sub OnBackgroundWorkCompleted(ByVal sender As Object, ByVal e As GridEvents.BackgroundWorkArgs)
        isEditFilter = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' ResetLogGrid and the helper's GridDelete on LogGrid both run before ApplyGridColumns, so the
    ''' columns are applied after the grid has been reset.
    ''' </summary>
    Private Sub OnLoadGridLayout(ByVal sender As Object, ByVal e As GridEvents.LoadArgs)
        isEditFilter = True
        Try
            ResetLogGrid()

            Core.GridUpdateHelper.GridDelete(LogGrid)

            ApplyGridColumns()

            ' A grid whose auto-size mode is None is set back to Fill. The resize and mouse-down
            ' handlers do the same reset, so both grids return to fill mode after any of these
            ' events.
            If TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If

            If LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.LoadLayoutError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A click triggers two independent checks. A name cell drawn in light gray is cleared rather
    ''' than edited: a click in column 1 empties the cell and gives it a fresh default style, so
    ''' later text shows in the normal colour. Then, if the selected row's icon tag is True and the
    ''' click was in column 1, editing starts and the search box is raised above the grid.
    ''' </summary>
    Private Sub OnGridCellClick2(sender As Object, e As DataGridViewCellEventArgs)
        Try
            Dim rmDataGrid As DataGridView
            rmDataGrid = TaskGrid

            Dim blnIcon As Boolean
            blnIcon = CBool(CType(TaskGrid.SelectedRows(TaskGrid.SelectedRows.Count - 1).Cells(Resources2.IconColumn()).Value, Bitmap).Tag)

            ' Header clicks report RowIndex -1, so the gray-cell check is skipped for them.
            If Not e.RowIndex = -1 Then

                If rmDataGrid.Rows(e.RowIndex).Cells(Resources2.NameColumn()).Style.ForeColor = Color.LightGray Then
                    If e.ColumnIndex = 1 Then
                        rmDataGrid.Rows(e.RowIndex).Cells(Resources2.NameColumn()).Value = ""
                        rmDataGrid.Rows(e.RowIndex).Cells(Resources2.NameColumn()).Style = New DataGridViewCellStyle()
                    End If
                End If
            End If

            If blnIcon = True Then
                If e.ColumnIndex = 1 Then
                    TaskGrid.BeginEdit(False)
                    Me.serachBox.BringToFront()
                    Me.serachBox.Focus()

                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.CellClickError(), ex.Message)
        End Try

    End Sub

    Private Sub OnCellEndEdit(sender As Object, e As DataGridViewCellEventArgs)
        Try
            ' Casting -1 to DataGridViewDataErrorContexts sets every flag bit, so the commit is
            ' attempted with all error contexts combined.
            TaskGrid.EndEdit(CType(-1, DataGridViewDataErrorContexts))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.CellEndEditError(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' serachBox takes the row's name text, is placed over the display rectangle of column 1 and
    ''' sized to the current cell, and the caret is moved past the last character. The placement
    ''' works because OnFormLoad made serachBox a child of TaskGrid, so the box and the cell
    ''' rectangle use the same grid coordinates.
    ''' </summary>
    Private Sub OnCellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs)

        Try
            Dim dgv As DataGridView = TaskGrid
            Dim rowString As String = CStr(dgv(Resources2.NameColumn(), e.RowIndex).Value)
            serachBox.Text = rowString
            serachBox.Location = dgv.GetCellDisplayRectangle(1, e.RowIndex, True).Location
            serachBox.Width = dgv.CurrentCell.Size.Width
            serachBox.Height = dgv.CurrentCell.Size.Height
            serachBox.Visible = True
            serachBox.SelectionStart = rowString.Length
            serachBox.BringToFront()
            serachBox.Focus()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.CellBeginEditError(), ex.Message)
        End Try
    End Sub
    Private Sub OnEndEditRequested(sender As Object, e As EventArgs)
        Try
            ' Commits the edit with the same all-flags context as OnCellEndEdit, but for a sender
            ' that raises a plain EventArgs.
            TaskGrid.EndEdit(CType(-1, DataGridViewDataErrorContexts))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.EndEditError(), ex.Message)
        End Try
    End Sub
    Private Sub OnCellMouseDownAutoSize(sender As Object, e As DataGridViewCellMouseEventArgs)
        If TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
            TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If

    End Sub

    Private Sub OnCellMouseMoveCursor(sender As Object, e As DataGridViewCellEventArgs)
        ' Column index 6 gets the hand cursor, and every other column gets the default cursor.
        If e.ColumnIndex = 6 Then
            TaskGrid.Cursor = Cursors.Hand
        Else
            TaskGrid.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub OnFormLoad(sender As Object, e As EventArgs)
        ' With no border the form draws its own frame. Painting the background Lime and using Lime
        ' as the TransparencyKey makes every lime pixel see-through. titleBlend gets eleven evenly
        ' spaced stops from 0 to 1.
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None


        Me.BackColor = Color.Lime
        Me.TransparencyKey = Color.Lime
        titleBlend.Positions = {0.0F, 0.1F, 0.2F, 0.3F, 0.4F, 0.5F, 0.6F, 0.7F, 0.8F, 0.9F, 1.0F}
        ' Adding serachBox to TaskGrid makes its Location relative to the grid, which
        ' OnCellBeginEdit relies on. The box stays hidden until an edit starts.
        TaskGrid.Controls.Add(Me.serachBox)
        Me.serachBox.Visible = False
    End Sub
    Private Sub OnFormResize(sender As Object, e As EventArgs)
        Try
            If LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                LogGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If
            If TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
                TaskGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            End If
            ' After a change to maximized or normal state, all three button hover flags are
            ' cleared and the form is repainted, so no button stays highlighted. When the form is
            ' minimized the flags are left unchanged.
            If Me.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                maxD = False
                maxX = False
                maxA = False
                Me.Invalidate()
            ElseIf Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                maxD = False
                maxX = False
                maxA = False
                Me.Invalidate()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources2.LogSource(), Resources2.ResizeError(), ex.Message)
        End Try
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)

        ' The button images are disposed only if the close has not already been cancelled, and
        ' this check happens before the base method raises FormClosing.
        If e.Cancel.Equals(False) Then
            closeButtonPicture.Dispose()

            minimizeButtonPicture.Dispose()

            maximizeButtonPicture.Dispose()
        End If

        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Every check below converts the current cursor position to client coordinates before testing
    ''' it against the three title-bar button rectangles.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' For message &H201, a click inside the close, minimize or maximize rectangle acts on the
        ' window and returns zero without calling the base procedure. Clicks anywhere else fall
        ' through to MyBase.WndProc at the end.
        If m.Msg = &H201 Then

            If titleBarButtonRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
                Me.Close()

                m.Result = IntPtr.Zero
                Exit Sub

            ElseIf minimizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
                Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
                Me.Invalidate()

                m.Result = IntPtr.Zero
                Exit Sub

            ElseIf maximizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
                ' The maximize button toggles the state: Normal becomes Maximized, and any other
                ' state becomes Normal.
                If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                    Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                Else
                    Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                End If
                Me.Invalidate()

                m.Result = IntPtr.Zero
                Exit Sub

            End If

        ElseIf m.Msg = WM_NCMOUSEMOVE Then



            ' maxA tracks the close rectangle, maxD the minimize rectangle and maxX the maximize
            ' rectangle, and each is followed by a repaint so the drawn hover state follows the
            ' pointer. The message is then consumed without base processing.
            If titleBarButtonRectangle.Contains(Me.PointToClient(Control.MousePosition)) Then
                maxA = True
                Me.Invalidate()
            Else
                maxA = False
                Me.Invalidate()
            End If

            If minimizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
                maxD = True
                Me.Invalidate()
            Else
                maxD = False
                Me.Invalidate()
            End If

            If maximizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
                maxX = True
                Me.Invalidate()
            Else
                maxX = False
                Me.Invalidate()
            End If
            m.Result = IntPtr.Zero
            Exit Sub

        ElseIf m.Msg = &H84 Then
            ' This local ClientSize holds the whole form size and hides the property of the same
            ' name; the rectangles below are built from it.
            Dim ClientSize As Size = Me.Size
            ' The Point(Integer) constructor takes x from the low word and y from the high word of
            ' the packed screen position in LParam.
            Dim pos As New Point(m.LParam.ToInt32)
            Dim location As Point = Me.PointToClient(pos)
            Dim ret As Boolean = False


            ' The dictionary holds eight non-overlapping 10-pixel bands, four corner squares and
            ' four edges between them, each keyed by the code named in the comments above. For an
            ' 800 by 600 form, the point (5, 595) falls in Rectangle(0, 590, 10, 10) and returns
            ' 16, while (400, 595) falls in Rectangle(10, 590, 780, 10) and returns 15.
            Dim dict As New Dictionary(Of UInteger, Rectangle)
            'CornerBottomRight	17
            'CornerBottomLeft	16
            'edgeBottom	15
            'CornerTopRight	14
            'edgeRight	11
            'CornerTopLeft	13
            'edgeTop	12
            'edgeLeft	10
            dict.Add(&H10, New Rectangle(0, ClientSize.Height - 10, 10, 10))
            dict.Add(&HF, New Rectangle(10, ClientSize.Height - 10, ClientSize.Width - 20, 10))
            dict.Add(HTBOTTOMRIGHT, New Rectangle(ClientSize.Width - 10, ClientSize.Height - 10, 10, 10))
            dict.Add(&HB, New Rectangle(ClientSize.Width - 10, 10, 10, ClientSize.Height - 20))
            dict.Add(&HE, New Rectangle(ClientSize.Width - 10, 0, 10, 10))
            dict.Add(&HC, New Rectangle(10, 0, ClientSize.Width - 20, 10))
            dict.Add(&HD, New Rectangle(0, 0, 10, 10))
            dict.Add(&HA, New Rectangle(0, 10, 10, ClientSize.Height - 20))

            For Each de As KeyValuePair(Of UInteger, Rectangle) In dict
                ' While the form is maximized no band is ever returned, so the message goes on to
                ' the base procedure.
                If Not WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                    If de.Value.Contains(location) Then
                        m.Result = New IntPtr(de.Key)
                        ret = True
                        Exit For
                    End If
                End If
            Next

            ' When no band is hit, the base procedure runs first. Unless the pointer is over one
            ' of the three buttons, its result is then replaced with 2 and all hover flags are
            ' cleared. Over a button, the base result is kept.
            If Not ret Then
                MyBase.WndProc(m)

                If Not titleBarButtonRectangle.Contains(Me.PointToClient(Control.MousePosition)) AndAlso Not minimizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) AndAlso Not maximizeTitleBarButtonBounds.Contains(Me.PointToClient(Control.MousePosition)) Then
                    m.Result = New IntPtr(2)

                    maxD = False
                    maxX = False
                    maxA = False
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        MyBase.WndProc(m)

    End Sub
End Class
End Namespace
