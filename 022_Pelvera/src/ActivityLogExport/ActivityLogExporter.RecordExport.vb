' Exports the activity log database into one or more worksheets of a spreadsheet file, and handles
' the result grid's open-file interactions. ExportRecords reads counts and a filtered row set from
' the log database over one OleDb connection. It copies the rows into a DataTable page by page and
' hands each page to OpenXmlManager.Write. ExecuteCommand runs a single non-query on a fresh
' connection and reports success as a Boolean, and AddDataRow appends an object array as a row;
' the nested writer classes use both. The grid handlers share the
' _dataGridViewCellContentDoubleClick flag: a mouse-down records whether the left button was used,
' and a click opens the row's file only when it was.
Imports System.Data.OleDb
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Data
Imports System.Text
Imports System.Windows.Forms
Imports ActivityLogExport.f

Namespace ActivityLogExport
Partial Public Class ActivityLogExporter
    Inherits AppUtilities.ExportJobBase


#Region "Activity Log"
    ''' <summary>
    ''' Each Boolean flag adds one filter fragment to the select query, and all four default to
    ''' True. strFilePath is passed unchanged to every OpenXmlManager.Write call, so several pages
    ''' land as separate sheets in the same workbook.
    ''' </summary>
    Private Sub ExportRecords(ByVal strFilePath As String, Optional ByVal bLibrary As Boolean = True, Optional ByVal bSetting As Boolean = True, Optional ByVal bView As Boolean = True, Optional ByVal bUser As Boolean = True)
        Dim reader As OleDbDataReader = Nothing
        Dim oleDBConnection As OleDbConnection = Nothing
        Dim command As OleDbCommand = Nothing
        Dim commandActivity As OleDbCommand = Nothing
        ' Holds the total row count from LogCountQuery. It drives the paging loop and is reduced
        ' as each page is taken, so it ends at 0 after the last page.
        Dim activitycount As Int64 = 0
        Dim strSheetName As String = Nothing
        Dim dtActivityError As DataTable
        Dim strLibrary As String
        Dim strsetting As String
        Dim strView As String
        Dim strUser As String
        Dim ldCount As Long
        Dim lsCount As Long
        Dim luCount As Long
        Dim laCount As Long
        Dim icountt As Int32
        Dim strSQL As String
        Dim strKey As String
        ' Set only after the reader is open. It gates the paging loop, and it is cleared if
        ' reading a page fails, which ends paging but still lets the final write run.
        Dim isErrorDataAvailable As Boolean = False

        Dim strActivityKey1 As String = ResourceStrings.ActivityLogKey
        strSQL = ""
        strKey = ""
        Try
            ' The connection string is the result of AppUtilities.ConnectionStrings.Decrypt
            ' applied to ActivityLogPath joined to the log file name, with
            ' ResourceStrings.ActivityLogKey. The same connection serves the count queries and the
            ' reader.
            Dim sb1 As New StringBuilder(AppUtilities.ConnectionStrings.Decrypt(ActivityLogPath & ResourceStrings.ActivityLogFileName, strActivityKey1))
            oleDBConnection = New OleDbConnection(sb1.ToString)
            oleDBConnection.Open()
            activitycount = 0
            commandActivity = New OleDbCommand
            commandActivity.Connection = oleDBConnection
            commandActivity.CommandText = ResourceStrings.LogCountQuery
            ' The five counts reuse one command by swapping CommandText. A scalar of Nothing (no
            ' rows) converts to 0. Any exception here skips the reader and leaves the loop
            ' disabled.
            activitycount = Convert.ToInt64(commandActivity.ExecuteScalar())
            commandActivity.CommandText = ResourceStrings.LibraryCountQuery
            ldCount = Convert.ToInt64(commandActivity.ExecuteScalar())
            commandActivity.CommandText = ResourceStrings.SettingCountQuery
            lsCount = Convert.ToInt64(commandActivity.ExecuteScalar())
            commandActivity.CommandText = ResourceStrings.UserCountQuery
            luCount = Convert.ToInt64(commandActivity.ExecuteScalar())
            commandActivity.CommandText = ResourceStrings.ActivityCountQuery
            laCount = Convert.ToInt64(commandActivity.ExecuteScalar())

            ' The labels show the library, setting, user and activity counts; the total in
            ' activitycount is used only for paging.
            lblLibraryCount.Text = ldCount & ResourceStrings.LibraryCountSuffix
            lblSettingCount.Text = lsCount & ResourceStrings.SettingCountSuffix
            lblUserCount.Text = luCount & ResourceStrings.UserCountSuffix
            lblActivityCount.Text = laCount & ResourceStrings.ActivityCountSuffix

            strsetting = String.Empty
            strLibrary = String.Empty
            strView = String.Empty
            strUser = String.Empty

            ' Each enabled flag maps to its ResourceStrings filter and each disabled one to an
            ' empty string, which the appending steps below then skip.
            If bSetting Then
                strsetting = ResourceStrings.SettingFilter
            Else
                strsetting = ""
            End If

            If bLibrary Then
                strLibrary = ResourceStrings.LibraryFilter
            Else
                strLibrary = ""
            End If

            If bView Then
                strView = ResourceStrings.ViewFilter
            Else
                strView = ""
            End If

            If bUser Then
                strUser = ResourceStrings.UserFilter
            Else
                strUser = ""
            End If
            strSQL = ResourceStrings.LogSelectQuery

            ' Fragments are appended in the fixed order setting, library, view, user, each
            ' preceded by FilterSeparator. With only bSetting and bUser set, the query becomes
            ' LogSelectQuery, separator, setting filter, separator, user filter.
            If Not String.IsNullOrEmpty(strsetting) Then strSQL = strSQL & ResourceStrings.FilterSeparator & strsetting
            If Not String.IsNullOrEmpty(strLibrary) Then strSQL = strSQL & ResourceStrings.FilterSeparator & strLibrary
            If Not String.IsNullOrEmpty(strView) Then strSQL = strSQL & ResourceStrings.FilterSeparator & strView
            If Not String.IsNullOrEmpty(strUser) Then strSQL = strSQL & ResourceStrings.FilterSeparator & strUser
            command = New OleDbCommand(strSQL, oleDBConnection)
            ' The reader stays open past this Try so the paging loop below can keep reading from
            ' it. It and the connection are closed only in the second Finally.
            reader = command.ExecuteReader()

            isErrorDataAvailable = True
        Catch ex As Exception

            ' A failure anywhere above is logged but not shown. isErrorDataAvailable stays False,
            ' so the loop is skipped and the final write still produces a sheet holding only the
            ' heading row.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory, ResourceStrings.LogErrorLevel, ResourceStrings.ActivityAccessError, ex.Message)
        Finally
            ' Only the commands are disposed here; the reader and connection must stay open for
            ' the export.
            If Not commandActivity Is Nothing Then
                commandActivity.Dispose()
                commandActivity = Nothing
            End If
            If Not command Is Nothing Then
                command.Dispose()
                command = Nothing
            End If
        End Try
        dtActivityError = New DataTable
        icountt = 0
        Dim iStart As Int32 = CType(activitycount, Int32)
        Try
            ' Progress starts at 0 in marquee style. Percentages are later reported per page, not
            ' for the whole export.
            UpdateHost.OnProcessStatusUpdate(ResourceStrings.ExportingStatus, 0)
            UpdateHost.MarqueeStyle = True
            ' Seven text columns; the same table object is reused for every page.
            dtActivityError.Columns.Add(ResourceStrings.SerialNumberColumn)
            dtActivityError.Columns.Add(ResourceStrings.ActivityColumn)
            dtActivityError.Columns.Add(ResourceStrings.ErrorTitleColumn)
            dtActivityError.Columns.Add(ResourceStrings.UserColumn)
            dtActivityError.Columns.Add(ResourceStrings.MessageColumn)
            dtActivityError.Columns.Add(ResourceStrings.CreatedDateColumn)
            dtActivityError.Columns.Add(ResourceStrings.DetailsColumn)


            ' The first row holds column captions rather than data, so every written sheet starts
            ' with a heading row. The serial number column is captioned with the IdColumn name,
            ' and the error title and created date columns use separate header strings.
            Dim drError As DataRow = dtActivityError.NewRow

            drError(ResourceStrings.SerialNumberColumn) = ResourceStrings.IdColumn
            drError(ResourceStrings.ActivityColumn) = ResourceStrings.ActivityColumn
            drError(ResourceStrings.ErrorTitleColumn) = ResourceStrings.ErrorTitleHeader
            drError(ResourceStrings.MessageColumn) = ResourceStrings.MessageColumn
            drError(ResourceStrings.UserColumn) = ResourceStrings.UserColumn
            drError(ResourceStrings.CreatedDateColumn) = ResourceStrings.CreatedDateHeader
            drError(ResourceStrings.DetailsColumn) = ResourceStrings.DetailsColumn

            dtActivityError.Rows.Add(drError)
            ' The caption values are kept so the heading row can be restored after each page is
            ' cleared.
            Dim headingValues As Object() = drError.ItemArray

            ' Splits the total into pages of at most 65535 rows. A count of 140000 gives pages of
            ' 65535, 65535 and 8930. After each page, while rows remain, that page is written under
            ' its strSheetName and cleared to the heading row. The last page is left for the write after the loop.
            Do While (activitycount > 0 And isErrorDataAvailable)

                If activitycount >= 65535 Then
                    iStart = 65535
                    activitycount = CType(activitycount - 65535, Int64)
                Else

                    iStart = CType(activitycount, Int32)
                    activitycount = 0
                End If
                ' The first page has no suffix and later pages append icountt, so three pages are
                ' named ActivityLogSheet, ActivityLogSheet1 and ActivityLogSheet2.
                strSheetName = CStr(ResourceStrings.ActivityLogSheet & IIf(icountt = 0, "", icountt))

                UpdateHost.MarqueeStyle = True
                Dim iCurrent As Int64 = 0
                Dim iPageCount As Int64 = iStart
                Try
                    UpdateHost.CanCancel = True
                    iCurrent = 0
                    iPageCount = iStart
                    If iPageCount > 0 And Not reader Is Nothing Then
                        ' AndAlso checks the page size before Read is called, so no row is
                        ' consumed past the page boundary. If the reader runs out first, the page
                        ' is simply shorter.
                        While iCurrent < iPageCount AndAlso reader.Read

                            Dim drActivity As DataRow = dtActivityError.NewRow
                            ' Each DBNull field becomes an empty string. Fields are read by their
                            ' ResourceStrings names, so the query's columns must carry those names
                            ' or the indexer throws; that exception is caught below and stops
                            ' paging.
                            drActivity(ResourceStrings.SerialNumberColumn) = IIf(reader(ResourceStrings.IdColumn) Is DBNull.Value, "", reader(ResourceStrings.IdColumn))
                            drActivity(ResourceStrings.ActivityColumn) = IIf(reader(ResourceStrings.ActivityField) Is DBNull.Value, "", reader(ResourceStrings.ActivityField))
                            drActivity(ResourceStrings.ErrorTitleColumn) = IIf(reader(ResourceStrings.ErrorTitleField) Is DBNull.Value, "", reader(ResourceStrings.ErrorTitleField))
                            drActivity(ResourceStrings.MessageColumn) = IIf(reader(ResourceStrings.MessageColumn) Is DBNull.Value, "", reader(ResourceStrings.MessageColumn))
                            drActivity(ResourceStrings.UserColumn) = IIf(reader(ResourceStrings.UserColumn) Is DBNull.Value, "", reader(ResourceStrings.UserColumn))
                            ' A null created date is stored as Nothing, otherwise the row's own date.
                            drActivity(ResourceStrings.CreatedDateColumn) = IIf(reader(ResourceStrings.CreatedDateColumn) Is DBNull.Value, Nothing, reader(ResourceStrings.CreatedDateColumn))
                            drActivity(ResourceStrings.DetailsColumn) = IIf(reader(ResourceStrings.DetailsColumn) Is DBNull.Value, "", reader(ResourceStrings.DetailsColumn))
                            dtActivityError.Rows.Add(drActivity)
                            iCurrent += 1

                            ' Integer percent of this page only, sent whenever it is a multiple of
                            ' 5, so many consecutive rows report the same value. For a full page
                            ' of 65535 rows, rows 2950 through 3604 all round to 5.
                            Dim percentage As Integer = CType((iCurrent / iPageCount * 100), Integer)
                            If percentage Mod 5 = 0 Then
                                UpdateHost.OnProcessStatusUpdate(ResourceStrings.ErrorLogStatus, CType((iCurrent / iPageCount * 100), Integer))
                            End If

                        End While
                    Else
                        ' Reached only when the page size is 0 or the reader is missing. Rows.Add
                        ' with two values fills the serial and activity columns and leaves the
                        ' rest empty.
                        dtActivityError.Rows.Add("", ResourceStrings.NoDataAvailable)
                    End If
                Catch ex As Exception
                    ' Clearing the flag ends the loop after this page and blocks the mid-loop
                    ' write, so rows read before the error are still saved by the final write.
                    isErrorDataAvailable = False
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.LogCategory, ResourceStrings.LogErrorLevel, ResourceStrings.ActivityRetrievalError, ex.Message)
                    MessageBox.Show(DirectCast(UpdateHost.UpdaterUI, System.Windows.Forms.IWin32Window), ex.Message, CStr(0), MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try
                ' A page is written here only when more rows remain; the last page is always left
                ' in the table.
                If activitycount > 0 And isErrorDataAvailable Then
                    OpenXmlManager.Write(strFilePath, strSheetName, dtActivityError)
                    dtActivityError.Rows.Clear()
                    ' Rows.Clear also removed the heading row, so it is re-added from the saved
                    ' values before the next page.
                    dtActivityError.Rows.Add(headingValues)
                    icountt += 1
                End If
            Loop

            ' This final write targets LogSheetName when the log fits one page, else the last page's strSheetName.
            OpenXmlManager.Write(strFilePath, CStr(IIf(icountt = 0, ResourceStrings.LogSheetName, strSheetName)), dtActivityError)
        Catch ex As Exception
            ' Errors from writing, including those from OpenXmlManager.Write, are logged and
            ' shown. The Finally block still closes the reader and the connection.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.SaveLogCategory, ResourceStrings.SaveLogLevel, ResourceStrings.FileSaveError, ex.Message)
            MessageBox.Show(DirectCast(UpdateHost.UpdaterUI, System.Windows.Forms.IWin32Window), ex.Message, ResourceStrings.FileSaveError, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        Finally
            ' The reader is closed before the connection it reads from.
            If Not reader Is Nothing Then
                reader.Close()
                reader = Nothing
            End If
            If Not oleDBConnection Is Nothing Then
                If oleDBConnection.State <> ConnectionState.Closed Then oleDBConnection.Close()
                oleDBConnection.Dispose()
                oleDBConnection = Nothing
            End If
            If Not dtActivityError Is Nothing Then
                dtActivityError.Dispose()
                dtActivityError = Nothing
            End If
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Opens its own connection for a single non-query, so it does not depend on any connection a
    ''' caller holds. Returns True on success. On failure it logs the command text with the error,
    ''' shows the error in a message box and returns False.
    ''' </summary>
    Private Function ExecuteCommand(ByVal strConnectionString As String, ByVal sqlCmnd As String) As Boolean
        Dim command1 As OleDbCommand = Nothing
        Dim oleDBConnection As OleDbConnection = Nothing
        Dim bSuccess As Boolean = True
        Try
            UpdateHost.OnProcessStatusUpdate(ResourceStrings.UpdatingStatus, 0)
            oleDBConnection = New OleDbConnection(strConnectionString)
            oleDBConnection.Open()
            command1 = New OleDbCommand
            command1.Connection = oleDBConnection
            ' Both branches set the same text and call ExecuteNonQuery, so TaskType does not
            ' change what runs.
            If TaskType = ResourceStrings.UpdateTaskType Then
                command1.CommandText = sqlCmnd
                command1.ExecuteNonQuery()
            Else
                command1.CommandText = sqlCmnd
                command1.ExecuteNonQuery()
            End If
            bSuccess = True


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.DatabaseCategory, ResourceStrings.UpdateFailed, sqlCmnd, ex.Message)
            MessageBox.Show(DirectCast(UpdateHost.UpdaterUI, System.Windows.Forms.IWin32Window), ex.Message, ResourceStrings.SqlErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            bSuccess = False
        Finally
            If Not command1 Is Nothing Then
                command1.Dispose()
                command1 = Nothing
            End If
            If Not oleDBConnection Is Nothing Then
                If oleDBConnection.State <> ConnectionState.Closed Then oleDBConnection.Close()
                oleDBConnection.Dispose()
                oleDBConnection = Nothing
            End If
        End Try
        Return bSuccess
    End Function

    ''' <summary>
    ''' Assigning ItemArray fills the columns by position; an array longer than the table's column
    ''' count throws.
    ''' </summary>
    Private Sub AddDataRow(ByVal dt As DataTable, ByVal values As Object())
        Dim dr As DataRow = dt.NewRow
        dr.ItemArray = values
        dt.Rows.Add(dr)
    End Sub

    ''' <summary>
    ''' Opens the current row's file only if the preceding mouse-down used the left button.
    ''' </summary>
    Private Sub OnGridClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If _dataGridViewCellContentDoubleClick Then
            OpenCurrentRowFile(CType(sender, DataGridView))
        End If
    End Sub


    ''' <summary>
    ''' Enter without Alt, Control or Shift opens the current row's file and marks the key as
    ''' handled.
    ''' </summary>
    Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
            OpenCurrentRowFile(CType(sender, DataGridView))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' For cells whose value is an Icon, the tooltip is taken from the cell's Tag as a string;
    ''' other cells are left unchanged.
    ''' </summary>
    Private Sub OnCellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
        Dim DataGridView As DataGridView = CType(sender, DataGridView)
        If Not e.Value Is Nothing Then
            If e.Value.GetType() Is GetType(System.Drawing.Icon) Then
                DataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = CType(DataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records on every mouse-down whether the left button was pressed; OnGridClick reads this
    ''' flag.
    ''' </summary>
    Private Sub OnGridMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        _dataGridViewCellContentDoubleClick = (e.Button = MouseButtons.Left)
    End Sub

    ' Performs action based on the current cell.
    ' This opens the file whose path is in the cell that the current row's tag points to, if that file exists.
    Private Sub OpenCurrentRowFile(ByVal dataGridView As DataGridView)
        Dim dataGridViewRow As DataGridViewRow = Nothing
        Try
            dataGridViewRow = dataGridView.CurrentRow
            If Not dataGridViewRow Is Nothing AndAlso Not dataGridViewRow.Tag Is Nothing Then
                ' The row's Tag must hold a column index that CInt can convert; a non-numeric Tag
                ' throws and is only logged.
                Dim fileLocation As String = CStr(dataGridViewRow.Cells(CInt(dataGridViewRow.Tag)).Value)
                If System.IO.File.Exists(fileLocation) Then
                    ' Process.Start with a file path opens the file with its associated
                    ' application.
                    System.Diagnostics.Process.Start(fileLocation)
                Else
                    MessageBox.Show(String.Concat(ResourceStrings.FileNotFoundPrefix, fileLocation, ResourceStrings.FileNotFoundSuffix), ResourceStrings.FileNotFoundTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            ' Failures here are logged without any message to the user.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.OpenFileCategory, ResourceStrings.OpenFileFailed, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Set by OnGridMouseDown and read by OnGridClick; it is False until the first mouse-down.
    ''' </summary>
    Private _dataGridViewCellContentDoubleClick As Boolean
End Class

End Namespace
