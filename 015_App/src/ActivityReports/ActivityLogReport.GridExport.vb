' Exports an activity log report and handles the report's grid views. RunExport reads rows from a
' database opened through AppCore.SheetReader and pages them into a ReportWriter, reporting
' progress and honouring cancellation through processStatusUpdater1. The sort handlers switch
' which of two columns is visible and re-sort the grid under mailBox1 or spTreeView1, depending on
' a combo box. Row helpers build DataGridView rows and add them through grid.Invoke. AddFolderRow
' and AddFolderRowToGroup share the currentPath, currentSite and childRowCount fields: the first
' call sets currentPath, and later calls add only rows whose parent path matches it.
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.ServiceModel
Imports System.IO
Imports Pelvera.Windows.Application
Imports Pelvera.Common.Utilities
Imports System.DirectoryServices.AccountManagement
Imports Pelvera.Win.Common
Imports Pelvera.Win.SPManagement
Imports Pelvera.SharePoint.ObjectModel
Imports Pelvera.SharePoint
Imports Pelvera.Win.DataManager
Imports Pelvera.SharePoint.ObjectModel.SPConstants
Imports Pelvera.Win.DataManager.Controls
Imports Pelvera.UICommon
Imports System.Runtime.CompilerServices
Imports Pelvera.Win
Imports App.Export.Forms

Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase

