' Handles the toolbar filters, grid helpers and report actions of the task activity viewer. Filter
' combo handlers work out which columns of the detailed and error grids are visible and which
' column each grid is sorted by. The checked-button handlers reload the error or detailed log
' through a GridViewLoadHandler, passing the current button states. The row and column helpers
' build DataGridView rows and columns, and most of them run the actual add, insert or clear
' through Control.Invoke, so they can be driven from a thread other than the grid's. A browser
' navigation handler turns special links into data viewer dialogs, and SaveResult writes
' statistics, results, errors and activity into one spreadsheet file.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Controls
Imports System.IO
Imports System.ComponentModel
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement
    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase

#Region "Members"

#End Region

#Region "Event Method"
        ''' <summary>
        ''' Runs when the view-filter choice on the detailed grid is committed. Selection index 0
        ''' hides the details, destination, source and status columns, and any other index shows
        ''' them again. Exceptions, including a column name the grid lacks, are written to the log
        ''' under the settings validation caption and are not rethrown.
        ''' </summary>
        Private Sub ViewFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_detailedActivityView.ContentView, DataGridView)

                Dim isGrouped As Boolean = (_detailedActivityViewFilterToolStripCombo.SelectedIndex = 0)

                If Not (activityGridView Is Nothing) And activityGridView.Columns.Count > 0 Then
                    If isGrouped Then
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = False
                    Else
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = True
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, SettingsValidationCaption, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Applies the same column toggling as the detailed view handler, but to the error grid,
        ''' when its view-filter index changes; index 0 hides the four detail columns.
        ''' </summary>
        Private Sub ErrorViewFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_errorActivityView.ContentView, DataGridView)

                Dim isGrouped As Boolean = (_errorActivityViewFilterToolStripCombo.SelectedIndex = 0)

                If Not (activityGridView Is Nothing) And activityGridView.Columns.Count > 0 Then
                    If isGrouped Then
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = False
                    Else
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = True
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, SettingsValidationCaption, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Repeats the error grid toggling when a selection is committed. Both handlers read the
        ''' combo's current index, so the columns end up the same whichever event arrives last.
        ''' </summary>
        Private Sub ErrorViewFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_errorActivityView.ContentView, DataGridView)

                Dim isGrouped As Boolean = (_errorActivityViewFilterToolStripCombo.SelectedIndex = 0)

                If Not (activityGridView Is Nothing) And activityGridView.Columns.Count > 0 Then
                    If isGrouped Then
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = False
                    Else
                        activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = True
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, SettingsValidationCaption, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Combines both detailed-grid combos: the first picks the sort key and the second decides
        ''' whether the four detail columns show. Here the detail columns are shown only at view
        ''' index 1, so index 0 and any index above 1 hide them. For example, filter index 0 with
        ''' view index 1 shows the detail columns, hides the item title, shows the definition file
        ''' name and sorts ascending by destination file name.
        ''' </summary>
        Private Sub DetailedFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_detailedActivityView.ContentView, DataGridView)

                Dim isSortedByDestination As Boolean = (_detailedActivityFilterToolStripCombo.SelectedIndex = 0)
                Dim isGrouped As Boolean = (_detailedActivityViewFilterToolStripCombo.SelectedIndex = 1)

                If Not (activityGridView Is Nothing) And activityGridView.Columns.Count > 0 Then
                    activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = isGrouped

                    ' Sorting by destination swaps the item title column out for the definition
                    ' file name column. The other choice swaps them back and sorts by item title
                    ' instead.
                    If isSortedByDestination Then
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = True
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameDestinationFileName), ListSortDirection.Ascending)
                    Else
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = False
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameItemTitle), ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, DetailedActivityColumnTitle, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Handles the commit event with the same logic as DetailedFilter_SelectedIndexChanged.
        ''' ColumnCount here gives the same number as Columns.Count, and failures are logged under a
        ''' different caption.
        ''' </summary>
        Private Sub DetailedFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_detailedActivityView.ContentView, DataGridView)

                Dim isSortedByDestination As Boolean = (_detailedActivityFilterToolStripCombo.SelectedIndex = 0)
                Dim isGrouped As Boolean = (_detailedActivityViewFilterToolStripCombo.SelectedIndex = 1)

                If Not (activityGridView Is Nothing) And activityGridView.ColumnCount > 0 Then
                    activityGridView.Columns(Constants.ColumnNameDetailsTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameDestinationTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameSourceTitle).Visible = isGrouped
                    activityGridView.Columns(Constants.ColumnNameStatusTitle).Visible = isGrouped

                    If isSortedByDestination Then
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = True
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameDestinationFileName), ListSortDirection.Ascending)
                    Else
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = False
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameItemTitle), ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, DetailedActivityTypeTitle, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Applies the detailed sort logic to the error grid. It only picks the sort column and
        ''' which of item title or definition file name is visible, leaving the four detail columns
        ''' to the error view filter handlers.
        ''' </summary>
        Private Sub ErrorFilter_SelectionCommitChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Try
                Dim activityGridView As DataGridView

                activityGridView = CType(_errorActivityView.ContentView, DataGridView)

                Dim isSortedByDestination As Boolean

                isSortedByDestination = (_errorActivityFilterToolStripCombo.SelectedIndex = 0)

                If Not (activityGridView Is Nothing) And activityGridView.Columns.Count > 0 Then
                    If isSortedByDestination Then
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = False
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = True
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameDestinationFileName), ListSortDirection.Ascending)
                    Else
                        activityGridView.Columns(Constants.ColumnNameItemTitle).Visible = True
                        activityGridView.Columns(Constants.ColumnNameDefinitionFileName).Visible = False
                        activityGridView.Sort(activityGridView.Columns(Constants.ColumnNameItemTitle), ListSortDirection.Ascending)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.ResourceManageString, ErrorActivityToolBar, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Rebuilds the error grid whenever the warning or errored toggle button changes. Both
        ''' current checked states are passed, so the load reflects the combination of the two
        ''' buttons.
        ''' </summary>
        Private Sub ViewErroredFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim errorView As GridViewLoadHandler = New GridViewLoadHandler(Me, CType(_errorActivityView.ContentView, DataGridView), _
                ErrorActivityViewTitle)

            LoadErrorsActivityLog(errorView, _erroredWarningActivityToolStripButton.Checked, _erroredActivityFilterToolStripButton.Checked)

        End Sub

        ''' <summary>
        ''' Reloads the detailed grid each time any one of the buttons toggles. It passes the
        ''' checked state of the error, warning, ignored and success buttons, in that argument
        ''' order.
        ''' </summary>
        Private Sub ViewDetailedFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim detailedView As GridViewLoadHandler = New GridViewLoadHandler(Me, CType(_detailedActivityView.ContentView, DataGridView), _
                DetailedActivityViewTitle)

            LoadDetailedActivityLog(detailedView, _detailedErrorActivityFilterToolStripButton.Checked, _
                _detailedWarningActivityFilterToolStripButton.Checked, _
                _detailedIgnoredActivityFilterToolStripButton.Checked, _
                _detailedSuccessActivityFilterToolStripButton.Checked)
        End Sub

#End Region

#Region "GridView Helper methods"

        ''' <summary>
        ''' Builds a row whose cell at linkColumnIndex can be styled as a hyperlink, then appends it
        ''' on the grid's thread.
        ''' </summary>
        Private Sub AddLinkRow(ByVal contentGridView As DataGridView, ByVal values() As Object, ByVal open As Boolean, _
                    ByVal linkColumnIndex As Integer)

            Dim gridRow As New DataGridViewRow()

            ' CreateCells makes one cell per grid column from the column templates and fills them
            ' from values in order, so values must line up with the grid's column order.
            gridRow.CreateCells(contentGridView, values)

            'setting the allignment for the newly created row
            gridRow.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft

            ' Stores the link column index in the row's Tag, so the row carries the position of
            ' its link cell with it.
            gridRow.Tag = linkColumnIndex

            ' When open is False the link cell keeps the row's default style; only the underline
            ' and the blue fore color are skipped.
            If open Then
                gridRow.Cells(linkColumnIndex).Style.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Underline)
                gridRow.Cells(linkColumnIndex).Style.ForeColor = Color.Blue
            End If

            ' The row is built on the calling thread, but Control.Invoke runs Rows.Add on the
            ' thread that owns the grid and waits for it to finish.
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), gridRow)

        End Sub


        ''' <summary>
        ''' Appends a row with an optional bold font, one alignment for the row and another for its
        ''' first cell, and an optional tag for the icon cell. For example, AddRow(grid, values,
        ''' True) appends a bold, top-left aligned row with no tag.
        ''' </summary>
        Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal boldFont As Boolean = False, _
            Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, _
            Optional ByVal cellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, _
            Optional ByVal tag As String = "")
            Dim gridRow As New DataGridViewRow()

            gridRow.CreateCells(contentGridView, values)

            If boldFont Then
                gridRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If

            'setting the allignment for the newly created row
            gridRow.DefaultCellStyle.Alignment = alignment
            ' The first cell's own alignment overrides the row default, so the leading column can
            ' be aligned differently from the rest.
            gridRow.Cells.Item(0).Style.Alignment = cellAlignment
            ' The tag is stored only when the grid has the icon column and the tag is non-empty.
            ' With the empty default, every cell's Tag is left untouched.
            If contentGridView.Columns.Contains(Constants.ColumnNameDefineFileIcon) AndAlso Not String.IsNullOrEmpty(tag) Then
                gridRow.Cells.Item(contentGridView.Columns(Constants.ColumnNameDefineFileIcon).Index).Tag = tag
                gridRow.Cells.Item(contentGridView.Columns(Constants.ColumnNameDefineFileIcon).Index).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            End If

            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), gridRow)

        End Sub

        ''' <summary>
        ''' Places a row at rowIndex, or appends it when the index is past the end. The bold font
        ''' and row alignment are applied the same way as in AddRow.
        ''' </summary>
        Private Sub InsertRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal rowIndex As Integer = 0, _
            Optional ByVal boldFont As Boolean = False, _
            Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)

            Dim gridRow As New DataGridViewRow()

            gridRow.CreateCells(contentGridView, values)

            If boldFont Then
                gridRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If

            'setting the allignment for the newly created row
            gridRow.DefaultCellStyle.Alignment = alignment

            ' Any index at or beyond Rows.Count appends. For example, with three rows an index of
            ' 3 or 5 appends, while 0 inserts at the top; a negative index reaches Rows.Insert,
            ' which throws ArgumentOutOfRangeException.
            If Not (rowIndex < contentGridView.Rows.Count) Then
                'adding new row to the content grid
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), gridRow)
            Else
                contentGridView.Invoke(New InsertGridViewRowCallBack(AddressOf contentGridView.Rows.Insert), rowIndex, gridRow)
            End If

        End Sub

        ''' <summary>
        ''' Clears every row through Invoke, so, like the add helpers, it may be called from a
        ''' worker thread.
        ''' </summary>
        Private Sub ClearRows(ByVal contentGridView As DataGridView)

            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        End Sub

        ''' <summary>
        ''' Setting Fill stretches the columns across the grid's width. Switching straight back to
        ''' None keeps those widths as plain fixed widths, and GridView.ResizeGridView then applies
        ''' its own sizing.
        ''' </summary>
        Private Sub ResizeGridView(ByVal contentGridView As DataGridView)

            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill

            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

            GridView.ResizeGridView(contentGridView)

        End Sub

        ''' <summary>
        ''' Adds a link column and sets its value type. Unlike AddColumn it calls Columns.Add
        ''' directly, without Invoke, so it has to run on the grid's own thread.
        ''' </summary>
        Private Sub AddLinkColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, _
               ByVal type As Type)
            Dim columnIndex As Integer

            Dim linkColumn As New DataGridViewLinkColumn()

            linkColumn.Name = name

            linkColumn.HeaderText = caption

            columnIndex = contentGridView.Columns.Add(linkColumn)

            contentGridView.Columns.Item(columnIndex).ValueType = type

        End Sub

        ''' <summary>
        ''' Adds either a fixed-size icon column or a typed text column. Both kinds are added
        ''' through Invoke, so the column joins the grid on the grid's thread.
        ''' </summary>
        Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type, Optional ByVal isImagecolumn As Boolean = False)
            If isImagecolumn Then
                Dim iconColumn As DataGridViewImageColumn

                iconColumn = New DataGridViewImageColumn()
                iconColumn.Name = name
                iconColumn.HeaderText = caption
                ' Icon columns opt out of auto sizing and of user resizing, so the 70 pixel width
                ' set next stays as it is.
                iconColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                iconColumn.Width = 70
                ' ValuesAreIcons makes the column treat its cell values as Icon objects rather
                ' than Image objects.
                iconColumn.ValuesAreIcons = True
                ' A NullValue of Nothing makes empty icon cells draw nothing instead of the
                ' default placeholder image.
                iconColumn.DefaultCellStyle.NullValue = Nothing
                iconColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                iconColumn.Resizable = DataGridViewTriState.[False]

                contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), iconColumn)
            Else
                Dim columnIndex As Integer
                Dim column As DataGridViewTextBoxColumn

                column = New DataGridViewTextBoxColumn()
                column.Name = name
                column.DefaultCellStyle.NullValue = Nothing
                column.HeaderText = caption

                ' Invoke returns the index produced by Columns.Add as an Object. It is converted
                ' to Integer here and used to find the new column so its value type can be set.
                columnIndex = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), column)

                contentGridView.Columns.Item(columnIndex).ValueType = type
            End If

        End Sub

#End Region

#Region "Automated Reports"

        ''' <summary>
        ''' Intercepts clicks on special links in the task details page and opens a data viewer
        ''' instead of navigating. Three pairs of paths are recognised: export item files, lookup
        ''' metadata and the batch file; any other path navigates normally.
        ''' </summary>
        Private Sub TaskDetailsBrowser_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
            Dim currentTaskSettings As TaskSettings = Nothing
            Dim dataFileViewer As DataFileViewerDialog = Nothing

            Try
                ' Cancelling stops the browser from leaving the report page. The task settings are
                ' then rebuilt from the settings file in the activity log folder on every click,
                ' with pagination switched on before they are handed to the dialog.
                If e.Url.AbsolutePath = DestinationFileNameBrowserQueryString OrElse e.Url.AbsolutePath = SourceFileNameBrowserQueryString Then
                    e.Cancel = True
                    dataFileViewer = New DataFileViewerDialog()
                    currentTaskSettings = TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & TaskSettingsFileName)
                    currentTaskSettings.Paginate = True
                    dataFileViewer.DataFilePageReader = currentTaskSettings.ExportItems
                    dataFileViewer.PrepareRowCountByItself = True
                    dataFileViewer.ExportItemsMode = True
                    dataFileViewer.ShowDialog(_settingsActivityView.View.ParentForm)
                ElseIf e.Url.AbsolutePath = LookupAllFileNameBrowserQueryString OrElse e.Url.AbsolutePath = LookupUniqueFileNameBrowserQueryString Then
                    e.Cancel = True
                    dataFileViewer = New DataFileViewerDialog()
                    currentTaskSettings = TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & TaskSettingsFileName)
                    currentTaskSettings.Paginate = True
                    ' The lookup is pointed at its metadata file and sheet only when that file
                    ' exists. Otherwise a warning names the missing path and no dialog opens.
                    If File.Exists(currentTaskSettings.Lookup.MetadataFile) Then
                        currentTaskSettings.Lookup.FileName = currentTaskSettings.Lookup.MetadataFile
                        currentTaskSettings.Lookup.SheetName = currentTaskSettings.Lookup.MetadataSheet
                        dataFileViewer.DataFilePageReader = currentTaskSettings.Lookup
                        dataFileViewer.PrepareRowCountByItself = True
                        ' Export items mode is off in this branch because the dialog reads from
                        ' the lookup itself, not from the export items.
                        dataFileViewer.ExportItemsMode = False
                        dataFileViewer.ShowDialog(_settingsActivityView.View.ParentForm)
                    Else
                        MessageBox.Show(String.Format(FileNotFoundError, currentTaskSettings.Lookup.MetadataFile), ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                ElseIf e.Url.AbsolutePath = ExportEntireLookupFileNameBrowserQueryString OrElse e.Url.AbsolutePath = ExportLookupFileNameBrowserQueryString Then
                    e.Cancel = True
                    dataFileViewer = New DataFileViewerDialog()
                    currentTaskSettings = TaskSettings.CreateInstance(TaskName, TaskType, ActivityLogPath & TaskSettingsFileName)
                    currentTaskSettings.Paginate = True
                    ' This branch copies the batch file and sheet into the lookup settings, but
                    ' the dialog still reads the export items, with the site template shown and
                    ' export items mode on.
                    dataFileViewer.ShowSiteTemplate = True
                    If File.Exists(currentTaskSettings.BatchOptions.BatchFileName) Then
                        currentTaskSettings.Lookup.FileName = currentTaskSettings.BatchOptions.BatchFileName
                        currentTaskSettings.Lookup.SheetName = currentTaskSettings.BatchOptions.BatchSheetName
                        dataFileViewer.DataFilePageReader = currentTaskSettings.ExportItems
                        dataFileViewer.PrepareRowCountByItself = True
                        dataFileViewer.ExportItemsMode = True
                        dataFileViewer.ShowDialog(_settingsActivityView.View.ParentForm)
                    Else
                        MessageBox.Show(String.Format(FileNotFoundError, currentTaskSettings.BatchOptions.BatchFileName), BatchFileTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskActivityViewingCaption, TaskDetailsBrowserCaption, ex.Message)
            Finally
                ' The Finally block runs after success, a missing-file warning or a failure alike,
                ' so any dialog created for this click is disposed.
                currentTaskSettings = Nothing
                If dataFileViewer IsNot Nothing Then
                    dataFileViewer.Dispose()
                End If
            End Try
        End Sub
#End Region

#Region "Save Result"

        ''' <summary>
        ''' Writes the automated report into one spreadsheet file. Progress is reported through the
        ''' status updater at 0 percent before the four save steps and at 100 percent after them.
        ''' </summary>
        Private Sub SaveResult(ByVal destinationXlsFileName As String)

            Try

                processStatusUpdater.OnProcessStatusUpdate(SaveResultsProcessTitle, 0)

                ' An existing file is deleted first, so the save steps below start from a fresh
                ' file instead of adding to an old report.
                If File.Exists(destinationXlsFileName) Then
                    File.Delete(destinationXlsFileName)
                End If

                ' The save steps run in a fixed order: statistics, task results, errors, then the
                ' full activity log. Each step gets the same file name.
                SaveTaskStatistics(destinationXlsFileName)

                SaveTaskResults(destinationXlsFileName)

                SaveErrorsActivityLog(destinationXlsFileName)

                SaveActivityLog(destinationXlsFileName)

                processStatusUpdater.OnProcessStatusUpdate(SaveResultsProcessTitle, 100)

            Catch ex As Exception

                ' On failure the error is logged and shown in a message box owned by the updater's
                ' UI. The 100 percent update is skipped, and a partly written file may be left
                ' behind.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.XPlicaResources.Caption_XPlica, SaveResults, _
                    New Object() {AutomatedReportCaption, ex.Message})
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, SaveAutomatedReport, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

#End Region

    End Class
End Namespace
