' Two methods stream log rows from an OLE DB source into a ReportWriter, and both run in the same
' order. Each opens a connection built from ActivityLogPath plus an adapter string, runs scalar
' count queries and opens a data reader. It then passes the total to the writer as TotalRowCount,
' calls OnPrepare, adds rows and always calls OnEnd before closing the reader and the connection.
' LoadFilteredRows reads the activity log, picks its query from the Info and Errors flags and
' fills two count labels. LoadUnfilteredRows reads the service log with one fixed query and always
' writes page by page. Progress and cancellation go through ProgressReporter, and a failure before
' the reader opens is only logged, leaving the writer with a single placeholder row.
Imports ExportWizard
Imports Pelvera.XPlica

Namespace ActivityLogExport
Partial Public Class ActivityLogReport2
    Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' Loads activity-log rows into the writer in two stages: first it opens the connection, counts
    ''' and opens the reader, then it writes with paging when the writer is a PageWriter and in one
    ''' pass otherwise.
    ''' </summary>
    Private Sub LoadFilteredRows(ByVal e As ReportWriter, Optional ByVal Info As Boolean = True, Optional ByVal Errors As Boolean = True)
        Dim act As OleDb.OleDbConnection = Nothing
        Dim rd As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim totalRecordsCount As Int64
        Dim _cmd As OleDb.OleDbCommand = Nothing
        Dim infoRecordsCount As Int64
        Dim errorRecordsCount As Int64
        Dim filter As String = ""
        ' Set to True only after the reader opens. The write stage requires it, and an error
        ' inside a page clears it so that no further page is started.
        Dim read As Boolean = False
        Dim connectionOptions As String = Strings2.ConnectionOptions
        Try
            Dim strConn As New Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.LogAdapter, connectionOptions))

            act = New OleDb.OleDbConnection(strConn.ToString)
            act.Open()
            totalRecordsCount = 0
            _cmd = New OleDb.OleDbCommand
            _cmd.Connection = act
            _cmd.CommandText = Strings2.CountTotal
            ' Convert.ToInt64 turns a Nothing result into 0, which later sends the export to the
            ' placeholder row.
            totalRecordsCount = Convert.ToInt64(_cmd.ExecuteScalar)

            _cmd.CommandText = Strings2.CountInfo
            infoRecordsCount = Convert.ToInt64(_cmd.ExecuteScalar)

            _cmd.CommandText = Strings2.CountErrors
            errorRecordsCount = Convert.ToInt64(_cmd.ExecuteScalar)
            ' Both labels show the full counts whatever the Info and Errors flags are.
            lblAllInfo.Text = infoRecordsCount & Strings2.InfoTotal
            lblAllErrors.Text = errorRecordsCount & Strings2.ErrorTotal

            ' The four branches cover every combination of the two flags, so filter always gets
            ' one of the four query strings.
            If Info And Errors Then
                filter = Strings2.QueryAll
            ElseIf Info And Not Errors Then
                filter = Strings2.QueryInfo
            ElseIf Not Info And Errors Then
                filter = Strings2.QueryErrors
            ElseIf Not Info And Not Errors Then
                filter = Strings2.NoData
            End If

            ' The reader stays open after this Try; it is closed only in the Finally of the write
            ' stage below.
            cmd = New OleDb.OleDbCommand(filter, act)
            rd = cmd.ExecuteReader
            read = True
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ActivityLogSource, New Object() {Strings2.Errmsg2, ex.Message})
        Finally
            ' Only the command objects are released here. If anything above threw, read is still
            ' False and the write stage adds the placeholder row.
            If _cmd IsNot Nothing Then
                _cmd.Dispose()
                _cmd = Nothing
            End If
            If cmd IsNot Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
        Dim rowCount As Int64 = 0
        ' Starts as the unfiltered total; the paged branch later reuses it as the per-page limit.
        Dim rowCount_Total As Int64 = totalRecordsCount
        Try
            ' The writer receives the unfiltered total even when the query returns only info or
            ' only error rows.
            e.TotalRowCount = totalRecordsCount
            e.OnPrepare()
            ' Called with True before any row is written; the argument-less calls inside the row
            ' loops are what stop the export.
            ProgressReporter.CancelProcess(True)
            ' All three conditions are needed. A count of 0, or a failure in the first stage,
            ' skips straight to the placeholder row.
            If read And rowCount_Total > 0 And Not rd Is Nothing Then
                If TypeOf e Is PageWriter Then
                    ' Each pass writes one page. Passes go on while the writer's TotalRowCount
                    ' stays above 0, no error has cleared read and the user has not cancelled.
                    Do While (e.TotalRowCount > 0 And read)
                        Try
                            e.OnBeginPage()
                            rowCount = 0
                            ' Each page is limited to the writer's PageRowCount, and progress is
                            ' measured against it. For example, with 50 rows per page, the 25th
                            ' row reports 50.
                            rowCount_Total = e.PageRowCount
                            ' AndAlso checks the page limit before Read, so the row after a full
                            ' page is not consumed and becomes the first row of the next page.
                            While rowCount < rowCount_Total AndAlso rd.Read()
                                Dim ExportTime As Double = 0
                                Dim processTime As Double = 0
                                If rd(Strings2.ExportTime) IsNot DBNull.Value Then
                                    Double.TryParse(rd(Strings2.ExportTime), ExportTime)
                                End If
                                If rd(Strings2.ProcessTime) IsNot DBNull.Value Then
                                    Double.TryParse(rd(Strings2.ProcessTime), processTime)
                                End If
                                ' IIf evaluates both branches, so every column is read by name and
                                ' a missing column throws into the Catch below. DBNull becomes "",
                                ' except ExportTime, which becomes Strings2.DefaultSite.
                                e.AddRow(New Object() {IIf(rd(Strings2.LogID) Is DBNull.Value, "", rd(Strings2.LogID)), _
                                                IIf(rd(Strings2.CreationTime) Is DBNull.Value, "", rd(Strings2.CreationTime)), _
                                                IIf(rd(Strings2.UserName) Is DBNull.Value, "", rd(Strings2.UserName)), _
                                                IIf(rd(Strings2.Computer) Is DBNull.Value, "", rd(Strings2.Computer)), _
                                                IIf(rd(Strings2.Category) Is DBNull.Value, "", rd(Strings2.Category)), _
                                                IIf(rd(Strings2.MachineName) Is DBNull.Value, "", rd(Strings2.MachineName)), _
                                                IIf(rd(Strings2.ExportTime) Is DBNull.Value, Strings2.DefaultSite, rd(Strings2.ExportTime)), _
                                                IIf(rd(Strings2.ProcessTime) Is DBNull.Value, "", rd(Strings2.ProcessTime)), _
                                                IIf(rd(Strings2.LibraryName) Is DBNull.Value, "", rd(Strings2.LibraryName)), _
                                                IIf(rd(Strings2.FolderTree) Is DBNull.Value, "", rd(Strings2.FolderTree)), _
                                                IIf(rd(Strings2.RecordType) Is DBNull.Value, "", rd(Strings2.RecordType))}, False, False, False)
                                rowCount += 1
                                ' The "/" on two Int64 values gives a Double before the rounding
                                ' conversion. For example, 1 of 3 rows gives 33.33, which rounds
                                ' to 33.
                                ProgressReporter.SetProgress(e.ProcessText, CType(rowCount / rowCount_Total * 100, Int32))
                                ' Exit Do leaves the page loop as well, and OnEndPage
                                ' still runs in Finally.
                                If ProgressReporter.CancelProcess() Then Exit Do
                            End While
                        Catch ex As Exception
                            ' Clearing read ends the page loop after this page, and OnEndPage in
                            ' Finally still closes the page.
                            read = False
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ActivityLogSource, New Object() {Strings2.Errmsg3, ex.Message})
                            MessageBox.Show(ProgressReporter.OwnerWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' Runs after every page, including a page cut short by an error or by
                            ' cancellation.
                            e.OnEndPage()
                        End Try
                    Loop
                Else
                    ' Without paging, one pass reads up to the total count. With the info-only
                    ' query, 100 matching rows out of a 300 total leave progress at 33 until the
                    ' final 100 below.
                    While rowCount < rowCount_Total AndAlso rd.Read()
                        Dim ExportTime As Double = 0
                        Dim processTime As Double = 0

                        If rd(Strings2.ExportTime) IsNot DBNull.Value Then
                            Double.TryParse(rd(Strings2.ExportTime), ExportTime)
                        End If
                        If rd(Strings2.ProcessTime) IsNot DBNull.Value Then
                            Double.TryParse(rd(Strings2.ProcessTime), processTime)
                        End If
                        ' This row holds twelve values: Computer is first and appears again as the
                        ' fifth value, whereas the paged row holds eleven.
                        e.AddRow(New Object() {IIf(rd(Strings2.Computer) Is DBNull.Value, "", rd(Strings2.Computer)), _
                                           IIf(rd(Strings2.LogID) Is DBNull.Value, "", rd(Strings2.LogID)), _
                                           IIf(rd(Strings2.CreationTime) Is DBNull.Value, "", rd(Strings2.CreationTime)), _
                                           IIf(rd(Strings2.UserName) Is DBNull.Value, "", rd(Strings2.UserName)), _
                                           IIf(rd(Strings2.Computer) Is DBNull.Value, "", rd(Strings2.Computer)), _
                                           IIf(rd(Strings2.Category) Is DBNull.Value, "", rd(Strings2.Category)), _
                                           IIf(rd(Strings2.MachineName) Is DBNull.Value, "", rd(Strings2.MachineName)), _
                                           IIf(rd(Strings2.ExportTime) Is DBNull.Value, Strings2.DefaultSite, rd(Strings2.ExportTime)), _
                                           IIf(rd(Strings2.ProcessTime) Is DBNull.Value, "", rd(Strings2.ProcessTime)), _
                                           IIf(rd(Strings2.LibraryName) Is DBNull.Value, "", rd(Strings2.LibraryName)), _
                                           IIf(rd(Strings2.FolderTree) Is DBNull.Value, "", rd(Strings2.FolderTree)), _
                                           IIf(rd(Strings2.RecordType) Is DBNull.Value, "", rd(Strings2.RecordType))}, False, False, False)
                        rowCount += 1
                        ProgressReporter.SetProgress(e.ProcessText, CType(rowCount / rowCount_Total * 100, Int32))

                        ' Exit While stops reading; the final progress update and OnEnd still run.
                        If ProgressReporter.CancelProcess() Then Exit While
                    End While
                End If
            Else
                ' Used when nothing was counted or the reader did not open; the row has two
                ' values, an empty first cell and Strings2.NoError.
                e.AddRow(New Object() {"", Strings2.NoError}, False, False, False)
            End If
            ' Reports 100 whether the rows ran out, the export was cancelled or the placeholder
            ' was written.
            ProgressReporter.SetProgress(Strings2.Refreshing, 100)
        Catch ex As Exception
            ' Errors outside a page, such as one thrown by OnPrepare, are only logged; no message
            ' box is shown.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ActivityLogSource, New Object() {Strings2.Errmsg3, ex.Message})
        Finally
            ' OnEnd runs on every path, so the writer is always finished before the reader and
            ' connection are released.
            e.OnEnd()
            ' The reader is closed before its connection, since it depends on the open connection.
            If Not rd Is Nothing Then
                If Not rd.IsClosed Then
                    rd.Close()
                End If
                rd = Nothing
            End If
            If Not act Is Nothing Then
                If act.State <> ConnectionState.Closed Then
                    act.Close()
                End If
                act.Dispose()
                act = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads service-log rows using the same two-stage pattern, but with a single count query, a
    ''' fixed query and paging for every writer type.
    ''' </summary>
    Private Sub LoadUnfilteredRows(ByVal eve As ReportWriter)
        Dim act As OleDb.OleDbConnection = Nothing
        Dim rdr As OleDb.OleDbDataReader = Nothing
        Dim cmd As OleDb.OleDbCommand = Nothing
        Dim ReadTotal As Int64
        Dim cmdTotal As OleDb.OleDbCommand = Nothing
        Dim read As Boolean = False
        Dim connectionOptions As String = Strings2.ConnectionOptions
        Try
            Dim strConn As New Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.ServiceAdapter, connectionOptions))
            act = New OleDb.OleDbConnection(strConn.ToString)
            act.Open()
            ReadTotal = 0
            cmdTotal = New OleDb.OleDbCommand
            cmdTotal.Connection = act
            cmdTotal.CommandText = Strings2.CountAll
            ' Only one count is taken here, and it also serves as the writer's TotalRowCount.
            ReadTotal = Convert.ToInt64(cmdTotal.ExecuteScalar)
            cmd = New OleDb.OleDbCommand(Strings2.QueryServiceLogs, act)
            rdr = cmd.ExecuteReader
            ' As in LoadFilteredRows, read is True only if the count and the reader both
            ' succeeded.
            read = True
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ServiceLogSource, New Object() {Strings2.Errmsg2, ex.Message})
        Finally
            If Not cmdTotal Is Nothing Then
                cmdTotal.Dispose()
                cmdTotal = Nothing
            End If
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If
        End Try
        Dim rowCount As Int64 = 0
        Dim totalRowCount As Int64 = ReadTotal
        Try
            eve.TotalRowCount = ReadTotal
            eve.OnPrepare()
            ProgressReporter.CancelProcess(True)
            If read And totalRowCount > 0 And Not rdr Is Nothing Then
                ' There is no PageWriter check here: any ReportWriter is driven page by page, and
                ' the loop condition relies on the writer's TotalRowCount.
                Do While (eve.TotalRowCount > 0 And read)
                    Try
                        eve.OnBeginPage()
                        rowCount = 0
                        ' totalRowCount becomes the page limit, so progress restarts from 0 on
                        ' each page.
                        totalRowCount = eve.PageRowCount
                        ' Checking the limit first keeps the boundary row in the reader for the
                        ' next page.
                        While (rowCount < totalRowCount AndAlso rdr.Read())
                            Dim ExportTime As Double = 0
                            Dim processTime As Double = 0
                            If rdr(Strings2.ExportTime) IsNot DBNull.Value Then
                                Double.TryParse(rdr(Strings2.ExportTime), ExportTime)
                            End If
                            If rdr(Strings2.ProcessTime) IsNot DBNull.Value Then
                                Double.TryParse(rdr(Strings2.ProcessTime), processTime)
                            End If
                            ' These eleven values follow the same order as the paged row in
                            ' LoadFilteredRows, with ExportTime again defaulting to
                            ' Strings2.DefaultSite.
                            eve.AddRow(New Object() {IIf(rdr(Strings2.LogID) Is DBNull.Value, "", rdr(Strings2.LogID)), _
                                            IIf(rdr(Strings2.CreationTime) Is DBNull.Value, "", rdr(Strings2.CreationTime)), _
                                            IIf(rdr(Strings2.UserName) Is DBNull.Value, "", rdr(Strings2.UserName)), _
                                            IIf(rdr(Strings2.Computer) Is DBNull.Value, "", rdr(Strings2.Computer)), _
                                            IIf(rdr(Strings2.Category) Is DBNull.Value, "", rdr(Strings2.Category)), _
                                            IIf(rdr(Strings2.MachineName) Is DBNull.Value, "", rdr(Strings2.MachineName)), _
                                            IIf(rdr(Strings2.ExportTime) Is DBNull.Value, Strings2.DefaultSite, rdr(Strings2.ExportTime)), _
                                            IIf(rdr(Strings2.ProcessTime) Is DBNull.Value, "", rdr(Strings2.ProcessTime)), _
                                            IIf(rdr(Strings2.LibraryName) Is DBNull.Value, "", rdr(Strings2.LibraryName)), _
                                            IIf(rdr(Strings2.FolderTree) Is DBNull.Value, "", rdr(Strings2.FolderTree)), _
                                            IIf(rdr(Strings2.RecordType) Is DBNull.Value, "", rdr(Strings2.RecordType))}, False, False, False)
                            rowCount += 1
                            ProgressReporter.SetProgress(eve.ProcessText, CType(rowCount / totalRowCount * 100, Int32))

                            ' Exit Do leaves both the row loop and the page loop; OnEndPage still
                            ' runs in Finally.
                            If ProgressReporter.CancelProcess() Then Exit Do
                        End While
                    Catch ex As Exception
                        ' Stops further pages after logging the error and showing it to the user
                        ' with the writer's ProcessText as the caption.
                        read = False
                        Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ServiceLogSource, New Object() {Strings2.Errmsg3, ex.Message})
                        MessageBox.Show(ProgressReporter.OwnerWindow(), ex.Message, eve.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        eve.OnEndPage()
                    End Try
                Loop
            Else
                ' The placeholder row here has one value, unlike the two-value row in
                ' LoadFilteredRows.
                eve.AddRow(New Object() {Strings2.NoServiceLog}, False, False, False)
            End If
            ProgressReporter.SetProgress(Strings2.ServiceRefreshing, 100)
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.LogCategory, Strings2.ServiceLogSource, New Object() {Strings2.Errmsg3, ex.Message})
        Finally
            ' Always finishes the writer, then closes the reader and disposes the connection, in
            ' the same order as LoadFilteredRows.
            eve.OnEnd()
            If Not rdr Is Nothing Then
                If Not rdr.IsClosed Then
                    rdr.Close()
                End If
                rdr = Nothing
            End If
            If Not act Is Nothing Then
                If act.State <> ConnectionState.Closed Then
                    act.Close()
                End If
                act.Dispose()
                act = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