#Region " CallBack Functions "

    Private Sub RunExport( _
    ByVal writer As ReportWriter)

        ' These are declared outside the Try so that both Finally blocks can dispose them after a
        ' partial failure.
        Dim connection As System.Data.OleDb.OleDbConnection = Nothing
        Dim reader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim readerCommand As System.Data.OleDb.OleDbCommand = Nothing
        Dim totalRows As Int64 = 0
        Dim countCommand As System.Data.OleDb.OleDbCommand = Nothing

        Dim connectionString As System.Text.StringBuilder
        Dim isReady As Boolean = False

        Try
            ' The connection string comes from the log path joined with ReportStrings.cwt, passed
            ' to SheetReader along with ReportStrings.cws, and is then opened as an OLE DB
            ' connection.
            connectionString = New System.Text.StringBuilder(AppCore.SheetReader.GetDatabaseConnectionString(ActivityLogPath & ReportStrings.cwt, ReportStrings.cws))
            connection = New System.Data.OleDb.OleDbConnection(connectionString.ToString)
            connection.Open()
            countCommand = New System.Data.OleDb.OleDbCommand
            countCommand.Connection = connection
            countCommand.CommandText = ReportStrings.cwu
            ' The scalar count query runs first so that the writer can be told the total row count
            ' before any page is written.
            totalRows = Convert.ToInt64(countCommand.ExecuteScalar())
            readerCommand = New System.Data.OleDb.OleDbCommand(ReportStrings.cwv, connection)
            reader = readerCommand.ExecuteReader
            ' isReady is set only after the count and the reader both succeed. Any failure above
            ' leaves it False, so the second Try writes the single fallback row instead of paging.
            isReady = True
        Catch ex As Exception
            ' Setup failures are logged and not rethrown. The export still goes on to notify the
            ' writer and close resources.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cww, New [Object]() {ReportStrings.cwx, ex.Message})
        Finally
            If countCommand IsNot Nothing Then
                countCommand.Dispose()
                countCommand = Nothing
            End If
            If readerCommand IsNot Nothing Then
                readerCommand.Dispose()
                readerCommand = Nothing
            End If
        End Try

        ' pageSize is seeded with totalRows so the guard below also rejects a count of zero. Each
        ' page then overwrites it with writer.PageRowCount.
        Dim rowIndex As Long = 0
        Dim pageSize As Long = totalRows

        Try
            ' The total is assigned before OnPrepare, so the writer can read it while it prepares.
            writer.TotalRowCount = totalRows
            writer.OnPrepare()
            processStatusUpdater1.SetRunning(True)
            If isReady And pageSize > 0 And reader IsNot Nothing Then
                ' A DetailExportTask writer receives six or seven columns, depending on the
                ' physical-file option. Any other writer receives eight columns, which include a
                ' formatted value.
                If TypeOf writer Is DetailExportTask Then
                    ' Each pass writes one page, bracketed by OnBeginPage and OnEndPage.
                    ' Cancellation or an exception clears isReady, which stops further pages.
                    While writer.TotalRowCount > 0 And isReady
                        Try
                            writer.OnBeginPage()
                            rowIndex = 0
                            pageSize = writer.PageRowCount
                            ' AndAlso is needed here so that Read is not called once the page is
                            ' full. Otherwise one row would be consumed and dropped between pages.
                            While rowIndex < pageSize AndAlso reader.Read()
                                Dim sizeValue As Double = 0
                                ' Each field below becomes "" when the column is DBNull, so the
                                ' writer never receives DBNull.
                                If reader(ReportStrings.Κ) IsNot DBNull.Value Then
                                    Double.TryParse(reader(ReportStrings.Κ), sizeValue)
                                End If
                                If ExportOptions.FileOptions.ExportPhysicalFile Then
                                    ' With the physical-file option on, the row starts with cwo
                                    ' and includes the Ι column, giving seven values.
                                    writer.AddRow(New [Object]() {IIf(reader(ReportStrings.cwo) Is DBNull.Value, "", reader(ReportStrings.cwo)), IIf(reader(ReportStrings.Ι) Is DBNull.Value, "", reader(ReportStrings.Ι)), IIf(reader(ReportStrings.Λ) Is DBNull.Value, "", reader(ReportStrings.Λ)), IIf(reader(ReportStrings.Κ) Is DBNull.Value, "", reader(ReportStrings.Κ)), IIf(reader(ReportStrings.Μ) Is DBNull.Value, "", reader(ReportStrings.Μ)), IIf(reader(ReportStrings.Ο) Is DBNull.Value, "", reader(ReportStrings.Ο)), IIf(reader(ReportStrings.Π) Is DBNull.Value, "", reader(ReportStrings.Π))}, False, False, False, 2, False)
                                Else
                                    ' With the option off, Λ comes first, followed by cwo, and the
                                    ' Ι column is left out, giving six values.
                                    writer.AddRow(New [Object]() {IIf(reader(ReportStrings.Λ) Is DBNull.Value, "", reader(ReportStrings.Λ)), IIf(reader(ReportStrings.cwo) Is DBNull.Value, "", reader(ReportStrings.cwo)), IIf(reader(ReportStrings.Κ) Is DBNull.Value, "", reader(ReportStrings.Κ)), IIf(reader(ReportStrings.Μ) Is DBNull.Value, "", reader(ReportStrings.Μ)), IIf(reader(ReportStrings.Ο) Is DBNull.Value, "", reader(ReportStrings.Ο)), IIf(reader(ReportStrings.Π) Is DBNull.Value, "", reader(ReportStrings.Π))}, False, False, False, 2, False)
                                End If
                                rowIndex += 1
                                ' Progress is a percentage of the current page, not of the whole
                                ' export. For example, rowIndex 3 of pageSize 8 gives 37.5, which
                                ' CInt rounds to 38.
                                processStatusUpdater1.UpdateProgress(writer.ProcessText, CInt(rowIndex / pageSize * 100))
                                ' Clearing isReady ends the page loop after this page, Exit While
                                ' leaves this row loop, and OnEndPage still runs in Finally.
                                If processStatusUpdater1.IsCancelled() Then
                                    isReady = False
                                    Exit While
                                End If

                            End While
                        Catch ex As Exception
                            ' Clearing isReady makes this the last page. The error is logged and
                            ' shown to the user, and the Finally still closes the page.
                            isReady = False
                            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwy, New [Object]() {ReportStrings.cwz, ex.Message})
                            MessageBox.Show(processStatusUpdater1.OwnerWindow(), ex.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.[Error])
                        Finally
                            ' This sits in Finally so that every OnBeginPage is matched by an
                            ' OnEndPage, even after an error or a cancel.
                            writer.OnEndPage()
                        End Try
                    End While

                Else
                    ' This is the same paging scheme as the detail branch, with a different column
                    ' set.
                    While writer.TotalRowCount > 0 And isReady
                        Try
                            writer.OnBeginPage()
                            rowIndex = 0
                            pageSize = writer.PageRowCount
                            While rowIndex < pageSize AndAlso reader.Read()
                                Dim sizeValue As Double = 0
                                Dim otherValue As Double = 0
                                If reader(ReportStrings.Κ) IsNot DBNull.Value Then
                                    Double.TryParse(reader(ReportStrings.Κ), sizeValue)
                                End If
                                ' The fifth value is cxa formatted with ReportStrings.Δ. When cxa
                                ' is DBNull, ReportStrings.cxb is used instead of an empty string.
                                writer.AddRow(New [Object]() {IIf(reader(ReportStrings.cwo) Is DBNull.Value, "", reader(ReportStrings.cwo)), IIf(reader(ReportStrings.Ι) Is DBNull.Value, "", reader(ReportStrings.Ι)), IIf(reader(ReportStrings.Λ) Is DBNull.Value, "", reader(ReportStrings.Λ)), IIf(reader(ReportStrings.Κ) Is DBNull.Value, "", reader(ReportStrings.Κ)), IIf(reader(ReportStrings.cxa) Is DBNull.Value, ReportStrings.cxb, Convert.ToDouble(reader(ReportStrings.cxa)).ToString(ReportStrings.Δ)), IIf(reader(ReportStrings.Μ) Is DBNull.Value, "", reader(ReportStrings.Μ)), IIf(reader(ReportStrings.Ο) Is DBNull.Value, "", reader(ReportStrings.Ο)), IIf(reader(ReportStrings.Π) Is DBNull.Value, "", reader(ReportStrings.Π))}, False, False, False, 2, False)
                                rowIndex += 1
                                ' Progress is per page here as well, and it reaches 100 when the
                                ' page fills.
                                processStatusUpdater1.UpdateProgress(writer.ProcessText, CInt(rowIndex / pageSize * 100))
                                If processStatusUpdater1.IsCancelled() Then
                                    isReady = False
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            isReady = False
                            ' This branch logs under cww, while the detail branch logs under cwy.
                            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cww, New [Object]() {ReportStrings.cwz, ex.Message})
                            MessageBox.Show(processStatusUpdater1.OwnerWindow(), ex.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.[Error])
                        Finally
                            writer.OnEndPage()
                        End Try
                    End While
                End If

            Else
                ' This is reached when setup failed, when the count is zero, or when there is no
                ' reader. The writer then gets one single-cell row with ReportStrings.cxc.
                writer.AddRow(New [Object]() {ReportStrings.cxc}, False, False, False, 2, False)
            End If

            ' The final progress report of 100 runs even after a cancel, because cancelling only
            ' ends the loops.
            processStatusUpdater1.UpdateProgress(ReportStrings.cxd, 100)
        Catch ex As Exception
            ' Failures in OnPrepare, or in any step outside the page Try, are logged only, with no
            ' message box.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cww, New [Object]() {ReportStrings.cwz, ex.Message})
        Finally
            ' OnEnd is called on every path, before the reader and connection are released.
            writer.OnEnd()
            If reader IsNot Nothing Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If
                reader = Nothing
            End If
            If connection IsNot Nothing Then
                ' The connection is closed only if it is still open, and it is disposed in either
                ' case.
                If connection.State <> ConnectionState.Closed Then
                    connection.Close()
                End If
                connection.Dispose()
                connection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box shows the panel and rebuilds the report from the database. Unchecking only
    ''' hides the panel, with no rebuild.
    ''' </summary>
    Private Sub OnPhysicalExportToggled(ByVal sender As [Object], ByVal e As System.EventArgs)
        If physicalExportCheckBox.Checked Then
            physicalExportPanel.Visible = True
            BuildReportFromDatabase()
        Else
            physicalExportPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Selected index 0 hides cwm, shows cwn and sorts ascending by cwo. Any other index shows cwm,
    ''' hides cwn and sorts by cwm.
    ''' </summary>
    Private Sub UpdateColumnSorting(ByVal sender As [Object], ByVal e As EventArgs)
        Try
            Dim grid As DataGridView = DirectCast(DirectCast(mailBox1, ReportPages.ContentTreeForm).ContentView, DataGridView)
            Dim sortByName As Boolean = summarySortComboBox.SelectedIndex = 0
            ' An empty grid is skipped, so the column lookups below are not reached before columns
            ' exist.
            If grid.Columns.Count > 0 Then
                If sortByName Then
                    grid.Columns(ReportStrings.cwm).Visible = False
                    grid.Columns(ReportStrings.cwn).Visible = True
                    grid.Sort(grid.Columns(ReportStrings.cwo), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    grid.Columns(ReportStrings.cwm).Visible = True
                    grid.Columns(ReportStrings.cwn).Visible = False
                    grid.Sort(grid.Columns(ReportStrings.cwm), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwr, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This does the same as UpdateColumnSorting but without the column-count check. Any failure in
    ''' the lookups or the sort is logged under cwq and swallowed.
    ''' </summary>
    Private Sub UpdateColumnSortingSimple(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim grid As DataGridView = DirectCast(DirectCast(mailBox1, ReportPages.ContentTreeForm).ContentView, DataGridView)
            Dim sortByName As Boolean = summarySortComboBox.SelectedIndex = 0
            If sortByName Then
                grid.Columns(ReportStrings.cwm).Visible = False
                grid.Columns(ReportStrings.cwn).Visible = True
                grid.Sort(grid.Columns(ReportStrings.cwo), System.ComponentModel.ListSortDirection.Ascending)
            Else
                grid.Columns(ReportStrings.cwm).Visible = True
                grid.Columns(ReportStrings.cwn).Visible = False
                grid.Sort(grid.Columns(ReportStrings.cwm), System.ComponentModel.ListSortDirection.Ascending)
            End If
        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwq, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' This applies the same visibility and sort switch to the spTreeView1 grid, driven by
    ''' detailSortComboBox instead of summarySortComboBox.
    ''' </summary>
    Private Sub UpdateSecondaryColumnSorting(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim grid As DataGridView = DirectCast(DirectCast(spTreeView1, ReportPages.ContentTreeForm).ContentView, DataGridView)
            Dim sortByName As Boolean = detailSortComboBox.SelectedIndex = 0
            If grid.Columns.Count > 0 Then
                If sortByName And grid.Columns.Count > 0 Then
                    grid.Columns(ReportStrings.cwm).Visible = False
                    grid.Columns(ReportStrings.cwn).Visible = True
                    grid.Sort(grid.Columns(ReportStrings.cwo), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    grid.Columns(ReportStrings.cwm).Visible = True
                    grid.Columns(ReportStrings.cwn).Visible = False
                    grid.Sort(grid.Columns(ReportStrings.cwm), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwp, ex.Message)
        End Try
    End Sub

    Private Sub StartGridExport(ByVal sender As Object, ByVal e As EventArgs)
        ' The exporter wraps the DataGridView under spTreeView1. The two checkboxes pass on the
        ' include-header and open-after-export choices.
        Dim exporter As New GridExporter(Me, DirectCast(DirectCast(spTreeView1, ReportPages.ContentTreeForm).ContentView, DataGridView), ReportStrings.cwl)
        ExportGridView(exporter, includeHeaderCheckBox.Checked, openAfterExportCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Returns True only when the settings file exists, its cwi table has at least one row with a
    ''' non-empty cwj field, and the physical-file export option is on.
    ''' </summary>
    Private Function HasExportableSettings() As Boolean
        Dim hasValue As Boolean = False
        Dim settingsFile As String = ActivityLogPath & ReportStrings.cwh
        Dim exportPhysical As Boolean = False

        Try
            ' The exporter is built with empty arguments only to use its StoreDataSet for reading
            ' the XML.
            Dim dataStore As New ListExport.ListExporter("", "", "", Nothing, Nothing, False, False, "")
            If File.Exists(settingsFile) Then
                dataStore.StoreDataSet.ReadXml(settingsFile)
                ' If the XML has no cwi table, the lookup yields Nothing and the loop below
                ' throws. The exception is caught and logged, and the function returns False.
                Dim settingsTable As DataTable = dataStore.StoreDataSet.Tables(ReportStrings.cwi)
                For Each settingsRow As DataRow In settingsTable.Rows
                    If Not String.IsNullOrEmpty(settingsRow(ReportStrings.cwj).ToString) Then
                        hasValue = True
                    End If
                Next
                If settingsTable IsNot Nothing Then
                    settingsTable.Dispose()
                End If
                ' The option is read only when the file exists, so a missing file always yields
                ' False.
                exportPhysical = ExportOptions.FileOptions.ExportPhysicalFile
            End If
        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwk, ex.Message)
        End Try

        If Not hasValue OrElse Not exportPhysical Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub ExportCurrentView(ByVal sender As Object, ByVal e As EventArgs)
        Dim logFile As String = ActivityLogPath & ReportStrings.cwf
        ' The cached report is cleared before either path runs, so it is rebuilt each time.
        cachedReport = Nothing

        ' When the log file and exportable settings are both present, the tree under mailBox1 is
        ' exported as an activity summary. Otherwise its flat grid view is filled.
        If File.Exists(logFile) AndAlso HasExportableSettings() Then

            Dim exporter As New GridExporter(Me, DirectCast(DirectCast(mailBox1, ReportPages.ContentTreeForm).ContentTreeView, ExportControls.ContentTree), ReportStrings.cwg, True)
            ShowActivitySummary(exporter, includeFoldersCheckBox.Checked, includeItemsCheckBox.Checked, includeListsCheckBox.Checked, includeSitesCheckBox.Checked)
        Else
            Dim exporter As New GridExporter(Me, DirectCast(DirectCast(mailBox1, ReportPages.ContentTreeForm).ContentView, DataGridView), ReportStrings.cwg)
            FillReportRows(exporter, includeFoldersCheckBox.Checked, includeItemsCheckBox.Checked, includeListsCheckBox.Checked, includeSitesCheckBox.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Builds the row on the calling thread and adds it through grid.Invoke, so the Rows.Add call
    ''' runs on the thread that owns the grid.
    ''' </summary>
    Private Sub AddGridRow(ByVal grid As DataGridView, ByVal values() As Object, Optional ByVal bold As Boolean = False, Optional ByVal highlightError As Boolean = False, Optional ByVal alignment As System.Windows.Forms.DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal firstCellAlignment As System.Windows.Forms.DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim newRow As New DataGridViewRow
        newRow.CreateCells(grid, values)

        If bold Then
            newRow.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        newRow.DefaultCellStyle.Alignment = alignment
        ' The first cell's style overrides the row default, so column 0 can align differently from
        ' the other cells.
        newRow.Cells(0).Style.Alignment = firstCellAlignment
        If highlightError Then
            newRow.DefaultCellStyle.ForeColor = Color.Red
        End If
        grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New [Object]() {newRow})
    End Sub

    ''' <summary>
    ''' The row's Tag records linkColumn so later handlers can find which cell holds the link.
    ''' </summary>
    Private Sub AddHighlightedGridRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean)
        Dim newRow As New DataGridViewRow
        newRow.CreateCells(grid, values)
        newRow.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        newRow.Tag = linkColumn
        ' Only an enabled link is styled with a blue underline. Otherwise the cell created from
        ' the column template is replaced with a plain text cell.
        If isLink And Not isDisabled Then
            newRow.Cells(linkColumn).Style.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Underline)
            newRow.Cells(linkColumn).Style.ForeColor = Color.Blue
        Else
            newRow.Cells(linkColumn) = New DataGridViewTextBoxCell
            ' A replacement cell starts empty, so the value from the original array has to be
            ' copied into it.
            newRow.Cells(linkColumn).Value = values(linkColumn)
        End If
        grid.Invoke(New AddRowDelegate(AddressOf grid.Rows.Add), New [Object]() {newRow})
    End Sub

    ''' <summary>
    ''' The first call, made while currentPath is empty, only records the path from values(0) with
    ''' its trailing slashes removed. Later calls add a row under parentRow only when the row's
    ''' parent path equals currentPath.
    ''' </summary>
    Private Sub AddFolderRowToGroup(ByVal parentRow As ExportControls.GridRow, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal level As Int16)
        ' ReportStrings.crz is removed and trailing whitespace is trimmed before the path is
        ' compared.
        values(0) = values(0).ToString.Replace(ReportStrings.crz, "").TrimEnd()
        If Not String.IsNullOrEmpty(currentPath) Then
            ' Once currentPath is set, values(0) must contain a '/'. Otherwise LastIndexOf returns
            ' -1 and Substring throws.
            Dim folderPath As String = values(0)
            Dim slashIndex = folderPath.LastIndexOf("/"c)
            folderPath = folderPath.Substring(0, slashIndex)
            ' For the site matching cvm, a parent ending in cwd or cwe loses one more segment. For
            ' example, "a/b/c" first becomes "a/b", and then "a" if "a/b" has one of those
            ' endings.
            If String.Equals(currentSite, ReportStrings.cvm) Then
                If (folderPath.EndsWith(ReportStrings.cwd) Or folderPath.EndsWith(ReportStrings.cwe)) Then
                    slashIndex = folderPath.LastIndexOf("/"c)
                    folderPath = folderPath.Substring(0, slashIndex)
                End If
            End If
            If String.Equals(currentPath, folderPath) Then
                ' At level 0 the row is added directly, marked with NodeState 6 and counted. At
                ' deeper levels a bold group row is added with a child row holding the same
                ' values, and childRowCount is not incremented.
                If level = 0 Then
                    Dim addedRow = parentRow.Children.Add(values)
                    addedRow.NodeState = 6
                    childRowCount += 1
                Else
                    Dim groupRow = parentRow.Children.Add(values)
                    Dim boldFont As New Font(parentRow.DefaultCellStyle.Font, FontStyle.Bold)
                    groupRow.DefaultCellStyle.Font = boldFont
                    groupRow.NodeState = 6
                    groupRow.Children.Add(values)
                End If
            End If
        Else
            currentPath = values(0).ToString.TrimEnd("/"c)
        End If
    End Sub

    ''' <summary>
    ''' This matches AddFolderRowToGroup, except that no NodeState is set on the rows it adds.
    ''' </summary>
    Private Sub AddFolderRow(ByVal parentRow As ExportControls.GridRow, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal level As Int16)
        values(0) = values(0).ToString.Replace(ReportStrings.crz, "").TrimEnd()
        If Not String.IsNullOrEmpty(currentPath) Then
            Dim folderPath As String = values(0)
            Dim slashIndex = folderPath.LastIndexOf("/"c)
            folderPath = folderPath.Substring(0, slashIndex)
            If String.Equals(currentSite, ReportStrings.cvm) Then
                If (folderPath.EndsWith(ReportStrings.cwd) Or folderPath.EndsWith(ReportStrings.cwe)) Then
                    slashIndex = folderPath.LastIndexOf("/"c)
                    folderPath = folderPath.Substring(0, slashIndex)
                End If
            End If
            If String.Equals(currentPath, folderPath) Then
                If level = 0 Then
                    Dim addedRow = parentRow.Children.Add(values)
                    childRowCount += 1
                Else
                    Dim groupRow = parentRow.Children.Add(values)
                    Dim boldFont As New Font(parentRow.DefaultCellStyle.Font, FontStyle.Bold)
                    groupRow.DefaultCellStyle.Font = boldFont
                    groupRow.Children.Add(values)
                End If
            End If
        Else
            ' This first call only records the reference path and adds nothing.
            currentPath = values(0).ToString.TrimEnd("/"c)
        End If
    End Sub

    Private Sub PopulateExportData(ByVal tree As ExportControls.ContentTree, ByVal sourcePath As String, ByVal sourceName As String)
        ' The source is rebuilt on each call, replacing the exportSource field.
        exportSource = New ExportDataSource(sourcePath, sourceName)
        Try
            If exportSource IsNot Nothing Then
                ' Sites, lists, folders and items are added to the tree in that order. Each group
                ' is added only when its checkbox is ticked.
                AddSiteNodes(tree, exportSource.Sites, includeSitesCheckBox.Checked)
                AddNodes(tree, exportSource.Lists, includeListsCheckBox.Checked)
                AddNodes(tree, exportSource.Folders, includeFoldersCheckBox.Checked)
                AddNodes(tree, exportSource.Items, includeItemsCheckBox.Checked)
                Exit Sub
            End If
        Catch ex As Exception
            ' A failure stops the adding partway, so the tree may keep any groups already added.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwb, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the path starts with any of the seven prefixes cvt to cvz, compared with
    ''' the invariant culture and ignoring case. The first match returns immediately.
    ''' </summary>
    Private Function IsKnownPathPrefix(ByVal path As String) As Boolean
        Dim result As Boolean = False
        Try

            If path.StartsWith(ReportStrings.cvt, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If
            If path.StartsWith(ReportStrings.cvu, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            If path.StartsWith(ReportStrings.cvv, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            If path.StartsWith(ReportStrings.cvw, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            If path.StartsWith(ReportStrings.cvx, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            If path.StartsWith(ReportStrings.cvy, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            If path.StartsWith(ReportStrings.cvz, StringComparison.InvariantCultureIgnoreCase) Then
                result = True
                Return result
            End If

            result = False
        Catch ex As Exception
            ' Any exception, including one from a Nothing path, is logged, and the function
            ' returns False.
            Logging.LogManager.Instance.WriteToLog(ReportStrings.csc, ReportStrings.cwa, ex.Message)
        End Try
        Return result
    End Function

#End Region

End Class
End Namespace
