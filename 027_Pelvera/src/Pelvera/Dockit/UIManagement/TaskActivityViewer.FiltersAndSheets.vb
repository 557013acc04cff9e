' Filter handlers, grid-building helpers and worksheet export for the task activity viewer's
' detailed and error views. Filter events either toggle the Status and Comments columns and
' re-sort, or reload a log using the current checkbox states. Row, column and clear helpers send
' each grid change through Control.Invoke, so they can be called from a worker thread. Columns
' must be added before rows, because each row's cells are built from the grid's columns.
' CreateErrorSheet and CreateResultSheet build an OleDb CREATE TABLE statement for a worksheet and
' pass it to CreateSheet, which runs it and reports success.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Web


Namespace Pelvera.Dockit.UIManagement

    Partial Public Class TaskActivityViewer
        Inherits Pelvera.DMS.Controls.TaskActivityViewerBase

#Region "Private Classes"


#End Region

#Region "Detailed Activity Methods"

        ''' <summary>
        ''' When a choice in the detailed view's filter combo is committed, swaps which of the
        ''' Status and Comments columns is visible. Index 1 selects the comments view, sorted by
        ''' date; any other index selects the status view, sorted by status. Exceptions are logged
        ''' and not rethrown, so a failed switch leaves the grid as it was.
        ''' </summary>
        Private Sub DetailedFilter_SelectionCommitChanged(sender As Object, e As EventArgs)
            Try

                Dim contentGridView As DataGridView = CType(_detailedActivityView.ContentView, DataGridView)

                ' SendToFolder and AddToFolder tasks are skipped, so their grid is never changed
                ' by this filter.
                If TaskType <> DockitActivityLogTaskTypes.SendToFolder And TaskType <> DockitActivityLogTaskTypes.AddToFolder Then

                    Dim isComments As Boolean = (_detailedActivityFilterCombo.SelectedIndex = 1)
                    ' The columns are only indexed by name once the grid has any columns; before
                    ' that, nothing changes.
                    If contentGridView.Columns.Count > 0 Then

                        If isComments Then
                            contentGridView.Columns(DockitActivityPageColumns.StatusName).Visible = False
                            contentGridView.Columns(DockitActivityPageColumns.CommentsName).Visible = True
                            ' For example, if SelectedIndex is 1, Status is hidden, Comments is
                            ' shown and rows are ordered by the Date column, oldest first.
                            contentGridView.Sort(contentGridView.Columns(DockitActivityPageColumns.DateName), ListSortDirection.Ascending)
                        Else
                            contentGridView.Columns(DockitActivityPageColumns.StatusName).Visible = True
                            contentGridView.Columns(DockitActivityPageColumns.CommentsName).Visible = False
                            contentGridView.Sort(contentGridView.Columns(DockitActivityPageColumns.StatusName), ListSortDirection.Ascending)
                        End If

                    End If

                End If


            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.Name, ERR_TaskActivityDetailedFilterSelectionChanged, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Does the same column swap as the detailed filter, but for the error view's grid and
        ''' combo, with the column-count check made inside each branch.
        ''' </summary>
        Private Sub ErrorFilter_SelectionCommitChanged(sender As Object, e As EventArgs)
            Try

                Dim contentGridView As DataGridView = CType(_errorActivityView.ContentView, DataGridView)

                If TaskType <> DockitActivityLogTaskTypes.SendToFolder And TaskType <> DockitActivityLogTaskTypes.AddToFolder Then

                    If _errorActivityFilterCombo.SelectedIndex = 1 Then

                        If contentGridView.Columns.Count > 0 Then
                            contentGridView.Columns(DockitActivityPageColumns.StatusName).Visible = False
                            contentGridView.Columns(DockitActivityPageColumns.CommentsName).Visible = True
                            contentGridView.Sort(contentGridView.Columns(DockitActivityPageColumns.DateName), ListSortDirection.Ascending)
                        End If

                    Else

                        If contentGridView.Columns.Count > 0 Then
                            contentGridView.Columns(DockitActivityPageColumns.StatusName).Visible = True
                            contentGridView.Columns(DockitActivityPageColumns.CommentsName).Visible = False
                            contentGridView.Sort(contentGridView.Columns(DockitActivityPageColumns.StatusName), ListSortDirection.Ascending)
                        End If

                    End If

                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.Name, ERR_TaskActivityErrorFilterSelectionChanged, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Reloads the error log, passing the inverse of the error checkbox as the first argument
        ''' and True as the second.
        ''' </summary>
        Private Sub IgnoredFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

            LoadErrorsActivityLog(Not _errorActivityFilterCheckbox.Checked, True)

        End Sub

        ''' <summary>
        ''' Makes the same reload call as IgnoredFilter_CheckedChanged, based on the error checkbox.
        ''' </summary>
        Private Sub DetailedFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

            LoadErrorsActivityLog(Not _errorActivityFilterCheckbox.Checked, True)

        End Sub

        ''' <summary>
        ''' Reloads the detailed log with the error, warning, ignored and success checkbox states,
        ''' in that argument order.
        ''' </summary>
        Private Sub ViewDetailedFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

            LoadDetailedActivityLog(_detailedErrorActivityFilterCheckbox.Checked, _detailedWarningActivityFilterCheckbox.Checked, _detailedIgnoredActivityFilterCheckbox.Checked, _detailedSuccessActivityFilterCheckbox.Checked)

        End Sub

        ''' <summary>
        ''' Reloads the error log with the warning checkbox state first and the errored checkbox
        ''' state second.
        ''' </summary>
        Private Sub ViewErroredFilter_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)

            LoadErrorsActivityLog(_erroredWarningActivityFilterCheckbox.Checked, _erroredActivityFilterCheckbox.Checked)

        End Sub

        ''' <summary>
        ''' Creates the error worksheet and returns its name, or an empty string if CreateSheet
        ''' reports failure. The sheet's columns are the three titles, the document reference,
        ''' Folder for most task types, and the comments column.
        ''' </summary>
        Private Function CreateErrorSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String

            Dim worksheetName As String

            Try

                ' A sheet number of 0 gives the bare base name; 2 appends "2" to it, so several
                ' sheets of the same kind can coexist in one workbook.
                worksheetName = DOCSWORKSHEET_ERROR & IIf(sheetNumber = 0, "", sheetNumber)

                Dim query As String

                ' Folder-type tasks get no Folder column. The comments column name comes from
                ' DockitActivityPageColumns and is bracketed so it is read as one identifier.
                If TaskType = DockitActivityLogTaskTypes.SendToFolder OrElse TaskType = DockitActivityLogTaskTypes.AddToFolder Then

                    query = "CREATE TABLE [" & worksheetName _
                        & "] (Title1 Text," _
                        & " Title2 Text," _
                        & " Title3 Text," _
                        & " DocumentReference Text," _
                        & " [" & DockitActivityPageColumns.CommentsName & "] Text)"

                Else

                    query = "CREATE TABLE [" & worksheetName _
                        & "] (Title1 Text," _
                        & " Title2 Text," _
                        & " Title3 Text," _
                        & " DocumentReference Text," _
                        & " Folder Text, [" & DockitActivityPageColumns.CommentsName & "] Text)"

                End If


                ' Clearing the name on failure lets the caller detect a sheet that was not created
                ' by checking for an empty string.
                If CreateSheet(xlsConnectionString, query) = False Then
                    worksheetName = ""
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.Name, ERR_TaskActivityCreateWorksheet, ex.Message)
            End Try

            Return worksheetName

        End Function

        ''' <summary>
        ''' Creates the result worksheet in the same way as CreateErrorSheet, but with no comments
        ''' column. Folder-type tasks again omit the Folder column.
        ''' </summary>
        Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String

            Dim worksheetName As String

            Try

                worksheetName = DOCSWORKSHEET_RESULT & IIf(sheetNumber = 0, "", sheetNumber)

                Dim query As String

                If TaskType = DockitActivityLogTaskTypes.SendToFolder OrElse TaskType = DockitActivityLogTaskTypes.AddToFolder Then

                    query = "CREATE TABLE [" & worksheetName _
                        & "] (Title1 Text," _
                        & " Title2 Text," _
                        & " Title3 Text," _
                        & " DocumentReference Text)"

                Else

                    query = "CREATE TABLE [" & worksheetName _
                        & "] (Title1 Text," _
                        & " Title2 Text," _
                        & " Title3 Text," _
                        & " DocumentReference Text," _
                        & " Folder Text)"

                End If


                If CreateSheet(xlsConnectionString, query) = False Then
                    worksheetName = ""
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.Name, ERR_TaskActivityCreateWorksheet, ex.Message)
            End Try

            Return worksheetName

        End Function

        ''' <summary>
        ''' Opens an OleDb connection with the given connection string, runs the CREATE TABLE text,
        ''' and returns True if it executed. On any exception, it logs the query and message, shows
        ''' an error box and returns False.
        ''' </summary>
        Private Function CreateSheet(ByVal xlsConnectionString As String, ByVal query As String) As Boolean

            Dim activeConnection As OleDbConnection

            Dim command As OleDbCommand

            Dim isSuccess As Boolean = True

            Try

                ' Reports progress 0 for the export process before the connection is opened.
                processStatusUpdater.OnProcessStatusUpdate(PROCESS_ExportTaskActivity, 0)

                activeConnection = New OleDbConnection(xlsConnectionString)

                activeConnection.Open()

                command = New OleDbCommand()

                command.Connection = activeConnection

                If TaskType = DockitActivityLogTaskTypes.SendToFolder OrElse TaskType = DockitActivityLogTaskTypes.AddToFolder Then

                    ' Both task-type branches set the same command text and execute it in the same
                    ' way.
                    command.CommandText = query


                    command.ExecuteNonQuery()


                Else

                    command.CommandText = query


                    command.ExecuteNonQuery()

                End If

                isSuccess = True

            Catch ex As System.Exception
                ' The failing query goes into the log together with the exception message, and the
                ' message box is owned by the status updater's UI.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Product.Name, ERR_TaskActivity_ExportToExcelCommandName, query, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, MESSAGE_InformationHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
                isSuccess = False
            Finally

                ' Cleanup runs on success and on failure. The command is disposed first, then the
                ' connection is closed (unless already closed) and disposed.
                If command IsNot Nothing Then
                    command.Dispose()
                    command = Nothing
                End If

                If activeConnection IsNot Nothing Then
                    If activeConnection.State <> ConnectionState.Closed Then
                        activeConnection.Close()
                    End If
                    activeConnection.Dispose()
                    activeConnection = Nothing
                End If

            End Try


            Return isSuccess

        End Function

        ''' <summary>
        ''' Appends one row to a DataTable. The values must match the table's columns in count and
        ''' order, because they are assigned as the row's ItemArray.
        ''' </summary>
        Private Sub AddRow(ByVal table As DataTable, ByVal values() As Object)
            Dim newtable As DataRow
            newtable = table.NewRow()
            newtable.ItemArray = values
            table.Rows.Add(newtable)
        End Sub

        ''' <summary>
        ''' Builds a grid row from values in column order, with optional bold font, row alignment,
        ''' first-cell alignment and a tag for the comments cell, then appends it through Invoke.
        ''' </summary>
        Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal cellAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal tag As String = "")

            Dim dataGridViewRow As DataGridViewRow = New DataGridViewRow()

            ' CreateCells makes one cell for each column currently in the grid, so the columns
            ' must already exist.
            dataGridViewRow.CreateCells(contentGridView, values)

            If boldFont Then
                dataGridViewRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If

            dataGridViewRow.DefaultCellStyle.Alignment = alignment
            ' The first cell's alignment overrides the row default set just above.
            dataGridViewRow.Cells(0).Style.Alignment = cellAlignment
            Dim ReturnColumnIndex As Object

            If contentGridView.Columns.Contains(DockitActivityPageColumns.FaultDescriptionName) = True Then
                ReturnColumnIndex = contentGridView.Columns(DockitActivityPageColumns.FaultDescriptionName).Index
                dataGridViewRow.Cells(ReturnColumnIndex).Style.Alignment = DataGridViewContentAlignment.TopCenter
                ' If a fault-description column exists, its cell is centred and the column is
                ' reset to width 30 each time a row is added.
                contentGridView.Columns(DockitActivityPageColumns.FaultDescriptionName).Width = 30

            End If

            If contentGridView.Columns.Contains(DockitActivityPageColumns.CommentsName) = True Then
                ' The comments cell gets the tag and is centred only when a non-empty tag is
                ' given; otherwise it keeps the row's styling.
                If Not String.IsNullOrEmpty(tag) Then

                    ReturnColumnIndex = contentGridView.Columns(DockitActivityPageColumns.CommentsName).Index
                    dataGridViewRow.Cells(ReturnColumnIndex).Tag = tag
                    dataGridViewRow.Cells(ReturnColumnIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                End If

            End If

            ' Invoke runs Rows.Add on the thread that owns the grid and waits for it to finish.
            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), dataGridViewRow)
        End Sub

        ''' <summary>
        ''' Appends a row whose cell at linkColumnIndex can be styled as a link. Every row is
        ''' top-left aligned.
        ''' </summary>
        Private Sub AddLinkRow(ByVal contentGridView As DataGridView, ByVal values() As Object, ByVal open As Boolean, ByVal linkColumnIndex As Integer)

            Dim dataGridViewRow As DataGridViewRow = New DataGridViewRow()
            dataGridViewRow.CreateCells(contentGridView, values)
            dataGridViewRow.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            ' The row Tag keeps linkColumnIndex, and the link styling below goes to that cell.
            dataGridViewRow.Tag = linkColumnIndex

            ' When open is False, the cell keeps the default look, but the row Tag still holds the
            ' link column index.
            If open Then
                dataGridViewRow.Cells(linkColumnIndex).Style.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Underline)
                dataGridViewRow.Cells(linkColumnIndex).Style.ForeColor = Color.Blue
            End If

            contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), dataGridViewRow)
        End Sub

        ''' <summary>
        ''' Inserts a row at rowIndex, with optional bold font and row alignment, marshalled through
        ''' Invoke.
        ''' </summary>
        Private Sub InsertRow(ByVal contentGridView As DataGridView, ByVal values() As Object, Optional ByVal rowIndex As Integer = 0, Optional ByVal boldFont As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
            Dim dataGridViewRow As DataGridViewRow = New DataGridViewRow()
            dataGridViewRow.CreateCells(contentGridView, values)

            If boldFont Then
                dataGridViewRow.DefaultCellStyle.Font = New Font(contentGridView.DefaultCellStyle.Font, FontStyle.Bold)
            End If

            dataGridViewRow.DefaultCellStyle.Alignment = alignment

            ' An index past the end appends instead: with 3 rows and rowIndex 5, the row is added
            ' as the fourth. The default of 0 puts it at the top.
            If rowIndex < contentGridView.Rows.Count Then
                contentGridView.Invoke(New InsertGridViewRowCallBack(AddressOf contentGridView.Rows.Insert), rowIndex, dataGridViewRow)
            Else
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), dataGridViewRow)
            End If

        End Sub

        ''' <summary>
        ''' Removes all rows through Invoke; the columns are kept.
        ''' </summary>
        Private Sub ClearRows(ByVal contentGridView As DataGridView)
            contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
        End Sub

        ''' <summary>
        ''' Switching to Fill and then back to None spreads the columns across the grid's width
        ''' once, then leaves their widths fixed for the shared resize routine that follows.
        ''' </summary>
        Private Sub ResizeGridView(ByVal contentGridView As DataGridView)
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

            Pelvera.DMS.GridView.ResizeGridView(contentGridView)
        End Sub

        ''' <summary>
        ''' Adds either an icon column or a typed text column, with the given name and header
        ''' caption, through Invoke.
        ''' </summary>
        Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal type As Type, Optional ByVal isImagecolumn As Boolean = False)

            Dim index As Integer

            If isImagecolumn Then

                Dim imageColumn = New DataGridViewImageColumn()

                imageColumn.Name = name
                imageColumn.HeaderText = caption
                imageColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                imageColumn.Width = 70
                ' Image columns are a fixed 70 wide, cannot be resized, hold icons and show
                ' nothing for null values.
                imageColumn.ValuesAreIcons = True
                imageColumn.DefaultCellStyle.NullValue = Nothing
                imageColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                imageColumn.Resizable = DataGridViewTriState.[False]
                index = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), imageColumn)

            Else

                Dim textColumn = New DataGridViewTextBoxColumn()

                textColumn.Name = name
                textColumn.DefaultCellStyle.NullValue = Nothing
                textColumn.HeaderText = caption

                ' Invoke returns the new column's index, which is then used to set the column's
                ' value type.
                index = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), textColumn)

                contentGridView.Columns(index).ValueType = type

            End If

        End Sub

#End Region

    End Class

End Namespace
