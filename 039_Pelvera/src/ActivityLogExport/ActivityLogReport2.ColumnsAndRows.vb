' Fills an activity report from an OLE DB log database and drives the column layout of the file
' and folder grids on the export page. LoadActivityReport counts the rows, opens a reader and
' feeds rows page by page into a ReportWriter, reporting progress and honoring cancel. The
' checkbox and combo handlers show, hide and sort named columns on the grid inside vyFiles or
' vyFolders, and each one catches and logs its own failures. The row helpers, ClearGridRows and
' AddColumnViaInvoke build DataGridView rows or columns and pass the grid change through
' grid.Invoke, so it runs on the grid's owning thread.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Text
Imports AppHost
Imports ExportWizard
Imports GridControls
Imports Logging

Namespace ActivityLogExport

    Partial Public Class ActivityLogReport2
        Inherits ExportTaskBase

        ''' <summary>
        ''' Calls on e follow a fixed order: TotalRowCount is set, then OnPrepare runs, then each
        ''' page gets OnBeginPage, AddRow calls and OnEndPage, and OnEnd runs in the outer Finally
        ''' even if an earlier step throws. A failed open or count is only logged. In that case
        ''' bStatus stays False and the method falls through to the single no-files row instead of
        ''' throwing.
        ''' </summary>
        Private Sub LoadActivityReport(ByVal e As ReportWriter)
            Dim cn As System.Data.OleDb.OleDbConnection
            Dim rs As System.Data.OleDb.OleDbDataReader
            Dim cm As System.Data.OleDb.OleDbCommand
            Dim total As Long = 0
            Dim cmdtotal As OleDbCommand
            ' This becomes True only once the count and the reader are both ready. Later it turns
            ' False when a page fails or is cancelled, which ends the paging loop.
            Dim bStatus As Boolean = False
            Dim errorMessage As String = Strings2.ActivityErrorLog()
            Try
                Dim sb As New StringBuilder(ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.ActivityLogExtension(), errorMessage))
                cn = New System.Data.OleDb.OleDbConnection(sb.ToString())
                cn.Open()
                total = 0
                cmdtotal = New OleDbCommand
                cmdtotal.Connection = cn
                cmdtotal.CommandText = Strings2.ActivityDataTaskDataGrid()
                ' ExecuteScalar returns the count as Object and Convert.ToInt64 turns it into a
                ' Long. A DBNull or non-numeric result throws into the Catch, which leaves bStatus
                ' False.
                total = Convert.ToInt64(cmdtotal.ExecuteScalar())
                cm = New System.Data.OleDb.OleDbCommand(Strings2.ActivityDataTaskDataCommand(), cn)
                ' The reader is opened on the same connection and stays open across all pages. It
                ' is closed only in the outer Finally, before the connection.
                rs = cm.ExecuteReader()
                bStatus = True
            Catch exp As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.CWarningMessage(), Strings2.ActivityErrorDatabaseTotal(), exp.Message)
            Finally
                ' Only the two commands are disposed here, because the reader and the connection
                ' must stay open for the paging below.
                If Not cmdtotal Is Nothing Then
                    cmdtotal.Dispose()
                    cmdtotal = Nothing
                End If
                If Not cm Is Nothing Then
                    cm.Dispose()
                    cm = Nothing
                End If
            End Try
            Dim intSiteCntr As Long = 0
            ' page starts as the total so the guard below can test for an empty result. Inside the
            ' loop it is reused as the current page size.
            Dim page = total
            Try
                ' TotalRowCount is set before OnPrepare, and it is the value the outer loop tests
                ' on each pass.
                e.TotalRowCount = total
                e.OnPrepare()
                ProgressReporter.ShowProgress(True)

                ' A failed open, a zero count or a missing reader each lead to the Else branch.
                ' That branch writes one single-cell row with the no-files text instead of data.
                If bStatus = True And page > 0 And Not rs Is Nothing Then
                    ' Pages repeat while the writer still reports rows to place and no page has
                    ' failed or been cancelled.
                    Do While (e.TotalRowCount > 0 And bStatus = True)
                        Try
                            e.OnBeginPage()
                            intSiteCntr = 0
                            ' Each page takes at most e.PageRowCount rows. The inner loop also
                            ' stops when the reader runs out, so the last page can be short.
                            page = e.PageRowCount
                            Do While intSiteCntr < page AndAlso rs.Read()
                                ' The two Double values are parsed from the medium-size columns
                                ' when those columns hold data. TryParse leaves them at 0 when the
                                ' text is not numeric.
                                Dim intSiteMediumFileSizeMax As Double = 0
                                Dim intSiteMediumFileSizeMin As Double = 0

                                If rs(Strings2.ActivityDataGridMediumSizeMax()) IsNot DBNull.Value Then
                                    Double.TryParse(rs(Strings2.ActivityDataGridMediumSizeMax()), intSiteMediumFileSizeMax)
                                End If
                                If rs(Strings2.ActivityDataGridMediumSizeMin()) IsNot DBNull.Value Then
                                    Double.TryParse(rs(Strings2.ActivityDataGridMediumSizeMin()), intSiteMediumFileSizeMin)
                                End If

                                ' Eleven values are added in a fixed order that must match the
                                ' writer's columns. IIf evaluates both branches, so each column is
                                ' read twice. A DBNull becomes an empty string, except in the
                                ' medium-size-max column, where it becomes the zero-value text.
                                e.AddRow(New Object() {IIf(rs(Strings2.ActivityDataGridURLName()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridURLName())), _
                                         IIf(rs(Strings2.ActivityDataGridFolderType()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFolderType())), _
                                         IIf(rs(Strings2.ActivityDataGridFileSize()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFileSize())), _
                                         IIf(rs(Strings2.ActivityDataGridFolderURLName()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFolderURLName())), _
                                         IIf(rs(Strings2.ActivityDataGridFileMaxSize()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFileMaxSize())), _
                                         IIf(rs(Strings2.ActivityDataGridFileMinSize()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFileMinSize())), _
                                         IIf(rs(Strings2.ActivityDataGridMediumSizeMax()) Is DBNull.Value, Strings2.ActivityDataGridZeroValue(), rs(Strings2.ActivityDataGridMediumSizeMax())), _
                                         IIf(rs(Strings2.ActivityDataGridMediumSizeMin()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridMediumSizeMin())), _
                                         IIf(rs(Strings2.ActivityDataGridFieldName()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridFieldName())), _
                                         IIf(rs(Strings2.ActivityDataGridValue()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridValue())), _
                                         IIf(rs(Strings2.ActivityDataGridEffectiveFileCount()) Is DBNull.Value, "", rs(Strings2.ActivityDataGridEffectiveFileCount()))})

                                intSiteCntr = intSiteCntr + 1
                                ' The percent covers the current page, not the whole report. With
                                ' page = 50 and 10 rows done, CInt(10 / 50 * 100) gives 20, and
                                ' the count starts over at each new page.
                                ProgressReporter.ProgressChanged(e.ProcessText, CInt((intSiteCntr / page) * 100))
                                ' Exit Do leaves only the row loop. OnEndPage still runs, and
                                ' clearing bStatus ends the outer loop as well.
                                If ProgressReporter.IsCancel() Then
                                    bStatus = False
                                    Exit Do
                                End If
                            Loop
                        Catch excp As Exception
                            ' A failure on any row ends all paging. The error is logged and shown
                            ' in a message box owned by the progress window, and the Finally still
                            ' calls OnEndPage.
                            bStatus = False
                            LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.CWarningMessage(), Strings2.ActivityErrorDatabaseDataGrid(), excp.Message)
                            MessageBox.Show(CType(ProgressReporter.OwnerWindow(), IWin32Window), excp.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' OnEndPage runs for every page started: when the page fills, when the
                            ' reader runs out, when cancel is pressed, or when OnBeginPage or a
                            ' row throws.
                            e.OnEndPage()
                        End Try
                    Loop
                Else
                    e.AddRow(New Object() {Strings2.ActivityDataGridNoFiles()})
                End If
                ' Completion is reported as 100 percent on every path that reaches this line,
                ' including cancel and page failures.
                ProgressReporter.ProgressChanged(Strings2.ActivityComplete(), 100)
            Catch exp As Exception
                ' Failures outside page handling, such as in OnPrepare, are only logged, with no
                ' message box.
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.CWarningMessage(), Strings2.ActivityErrorDatabaseDataGrid(), exp.Message)

            Finally
                ' OnEnd is called before the reader and connection close, and it runs on every
                ' path, even when the database never opened.
                e.OnEnd()
                ' The reader is closed before the connection, and each close is guarded so an
                ' already closed object is not closed again.
                If Not rs Is Nothing Then
                    If rs.IsClosed = False Then
                        rs.Close()
                    End If
                    rs = Nothing
                End If

                If Not cn Is Nothing Then
                    If cn.State <> ConnectionState.Closed Then
                        cn.Close()
                    End If
                    cn.Dispose()
                    cn = Nothing
                End If
            End Try
        End Sub

        Private Sub ToggleDetailPanel(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The group is shown exactly while the checkbox is checked.
            If chkDeleted.Checked Then
                grpDeletedItems.Visible = True
            Else
                grpDeletedItems.Visible = False
            End If
        End Sub

        Private Sub ApplyColumnVisibility(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                ' The vyFiles page's content view is cast to a DataGridView, and the four named
                ' columns follow chkHideFiletest: they are visible when it is checked. A missing
                ' column name throws and is logged by the Catch.
                Dim oDataGrid = CType(CType(vyFiles, ActivityPage).ContentView, DataGridView)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = chkHideFiletest.Checked
                    oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = chkHideFiletest.Checked
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = chkHideFiletest.Checked
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = chkHideFiletest.Checked
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorColumns(), ex.Message)
            End Try
        End Sub

        Private Sub SetSummaryColumnsVisibility(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim oDataGrid = CType(CType(vyFiles, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean
                ' SelectedIndex 0 hides the four type and size columns. Any other index shows
                ' them, including -1 when nothing is selected.
                bShowItemLevel = (cmbItemLevel.SelectedIndex = 0)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then

                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = False
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = True
                    End If
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorColumns(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the same rule as SetSummaryColumnsVisibility to the same vyFiles grid, keyed on
        ''' cmbItemLevel.
        ''' </summary>
        Private Sub SetPrimaryColumnsByMode(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim oDataGrid = CType(CType(vyFiles, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean
                bShowItemLevel = (cmbItemLevel.SelectedIndex = 0)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = False
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = True
                    End If
                End If

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorColumns(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the same show-or-hide rule for the four columns, but on the vyFolders grid and
        ''' keyed on cmbItemLevel2.
        ''' </summary>
        Private Sub SetSecondaryColumnsByMode(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oDataGrid = CType(CType(vyFolders, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean = (cmbItemLevel2.SelectedIndex = 0)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = False
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = True
                    End If
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorColumns(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Applies the same rule as SetSecondaryColumnsByMode: on the vyFolders grid, cmbItemLevel2
        ''' at index 0 hides the four columns and any other index shows them.
        ''' </summary>
        Private Sub ToggleSecondaryColumns(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim oDataGrid = CType(CType(vyFolders, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean
                bShowItemLevel = (cmbItemLevel2.SelectedIndex = 0)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = False
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = True
                    End If
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorColumns(), ex.Message)
            End Try
        End Sub

        Private Sub ApplySortByChoice(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim oDataGrid = CType(CType(vyFiles, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean
                Dim bShowFolderLevel As Boolean
                ' Two combos decide the layout here. cmbItemLevel at index 1 shows the four type
                ' and size columns and any other index hides them, while cmbItemLevel1 at index 0
                ' picks URL-name order.
                bShowItemLevel = (cmbItemLevel1.SelectedIndex = 0)
                bShowFolderLevel = (cmbItemLevel.SelectedIndex = 1)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = bShowFolderLevel
                    ' In URL-name order the folder-name column is hidden and its title column
                    ' shown. Otherwise the folder-name column is shown and used as the sort key.
                    ' Both sorts are ascending, and Sort needs the named column to exist.
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = True
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridURLName()), ListSortDirection.Ascending)
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = False
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridFolderName()), ListSortDirection.Ascending)
                    End If
                End If

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorSortColumns(), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Does the same as ApplySortByChoice on the vyFiles grid, but tests ColumnCount instead of
        ''' Columns.Count and logs under a different message.
        ''' </summary>
        Private Sub ApplySortByChoiceChecked(ByVal sender As Object, ByVal e As EventArgs)

            Try
                Dim oDataGrid = CType(CType(vyFiles, ActivityPage).ContentView, DataGridView)
                Dim bShowItemLevel As Boolean
                Dim bShowFolderLevel As Boolean
                bShowItemLevel = (cmbItemLevel1.SelectedIndex = 0)
                bShowFolderLevel = (cmbItemLevel.SelectedIndex = 1)
                If Not oDataGrid Is Nothing And oDataGrid.ColumnCount > 0 Then
                    oDataGrid.Columns(Strings2.ActivityDataGridFolderType()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileSize()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMaxSize()).Visible = bShowFolderLevel
                    oDataGrid.Columns(Strings2.ActivityDataGridFileMinSize()).Visible = bShowFolderLevel
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = True
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridURLName()), ListSortDirection.Ascending)
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = False
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridFolderName()), ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorSortColumnsChecked(), ex.Message)
            End Try
        End Sub

        Private Sub SortByGroupChoice(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim oDataGrid = CType(CType(vyFolders, ActivityPage).ContentView, DataGridView)
                ' On the vyFolders grid only the sort choice applies. cmbItemLevel3 at index 0
                ' sorts by URL name and any other index by folder name, and the type and size
                ' columns are left as they are.
                Dim bShowItemLevel As Boolean = (cmbItemLevel3.SelectedIndex = 0)
                If Not oDataGrid Is Nothing And oDataGrid.Columns.Count > 0 Then
                    If bShowItemLevel Then
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = False
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = True
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridURLName()), ListSortDirection.Ascending)
                    Else
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderName()).Visible = True
                        oDataGrid.Columns(Strings2.ActivityDataGridFolderNameTitle()).Visible = False
                        oDataGrid.Sort(oDataGrid.Columns(Strings2.ActivityDataGridFolderName()), ListSortDirection.Ascending)
                    End If
                End If

            Catch ex As Exception
                LogManager.GetLogger().WriteToLog(Strings2.ActivityErrorTitle(), Strings2.ActivityErrorGroupColumns(), ex.Message)
            End Try
        End Sub

        Private Sub RefreshGridWithFilters(ByVal sender As Object, ByVal e As EventArgs)
            ' The folders grid is wrapped with the secondary process text, and the two folder
            ' option checkboxes are passed in order to LoadFilteredRows.
            Dim context As New GridContext(Me, CType(CType(vyFolders, ActivityPage).ContentView, DataGridView), Strings2.ActivitySecondaryProcessText())
            LoadFilteredRows(context, chkFolderOption1.Checked, chkFolderOption2.Checked)
        End Sub

        Private Sub RefreshGridWithOptions(ByVal sender As Object, ByVal e As EventArgs)
            ' The files grid is wrapped with the primary process text, and the four file option
            ' checkboxes are passed in order to GenerateReport.
            Dim context As New GridContext(Me, CType(CType(vyFiles, ActivityPage).ContentView, DataGridView), Strings2.ActivityPrimaryProcessText())
            GenerateReport(context, chkFileOption1.Checked, chkFileOption2.Checked, chkFileOption3.Checked, chkFileOption4.Checked)
        End Sub

        Private Sub AddStyledRow(ByVal grid As DataGridView, ByVal values As Object(), _
                                 Optional ByVal bold As Boolean = False, _
                                 Optional ByVal highlight As Boolean = False, _
                                 Optional ByVal rowAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, _
                                 Optional ByVal firstCellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            ' CreateCells builds cells from the grid's column templates and fills them from
            ' values, so the array follows the grid's column order. Cells(0) below needs at least
            ' one column.
            Dim row As New DataGridViewRow()
            row.CreateCells(grid, values)
            If bold Then
                ' The bold font is derived from the grid's default cell font, so the family and
                ' size stay the same.
                row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = rowAlignment
            ' The first cell's own alignment overrides the row default, so the first column can
            ' align differently from the rest.
            row.Cells(0).Style.Alignment = firstCellAlignment
            If highlight Then
                row.DefaultCellStyle.ForeColor = Color.Red
            End If
            ' The row is fully styled before Invoke passes the add to the grid's thread. Invoke
            ' blocks until Rows.Add has run.
            grid.Invoke(New RowAddDelegate(AddressOf grid.Rows.Add), row)
        End Sub

        Private Sub AddUnderlinedCellRow(ByVal grid As DataGridView, ByVal values As Object(), ByVal underline As Boolean, ByVal cellIndex As Integer)
            Dim row As New DataGridViewRow()
            row.CreateCells(grid, values)
            row.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' The cell index is kept in Tag whether or not the cell is underlined.
            row.Tag = cellIndex
            If underline Then
                ' Underline plus a blue fore color make this one cell look like a link. cellIndex
                ' must be within the row's cells.
                row.Cells(cellIndex).Style.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Underline)
                row.Cells(cellIndex).Style.ForeColor = Color.Blue
            End If
            grid.Invoke(New RowAddDelegate(AddressOf grid.Rows.Add), row)
        End Sub

        Private Sub InsertRowAt(ByVal grid As DataGridView, ByVal values As Object(), _
                                Optional ByVal index As Integer = 0, _
                                Optional ByVal bold As Boolean = False, _
                                Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim row As New DataGridViewRow()
            row.CreateCells(grid, values)
            If bold Then
                row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            ' An index at or past the row count appends instead: with 3 rows, index 5 adds the row
            ' as the fourth. A negative index goes to Insert unchanged.
            If index < grid.Rows.Count Then
                grid.Invoke(New RowInsertDelegate(AddressOf grid.Rows.Insert), index, row)
            Else
                grid.Invoke(New RowAddDelegate(AddressOf grid.Rows.Add), row)
            End If
        End Sub

        Private Sub ClearGridRows(ByVal grid As DataGridView)
            ' Clear also runs through Invoke, so the call blocks until the grid's thread has
            ' removed the rows.
            grid.Invoke(New RowClearDelegate(AddressOf grid.Rows.Clear))
        End Sub

        Private Sub ResetGridAutoSize(ByVal grid As DataGridView)
            ' Setting Fill stretches the columns to the grid's width. Switching back to None keeps
            ' those widths but frees them from automatic sizing before AutoFitColumns runs.
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            GridHelper.AutoFitColumns(grid)
        End Sub

        Private Sub AddLinkColumn(ByVal grid As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type)
            ' Unlike AddColumnViaInvoke, this adds the column directly without Invoke, so it must
            ' run on the thread that owns the grid.
            Dim column As New DataGridViewLinkColumn()
            column.Name = columnName
            column.HeaderText = headerText
            ' Columns.Add returns the new column's index, which is then used to set its ValueType.
            Dim index As Integer = grid.Columns.Add(column)
            grid.Columns(index).ValueType = valueType
        End Sub

        Private Sub AddColumnViaInvoke(ByVal grid As DataGridView, ByVal columnName As String, ByVal headerText As String, ByVal valueType As Type)
            Dim index As Integer
            ' Columns.Add(name, header) runs on the grid's thread, and its returned index comes
            ' back through Invoke as an Object, hence the CInt. ValueType is then set from the
            ' calling thread.
            index = CInt(grid.Invoke(New ColumnAddDelegate(AddressOf grid.Columns.Add), columnName, headerText))
            grid.Columns(index).ValueType = valueType
        End Sub

    End Class
End Namespace
