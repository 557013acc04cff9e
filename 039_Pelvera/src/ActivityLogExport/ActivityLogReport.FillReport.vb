' Fills a report builder with rows read from the activity log database, in two forms: a full
' activity listing and a filtered listing with a different set of columns. Each method works in
' two phases. A first Try opens an OleDb connection, reads a row count with a scalar query and
' opens a data reader. A second Try then drives the builder in the order OnPrepare, then
' OnBeginPage/AddRow/OnEndPage for each page, then OnEnd. The reader and connection are shared by
' both phases and closed only in the second phase's Finally; errors are logged rather than
' rethrown.
Namespace ActivityLogExport
Partial Public Class ActivityLogReport
    Inherits AppHost.ExportTaskBase
#Region "Reports "

#Region "Activity Report "


    ''' <summary>
    ''' Generates activity report
    ''' </summary>
    ''' <param name="e">ReportBuilder it is internal class for this partial class</param>
    Private Sub FillReport(ByVal e As ReportBuilder)

        ' Object locals start as Nothing, so if setup fails part way, the Nothing checks further
        ' down skip whatever was never created.
        Dim oConnection As OleDb.OleDbConnection
        Dim dbRdr As OleDb.OleDbDataReader
        Dim oAudit As OleDb.OleDbCommand
        Dim iRowCount As Long
        Dim oRowCountComm As OleDb.OleDbCommand
        Dim oConnectionString As System.Text.StringBuilder
        Dim iTotalRows As Long
        Dim bDataAvailable As Boolean = False
        Dim strProcessText As String = ExportWizard.Strings2.ActivityReportProcessText()

        Try
            ' The connection string is built from ActivityLogPath joined with the log file name,
            ' with the process text passed to the builder as well.
            oConnectionString = New System.Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & ExportWizard.Strings2.ActivityLogFileName(), strProcessText))
            oConnection = New OleDb.OleDbConnection(oConnectionString.ToString())
            oConnection.Open()

            'Get total rows based on condition in the activity log
            iRowCount = 0
            oRowCountComm = New OleDb.OleDbCommand()
            oRowCountComm.Connection = oConnection
            oRowCountComm.CommandText = ExportWizard.Strings2.ActivityReportRowCountQuery()
            ' The count comes from a separate scalar query run before the reader is opened. It
            ' becomes e.TotalRowCount and decides whether any data rows are read at all.
            iRowCount = Convert.ToInt64(oRowCountComm.ExecuteScalar())
            oAudit = New OleDb.OleDbCommand(ExportWizard.Strings2.ActivityReportQuery(), oConnection)
            dbRdr = oAudit.ExecuteReader()
            ' Set only after every setup step has succeeded; any exception above leaves it False,
            ' and the report then gets the no-data row instead.
            bDataAvailable = True
        Catch ex As Exception
            ' Setup failures are logged and swallowed so that the second phase still runs, and the
            ' builder is still prepared and ended.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingLogDbMessage(), (New Object() {ExportWizard.Strings2.FailedToOpenDatabase(), ex.Message}))
        Finally
            ' Only the command objects are disposed here; the reader and connection must stay open
            ' for the row loop and are released in the final Finally.
            If Not oRowCountComm Is Nothing Then
                oRowCountComm.Dispose()
                oRowCountComm = Nothing
            End If
            If Not oAudit Is Nothing Then
                oAudit.Dispose()
                oAudit = Nothing
            End If
        End Try

        Dim oTotalRowCount As Long = 0
        ' iTotalRows starts as the overall count for the guard below, and inside the page loop it
        ' is reused as the size of the current page.
        iTotalRows = iRowCount
        Try
            ' The count is handed over before OnPrepare, so the builder has the expected total
            ' while preparing; after a failed setup it is 0.
            e.TotalRowCount = iRowCount
            ' OnPrepare runs whatever the setup outcome, so the builder sees the same call
            ' sequence on both the data path and the no-data path.
            e.OnPrepare()
            ProgressReporter.SetAllowReportProcessMessage(True)
            ' And (not AndAlso) evaluates all three tests, which does no harm because none of them
            ' throws. A count of zero leads to the no-data row even when the reader is open.
            If bDataAvailable = True And iTotalRows > 0 And Not dbRdr Is Nothing Then
                ' The page loop ends when e.TotalRowCount reaches zero, a read error clears
                ' bDataAvailable, or the process is cancelled.
                While e.TotalRowCount > 0 And bDataAvailable = True
                    Try
                        ' Each page is opened before its rows and closed in the Finally below, so
                        ' a page is closed even when reading fails midway.
                        e.OnBeginPage()
                        oTotalRowCount = 0
                        ' PageRowCount caps the rows on this page; if it is zero, the row loop
                        ' does not run and the division in the progress update is never reached.
                        iTotalRows = e.PageRowCount

                        ' The page-size test comes first so that Read is not called once the page
                        ' is full. With the order swapped, the reader would advance past a row
                        ' that is never added, losing one row at every page break.
                        While oTotalRowCount < iTotalRows AndAlso dbRdr.Read()
                            Dim lRepositorySize As Double = 0
                            Dim lDescriptionSize As Double = 0
                            If Not dbRdr(ExportWizard.Strings2.RepositorySizeColumn()) Is DBNull.Value Then
                                Double.TryParse(CStr(dbRdr(ExportWizard.Strings2.RepositorySizeColumn())), lRepositorySize)
                            End If
                            If Not dbRdr(ExportWizard.Strings2.DescriptionSizeColumn()) Is DBNull.Value Then
                                Double.TryParse(CStr(dbRdr(ExportWizard.Strings2.DescriptionSizeColumn())), lDescriptionSize)
                            End If

                            ' IIf evaluates both of its branches and returns Object, so each
                            ' column is read twice. DBNull becomes an empty string, except the
                            ' repository size, which falls back to EmptySizeValue. The order of
                            ' the array fixes the column order of the report.
                            e.AddRow((New Object() {
                                IIf(dbRdr(ExportWizard.Strings2.LoginNameColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LoginNameColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.LpNameColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LpNameColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.ResourceNameColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.ResourceNameColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.CrudStatusColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.CrudStatusColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.ScanModeColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.ScanModeColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.ActivityDescriptionColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.ActivityDescriptionColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.RepositorySizeColumn()) Is DBNull.Value, ExportWizard.Strings2.EmptySizeValue(), dbRdr(ExportWizard.Strings2.RepositorySizeColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.DescriptionSizeColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.DescriptionSizeColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.PageColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.PageColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.TabColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.TabColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.LogTimeColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LogTimeColumn()))}), False, False, False, "")

                            oTotalRowCount = oTotalRowCount + 1
                            ' VB's / yields a Double, and CType to Integer rounds half to even: on
                            ' a page of 8 rows, row 1 gives 12.5 → 12 and row 3 gives 37.5 → 38.
                            ' The percentage restarts on each page.
                            ProgressReporter.ChangeProcessStatus(e.ProcessText, CType((oTotalRowCount / iTotalRows) * 100, Integer))
                            If ProgressReporter.IsProcessCancelled() Then
                                ' This leaves the row loop. The page loop checks the cancel again
                                ' after the page is ended.
                                Exit While
                            End If
                        End While
                    Catch ex As Exception
                        ' Clearing the flag ends the page loop once this page is closed, so a
                        ' single read error stops the whole report.
                        bDataAvailable = False
                        Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingLogDbMessage(), (New Object() {ExportWizard.Strings2.FailedToReadData(), ex.Message}))
                        ' The error is shown to the user as well as logged; the cleared flag means
                        ' this happens at most once.
                        MessageBox.Show(ProgressReporter.GetMainForm(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        e.OnEndPage()
                    End Try
                    If ProgressReporter.IsProcessCancelled() Then
                        Exit While
                    End If
                End While
            Else
                ' The no-data row holds a single cell, unlike the eleven-cell data rows.
                e.AddRow((New Object() {ExportWizard.Strings2.NoDataMessage()}), False, False, False, "")
            End If
            ' Reached after the loop ends for any reason, including a cancel or a read error, so
            ' progress is set to 100 on every path that does not throw.
            ProgressReporter.ChangeProcessStatus(ExportWizard.Strings2.FinishingProcessStatusText(), 100)
        Catch ex As Exception
            ' Exceptions from the builder calls or the progress updates land here and are only
            ' logged, not shown to the user.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingLogDbMessage(), (New Object() {ExportWizard.Strings2.FailedToReadData(), ex.Message}))
        Finally
            ' OnEnd runs before the reader and connection are closed, and it runs on every path,
            ' including a failed setup.
            e.OnEnd()
            ' The reader is closed before its connection; the Nothing checks let this cleanup run
            ' even when setup never created them.
            If Not dbRdr Is Nothing Then
                If dbRdr.IsClosed = False Then
                    dbRdr.Close()
                End If
                dbRdr = Nothing
            End If

            If Not oConnection Is Nothing Then
                If Not oConnection.State = ConnectionState.Closed Then
                    oConnection.Close()
                End If
                oConnection.Dispose()
                oConnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Generates activity report
    ''' </summary>
    ''' <param name="e">ReportBuilder it is internal class for this partial class</param>
    Private Sub FillReportWithOptions(ByVal e As ReportBuilder, Optional ByVal StartDateFilter As Boolean = True, Optional ByVal EndDateFilter As Boolean = True, Optional ByVal UserFilter As Boolean = True, Optional ByVal OtherFilter As Boolean = True)

        ' Same two-phase shape as FillReport, but with the filtered queries, the filtered column
        ' set and a branch on the builder's type.
        Dim oConnection As OleDb.OleDbConnection
        Dim dbRdr As OleDb.OleDbDataReader
        Dim oAudit As OleDb.OleDbCommand
        Dim iRowCount As Long
        Dim oRowCountComm As OleDb.OleDbCommand
        Dim oConnectionString As System.Text.StringBuilder
        Dim iTotalRows As Long
        Dim bDataAvailable As Boolean = False

        Dim strProcessText As String = ExportWizard.Strings2.FilteredReportProcessText()
        Dim Command As String = String.Empty

        Try
            oConnectionString = New System.Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & ExportWizard.Strings2.ActivityLogFileName(), strProcessText))
            oConnection = New OleDb.OleDbConnection(oConnectionString.ToString())
            oConnection.Open()

            'Get total rows based on condition in the activity log
            iRowCount = 0
            oRowCountComm = New OleDb.OleDbCommand()
            oRowCountComm.Connection = oConnection
            oRowCountComm.CommandText = ExportWizard.Strings2.FilteredReportRowCountQuery()
            iRowCount = Convert.ToInt64(oRowCountComm.ExecuteScalar())
            Command = ExportWizard.Strings2.FilteredReportQuery()
            oAudit = New OleDb.OleDbCommand(Command, oConnection)
            dbRdr = oAudit.ExecuteReader()
            bDataAvailable = True
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingActivityLogMessage(), (New Object() {ExportWizard.Strings2.FailedToOpenDatabase(), ex.Message}))
        Finally
            If Not oRowCountComm Is Nothing Then
                oRowCountComm.Dispose()
                oRowCountComm = Nothing
            End If
            If Not oAudit Is Nothing Then
                oAudit.Dispose()
                oAudit = Nothing
            End If
        End Try

        Dim oTotalRowCount As Long = 0
        iTotalRows = iRowCount
        Try
            e.TotalRowCount = iRowCount
            e.OnPrepare()
            ProgressReporter.SetAllowReportProcessMessage(True)
            ' Same guard as in FillReport: a failed setup or a zero count leads to the two-cell
            ' no-data row below.
            If bDataAvailable = True And iTotalRows > 0 And Not dbRdr Is Nothing Then
                ' Builders implementing IPagedReportSink get the same page loop as FillReport; any
                ' other builder gets one flat pass with no OnBeginPage or OnEndPage calls.
                If TypeOf e Is IPagedReportSink Then
                    While e.TotalRowCount > 0 And bDataAvailable = True
                        Try

                            e.OnBeginPage()
                            oTotalRowCount = 0
                            iTotalRows = e.PageRowCount
                            Dim iStatus As Integer = 0

                            ' As in FillReport, the size test comes before Read, so no row is
                            ' consumed and dropped at a page boundary.
                            While oTotalRowCount < iTotalRows AndAlso dbRdr.Read()

                                ' Eight columns in a different order from FillReport. DBNull
                                ' repository and document-count values fall back to their own
                                ' empty-value strings, and the rest fall back to "".
                                e.AddRow((New Object() {
                                    IIf(dbRdr(ExportWizard.Strings2.LoginNameColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LoginNameColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.CrudStatusColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.CrudStatusColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.ActivityColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.ActivityColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.RepositorySummaryColumn()) Is DBNull.Value, ExportWizard.Strings2.EmptyRepositoryValue(), dbRdr(ExportWizard.Strings2.RepositorySummaryColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.DocumentCountColumn()) Is DBNull.Value, ExportWizard.Strings2.EmptyDocumentCountValue(), dbRdr(ExportWizard.Strings2.DocumentCountColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.LogTimeColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LogTimeColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.PageColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.PageColumn())),
                                    IIf(dbRdr(ExportWizard.Strings2.TabColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.TabColumn()))}), False, False, iStatus = -5, "")

                                oTotalRowCount = oTotalRowCount + 1
                                ' Progress is again per page: a page of 4 rows reports 25, 50, 75
                                ' and 100.
                                ProgressReporter.ChangeProcessStatus(e.ProcessText, CType((oTotalRowCount / iTotalRows) * 100, Integer))
                                If ProgressReporter.IsProcessCancelled() Then
                                    Exit While
                                End If
                            End While

                        Catch ex As Exception
                            ' One read error clears the flag and stops all further pages once this
                            ' one is closed in the Finally.
                            bDataAvailable = False
                            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingActivityLogMessage(), (New Object() {ExportWizard.Strings2.FailedToReadPageData(), ex.Message}))
                            MessageBox.Show(ProgressReporter.GetMainForm(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' Runs whether the page completed, was cut short by a cancel, or
                            ' threw, so every begun page is ended.
                            e.OnEndPage()
                        End Try
                        ' As in FillReport, a cancel here also leaves the page loop, so no
                        ' further pages are begun.
                        If ProgressReporter.IsProcessCancelled() Then
                            Exit While
                        End If
                    End While
                Else
                    ' In the flat pass, iTotalRows still holds the scalar count. At most that many
                    ' rows are added even if the reader returns more, and progress is measured
                    ' against the whole report: row 50 of 200 shows 25.
                    While oTotalRowCount < iTotalRows AndAlso dbRdr.Read()
                        e.AddRow((New Object() {
                                IIf(dbRdr(ExportWizard.Strings2.LoginNameColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LoginNameColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.CrudStatusColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.CrudStatusColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.ActivityColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.ActivityColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.RepositorySummaryColumn()) Is DBNull.Value, ExportWizard.Strings2.EmptyRepositoryValue(), dbRdr(ExportWizard.Strings2.RepositorySummaryColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.DocumentCountColumn()) Is DBNull.Value, ExportWizard.Strings2.EmptyDocumentCountValue(), dbRdr(ExportWizard.Strings2.DocumentCountColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.LogTimeColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.LogTimeColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.PageColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.PageColumn())),
                                IIf(dbRdr(ExportWizard.Strings2.TabColumn()) Is DBNull.Value, "", dbRdr(ExportWizard.Strings2.TabColumn()))}), False, False, False, "")

                        oTotalRowCount = oTotalRowCount + 1
                        ProgressReporter.ChangeProcessStatus(e.ProcessText, CType((oTotalRowCount / iTotalRows) * 100, Integer))
                        ' A cancel simply ends the flat pass; the completion status below is still
                        ' set.
                        If ProgressReporter.IsProcessCancelled() Then
                            Exit While
                        End If
                    End While
                End If

            Else ' Add a message to the no record data.
                ' The no-data row has two cells, with the message in the second and the first left
                ' empty.
                e.AddRow((New Object() {"", ExportWizard.Strings2.FilteredNoDataMessage()}), False, False, False, "")
            End If
            ' Unlike FillReport, completion keeps the builder's own process text rather than a
            ' separate finishing text.
            ProgressReporter.ChangeProcessStatus(e.ProcessText, 100)
        Catch ex As Exception
            ' This log entry carries an extra FailedToMatchResource item ahead of the read-failure
            ' text.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogWriterExceptionPrefix(), ExportWizard.Strings2.ErrorReadingActivityLogMessage(), (New Object() {ExportWizard.Strings2.FailedToMatchResource(), ExportWizard.Strings2.FailedToReadData(), ex.Message}))
        Finally
            ' OnEnd sits in Finally, so it runs even when an exception reached the Catch above.
            e.OnEnd()
            AppHost.GridHelper.ReleaseProcessMemory(IntPtr.Zero)
            ' Cleanup follows the same order as in FillReport: reader, then connection, both after
            ' OnEnd and the memory release call.
            If Not dbRdr Is Nothing Then
                If dbRdr.IsClosed = False Then
                    dbRdr.Close()
                End If
                dbRdr = Nothing
            End If

            ' Close is skipped when the connection is already closed, but Dispose always runs on
            ' any connection that was created.
            If Not oConnection Is Nothing Then
                If Not oConnection.State = ConnectionState.Closed Then
                    oConnection.Close()
                End If
                oConnection.Dispose()
                oConnection = Nothing
            End If
        End Try

    End Sub

#End Region

#End Region

End Class
End Namespace
