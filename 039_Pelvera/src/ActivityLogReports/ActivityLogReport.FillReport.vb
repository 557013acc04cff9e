' Builds two activity-log reports from an OLE DB database: a flat listing and a grouped listing.
' Each method opens a connection and runs a count query to size the writer. It then opens a reader
' on the select query, and a setup failure is logged and leaves buff False, so only a no-records
' row is written. Rows are written a page at a time between OnBeginPage and OnEndPage, while
' ReportHost tracks progress and cancellation. The reader and connection stay open across both Try
' blocks and are closed only in each method's last Finally.
Namespace ActivityLogReports
Partial Public Class ActivityLogReport
    Inherits Contracts.ReportBase

    ''' <summary>
    ''' Writes the flat activity listing into e. Each database row becomes an eleven-cell row, and a
    ''' zero count or any setup failure produces a single row holding the no-records text.
    ''' </summary>
    Private Sub FillReport(ByVal e As ReportWriter)
        Dim oCon As System.Data.OleDb.OleDbConnection = Nothing
        Dim oReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        ' Assigning Nothing to a Long gives 0, so the count reads as zero if the first Try fails
        ' before the count query runs.
        Dim nTotCount As Long = Nothing
        Dim oCountCmd As System.Data.OleDb.OleDbCommand
        Dim connString As System.Text.StringBuilder
        Dim dLevel, dGroup As Double
        Dim rowIndex As Long = 0
        Dim rowLimit As Long = 0
        ' buff turns True only once the reader is open. It gates the page loop, and a read failure
        ' clears it to stop further pages.
        Dim buff As Boolean = False
        Dim dbPath As String = ExportTemplateWizard.ReportStrings.AuditDbPath()
        Try


            ' The connection string is whatever CheckFileExists returns for the log folder joined
            ' to the file name, with dbPath as the second argument. The StringBuilder only wraps
            ' that result.
            connString = New System.Text.StringBuilder(Contracts.ConnectionStringBuilder.CheckFileExists(ActivityLogPath & ExportTemplateWizard.ReportStrings.AuditDbFileName(), dbPath))
            oCon = New System.Data.OleDb.OleDbConnection(connString.ToString)
            oCon.Open()

            nTotCount = 0
            oCountCmd = New System.Data.OleDb.OleDbCommand
            oCountCmd.Connection = oCon
            oCountCmd.CommandText = ExportTemplateWizard.ReportStrings.ActivityCountQuery()
            ' ExecuteScalar returns the first column of the first row, or Nothing when there is no
            ' row. Convert.ToInt64(Nothing) gives 0, which sends the second block to the
            ' no-records row.
            nTotCount = Convert.ToInt64(oCountCmd.ExecuteScalar())

            cmd = New System.Data.OleDb.OleDbCommand(ExportTemplateWizard.ReportStrings.ActivitySelectQuery(), oCon)
            ' The reader is deliberately kept open past this Try and consumed in the next one.
            ' Only the two command objects are released in the Finally below.
            oReader = cmd.ExecuteReader
            buff = True

        Catch ex As Exception
            ' A failure in opening, counting or selecting lands here and is only logged. buff
            ' stays False, so even a positive count leads to the no-records row rather than an
            ' attempt to read.
            Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillReportLogContext(), ExportTemplateWizard.ReportStrings.OpenDatabaseError(), ex.Message)
        Finally
            If (Not oCountCmd Is Nothing) Then
                oCountCmd.Dispose()
                oCountCmd = Nothing
            End If

            If (Not cmd Is Nothing) Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try

        rowIndex = 0
        ' rowLimit holds the total count here. Inside the page loop it is reused as the row limit of the
        ' current page.
        rowLimit = nTotCount
        Try
            ' TotalRowCount is set before OnPrepare, and the page loop keeps running only while
            ' this value stays above zero.
            e.TotalRowCount = nTotCount
            e.OnPrepare()

            ' Progress reporting starts here. ProcessPercentage is updated after every row, and
            ' DisplayCancel is polled after every row and every page.
            ReportHost.ProcessStarted(True)

            ' All three conditions must hold. With an open reader but a count of 0, the select is
            ' never read and the no-records row is written instead.
            If buff And rowLimit > 0 And Not oReader Is Nothing Then
                ' Each pass writes one page. Paging stops when TotalRowCount is no longer
                ' positive, when a read failure clears buff, or when cancel is requested.
                While e.TotalRowCount > 0 And buff
                    Try


                        e.OnBeginPage()
                        ' rowIndex counts rows within the current page, not across the whole report. For
                        ' example, with a page size of 50, the 25th row of any page reports
                        ' CInt(25 / 50 * 100) = 50 percent.
                        rowIndex = 0
                        ' The page size comes from the writer, so it sets the upper bound for the
                        ' row loop and the divisor of the percentage.
                        rowLimit = e.PageRowCount
                        ' rowIndex is tested before Read on purpose. If Read ran first, the row
                        ' fetched once the page was full would be consumed and lost before the
                        ' next page began.
                        While rowIndex < rowLimit AndAlso oReader.Read()
                            dLevel = 0
                            dGroup = 0
                            ' DBNull leaves the value at 0, and TryParse also yields 0 for text
                            ' that is not a number. For example, "2" gives 2 and "abc" gives 0.
                            If oReader.Item(ExportTemplateWizard.ReportStrings.LevelColumn()) IsNot System.DBNull.Value Then
                                System.Double.TryParse(CStr(oReader.Item(ExportTemplateWizard.ReportStrings.LevelColumn())), dLevel)
                            End If
                            If oReader.Item(ExportTemplateWizard.ReportStrings.GroupColumn()) IsNot System.DBNull.Value Then
                                System.Double.TryParse(CStr(oReader.Item(ExportTemplateWizard.ReportStrings.GroupColumn())), dGroup)
                            End If
                            ' The cell order is fixed. Each DBNull becomes an empty string, except
                            ' Level, which gets DefaultLevelText. IIf evaluates both branches, so
                            ' every column is read twice, and that is harmless for a reader
                            ' positioned on one row.
                            e.AddRow(New Object() {
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ActionTypeColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ActionTypeColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DescriptionColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DescriptionColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.EntryColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.EntryColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UserIdColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UserIdColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.LevelColumn()) Is System.DBNull.Value, ExportTemplateWizard.ReportStrings.DefaultLevelText(), oReader.Item(ExportTemplateWizard.ReportStrings.LevelColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.GroupColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.GroupColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn())),
                                                    IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn()))
                                                }, False, False, False, "")

                            rowIndex += 1
                            ' "/" divides as Double and CInt rounds to the nearest whole number.
                            ' With a page of 3 rows, this reports 33, then 67, then 100.
                            ReportHost.ProcessPercentage(e.ProcessText, CInt(rowIndex / rowLimit * 100))
                            ' This leaves only the row loop. The check after the Finally then ends
                            ' the paging as well, once OnEndPage has closed the page.
                            If ReportHost.DisplayCancel Then Exit While
                        End While
                    Catch ex As Exception
                        ' Clearing buff lets the current page still end in the Finally, but no
                        ' further page is started.
                        buff = False
                        Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillReportLogContext(), ExportTemplateWizard.ReportStrings.ReadRowsError(), ex.Message)
                        ' The error is shown with the main window as owner and the writer's
                        ' ProcessText as the caption.
                        MessageBox.Show(ReportHost.WindowMain(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        ' Because this runs in a Finally, every OnBeginPage is matched by an
                        ' OnEndPage, even when reading a row throws.
                        e.OnEndPage()
                    End Try
                    If ReportHost.DisplayCancel Then Exit While
                End While
            Else
                ' This single-cell row stands in for the whole listing when the count is zero or
                ' setup failed.
                e.AddRow(New Object() {ExportTemplateWizard.ReportStrings.NoRecordsText()}, False, False, False, "")
            End If

            ' Progress is forced to 100 with the completed text on every path through this Try,
            ' including cancel and read failure.
            ReportHost.ProcessPercentage(ExportTemplateWizard.ReportStrings.CompletedText(), 100)

        Catch ex As System.Exception
            Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillReportLogContext(), ExportTemplateWizard.ReportStrings.ReadRowsError(), ex.Message)
        Finally
            ' OnEnd sits in the Finally, so the writer is ended even if an exception escaped the
            ' block above. The reader is then closed before its connection.
            e.OnEnd()
            If Not oReader Is Nothing Then

                If Not oReader.IsClosed Then oReader.Close()
                oReader = Nothing
            End If

            If Not oCon Is Nothing Then
                ' The connection is closed only if it is not already closed, and is disposed
                ' either way.
                If oCon.State <> ConnectionState.Closed Then oCon.Close()
                oCon.Dispose()
                oCon = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grouped listing into e as eight-cell rows. Paged writers get page-by-page output,
    ''' and any other writer gets one continuous pass.
    ''' </summary>
    Private Sub FillGroupedReport(ByVal e As ReportWriter, Optional ByVal Level3Entry As Boolean = True, Optional ByVal Level2Entry As Boolean = True, Optional ByVal Level1Entry As Boolean = True, Optional ByVal Level0Entry As Boolean = True)

        Dim oCon As System.Data.OleDb.OleDbConnection = Nothing
        Dim oReader As System.Data.OleDb.OleDbDataReader = Nothing
        Dim cmd As System.Data.OleDb.OleDbCommand = Nothing
        Dim nTotCount As Long = Nothing
        Dim oCountCmd As System.Data.OleDb.OleDbCommand
        Dim connString As System.Text.StringBuilder
        Dim sSQL As String
        Dim rowIndex As Long = 0
        Dim rowLimit As Long = 0
        Dim buff As Boolean = False
        ' The grouped report takes a different second path argument than the flat one but uses the
        ' same database file name.
        Dim dbPath As String = ExportTemplateWizard.ReportStrings.GroupedAuditDbPath()
        Dim nLevel As Integer = 0
        sSQL = ""
        Try


            connString = New System.Text.StringBuilder(Contracts.ConnectionStringBuilder.CheckFileExists(ActivityLogPath & ExportTemplateWizard.ReportStrings.AuditDbFileName(), dbPath))
            oCon = New System.Data.OleDb.OleDbConnection(connString.ToString)
            oCon.Open()

            nTotCount = 0
            oCountCmd = New System.Data.OleDb.OleDbCommand
            oCountCmd.Connection = oCon
            oCountCmd.CommandText = ExportTemplateWizard.ReportStrings.GroupedCountQuery()
            ' Just as in the flat report, this count both sizes the writer and decides whether any
            ' rows are read.
            nTotCount = Convert.ToInt64(oCountCmd.ExecuteScalar())

            sSQL = ExportTemplateWizard.ReportStrings.GroupedSelectQuery()
            cmd = New System.Data.OleDb.OleDbCommand(sSQL, oCon)
            oReader = cmd.ExecuteReader
            buff = True

        Catch ex As Exception
            ' The handling matches the flat report but uses the grouped log context. The reader
            ' stays Nothing or buff stays False, which leads to the two-cell no-records row.
            Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillGroupedReportLogContext(), ExportTemplateWizard.ReportStrings.OpenDatabaseError(), ex.Message)
        Finally
            If (Not oCountCmd Is Nothing) Then
                oCountCmd.Dispose()
                oCountCmd = Nothing
            End If

            If (Not cmd Is Nothing) Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try


        rowIndex = 0
        rowLimit = nTotCount
        Try
            e.TotalRowCount = nTotCount
            e.OnPrepare()

            ReportHost.ProcessStarted(True)

            If buff And rowLimit > 0 And Not oReader Is Nothing Then
                ' Only a PagedReportWriter goes through OnBeginPage and OnEndPage. Any other
                ' writer receives all rows in the single loop of the Else branch.
                If TypeOf e Is PagedReportWriter Then
                    While e.TotalRowCount > 0 And buff
                        Try


                            e.OnBeginPage()
                            rowIndex = 0
                            rowLimit = e.PageRowCount
                            ' Increment is 0 for the whole page, so the flag expression Increment
                            ' = -5 in AddRow evaluates to False for every row.
                            Dim Increment As Integer = 0

                            While rowIndex < rowLimit AndAlso oReader.Read()
                                ' The cell order is fixed. Source and Target fall back to their
                                ' default texts on DBNull, and every other DBNull cell becomes an
                                ' empty string.
                                e.AddRow(New Object() {
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ObjectColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ObjectColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.SourceColumn()) Is System.DBNull.Value, ExportTemplateWizard.ReportStrings.DefaultSourceText(), oReader.Item(ExportTemplateWizard.ReportStrings.SourceColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.TargetColumn()) Is System.DBNull.Value, ExportTemplateWizard.ReportStrings.DefaultTargetText(), oReader.Item(ExportTemplateWizard.ReportStrings.TargetColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn()))},
                                           False, False, Increment = -5, "")
                                rowIndex += 1

                                ' The percentage restarts on every page, because rowIndex is reset
                                ' and rowLimit is the page size.
                                ReportHost.ProcessPercentage(e.ProcessText, CInt(rowIndex / rowLimit * 100))
                                If ReportHost.DisplayCancel Then Exit While
                            End While

                        Catch ex As Exception
                            ' As in the flat report, the page still ends in the Finally and no
                            ' further page is started.
                            buff = False
                            Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillGroupedReportLogContext(), ExportTemplateWizard.ReportStrings.ReadGroupedRowsError(), ex.Message)
                            MessageBox.Show(ReportHost.WindowMain(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            e.OnEndPage()
                        End Try
                        ' A cancel breaks the page loop here after the current page has been
                        ' ended.
                        If ReportHost.DisplayCancel Then Exit While
                    End While
                Else
                    ' rowIndex and rowLimit still hold 0 and the total count from above. This single pass
                    ' therefore reads at most the number of rows the count query returned, and the
                    ' percentage runs over the whole report.
                    While rowIndex < rowLimit AndAlso oReader.Read()
                        ' These are the same eight cells in the same order as the paged branch, so
                        ' both writer kinds get identical columns.
                        e.AddRow(New Object() {
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UserNameColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ActionColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.ObjectColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.ObjectColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.SourceColumn()) Is System.DBNull.Value, ExportTemplateWizard.ReportStrings.DefaultSourceText(), oReader.Item(ExportTemplateWizard.ReportStrings.SourceColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.TargetColumn()) Is System.DBNull.Value, ExportTemplateWizard.ReportStrings.DefaultTargetText(), oReader.Item(ExportTemplateWizard.ReportStrings.TargetColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.UuidColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailIdColumn())),
                                           IIf(oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn()) Is System.DBNull.Value, "", oReader.Item(ExportTemplateWizard.ReportStrings.DetailDescColumn()))},
                                           False, False, False, "")
                        rowIndex += 1

                        ReportHost.ProcessPercentage(e.ProcessText, CInt(rowIndex / rowLimit * 100))
                        If ReportHost.DisplayCancel Then Exit While
                    End While
                End If
            Else
                ' The first cell is left empty so the no-records text lands in the second column
                ' of the grouped layout.
                e.AddRow(New Object() {"", ExportTemplateWizard.ReportStrings.NoGroupedRecordsText()}, False, False, False, "")
            End If

            ' Unlike the flat report, completion is reported with the writer's ProcessText rather
            ' than the completed text.
            ReportHost.ProcessPercentage(e.ProcessText, 100)
            ' OnEnd is inside the Try here, so it runs only when nothing above it threw.
            e.OnEnd()

        Catch ex As Exception
            Logging.LogService.GetInstance().WriteToLog(ExportTemplateWizard.ReportStrings.LogSource(), ExportTemplateWizard.ReportStrings.FillGroupedReportLogContext(), ExportTemplateWizard.ReportStrings.GroupedReportError(), ExportTemplateWizard.ReportStrings.ReadRowsError(), ex.Message)
        Finally
            Contracts.ComInterop.ExitProcess(IntPtr.Zero)
            ' The reader is closed before the connection it was opened on, whichever path led
            ' here.
            If Not oReader Is Nothing Then

                If Not oReader.IsClosed Then oReader.Close()
                oReader = Nothing
            End If

            If Not oCon Is Nothing Then
                If oCon.State <> ConnectionState.Closed Then oCon.Close()
                oCon.Dispose()
                oCon = Nothing
            End If
        End Try

    End Sub

End Class
End Namespace
