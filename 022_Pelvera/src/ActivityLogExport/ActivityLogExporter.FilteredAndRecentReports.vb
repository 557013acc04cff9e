' Fills report writers with activity-log rows read through OLE DB, working in two phases in each
' method. The first phase opens a connection to a database file under ActivityLogPath, runs scalar
' count queries and opens a data reader. IsOpened is set only when every one of those steps
' succeeds. The commands are then disposed, but the reader and connection stay open for the second
' phase. The second phase drives the ReportWriter through OnPrepare, OnBeginPage/AddRow/OnEndPage
' for each page, and OnEnd, reporting progress and honouring cancellation through UpdateHost, and
' finally closes the reader and connection. Failures in either phase are logged, and a placeholder
' row is written when no reader is available or the count is zero.
Imports vb = Microsoft.VisualBasic
Imports System.Text
Imports System.IO.Path
Imports System.Data.OleDb
Imports Pelvera.Windows.Application

Namespace ActivityLogExport

    Partial Public Class ActivityLogExporter
        Inherits AppUtilities.ExportJobBase

        ''' <summary>
        ''' Gets data to report.
        ''' </summary>
        ''' <param name="e">
        ''' The <see cref="ReportWriter"/> instance that provides the host for this method.
        ''' </param>
        ''' -----------------------------------------------------------------------------
        Private Sub FillFilteredReport(ByVal e As ReportWriter, Optional ByVal primaryFilter As Boolean = True, Optional ByVal secondaryFilter As Boolean = True)
            ' Get the data for the report
            Dim op As OleDbConnection, mdr As OleDbDataReader, oCmd As OleDbCommand
            ' rCount holds the total from the first scalar query. cb is the row budget of the
            ' running loop: the total count in the unpaged branch, and the writer's page size in
            ' the paged branch.
            Dim rCount As Long, iterator As Long, cb As Long, eCmd As OleDbCommand
            ' IsOpened becomes True only after the reader has been opened. Rows are read only
            ' while it is True, and an error on a page clears it.
            Dim oSql As Text.StringBuilder, IsOpened As Boolean = False
            Dim ModeStr As String = ""
            Dim dbPassword As String = ResourceStrings.ActivityLogDbPassword
            '---------------------------------------------------------------------------------------
            Try
                'Open connection based on CONNECTION STRING
                oSql = New System.Text.StringBuilder(AppUtilities.ConnectionStrings.BuildOleDbConnectionString(ActivityLogPath & ResourceStrings.Report_TableName1_C1, dbPassword))
                ' The connection string combines the file path (ActivityLogPath plus a resource
                ' table name) with the password. If opening fails here, IsOpened stays False and
                ' the second phase writes only the placeholder row.
                op = New OleDbConnection(oSql.ToString())
                op.Open()
                rCount = 0
                eCmd = New OleDbCommand
                eCmd.Connection = op
                eCmd.CommandText = ResourceStrings.Report_TableCmdLbl_C1
                ' One command object serves all three scalar queries by swapping its CommandText.
                ' This first count becomes the writer's TotalRowCount and the row budget for the
                ' unpaged branch.
                rCount = Convert.ToInt64(eCmd.ExecuteScalar())

                eCmd.CommandText = ResourceStrings.Report_TableCmdLblColum1_C1
                Dim rCount1 As Long = Convert.ToInt64(eCmd.ExecuteScalar())

                eCmd.CommandText = ResourceStrings.Report_TableCmdLblColum2_C1
                Dim rCount2 As Long = Convert.ToInt64(eCmd.ExecuteScalar())

                ' The two further counts are shown in labels, each followed by its resource
                ' suffix, before any row is read.
                Me.FilesCopiedInfo.Text = CStr(rCount1) & ResourceStrings.Activity_Log_SumPagesExclude
                Me.DocRenamedInfo.Text = CStr(rCount2) & ResourceStrings.Activity_Log_SumPagesExclude1

                ' Sql Condition Setting based on the Passedflag value 
                If primaryFilter And secondaryFilter Then
                    ' The two flags select one of four fixed SQL texts, one for each combination.
                    ' All four combinations are covered, so ModeStr is always set once this block
                    ' is reached.
                    ModeStr = ResourceStrings.Report_TableSQL_C1_1
                ElseIf primaryFilter And Not secondaryFilter Then
                    ModeStr = ResourceStrings.Report_TableSQL_C1_2
                ElseIf Not primaryFilter And secondaryFilter Then
                    ModeStr = ResourceStrings.Report_TableSQL_C1_3
                ElseIf Not primaryFilter And Not secondaryFilter Then
                    ModeStr = ResourceStrings.Report_TableSQL_C1_4
                End If

                ' SQL Command Text setting
                oCmd = New OleDbCommand(ModeStr, op)
                ' The reader needs the open connection, so the connection is left open here and
                ' closed in the second phase's Finally after the rows are consumed.
                mdr = oCmd.ExecuteReader()
                IsOpened = True
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_General_102, ResourceStrings.Logging_Err01, ex.Message)
            Finally
                'Dispose of ADO objects we no longer need
                If Not eCmd Is Nothing Then
                    ' Only the commands are released here; the reader and connection stay open for
                    ' the row loop below.
                    eCmd.Dispose()
                    eCmd = Nothing
                End If
                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                    oCmd = Nothing
                End If
            End Try
            iterator = 0
            cb = rCount
            '---------------------------------------------------------------------------------------
            Try
                ' The writer receives the total count before OnPrepare, even when opening failed
                ' and the count is still zero.
                e.TotalRowCount = rCount
                e.OnPrepare()
                ' Cancellation is enabled before reading, and each loop below checks
                ' IsCancelRequested after every row.
                UpdateHost.CanCancel = True
                ' Rows are read only when the reader opened and the count query reported at least
                ' one row; otherwise the placeholder row is written. And evaluates every operand,
                ' which is harmless here because each operand is a plain check.
                If IsOpened And cb > 0 And Not mdr Is Nothing Then
                    ' loop pages
                    If TypeOf e Is PagedNamedTableWriter Then
                        ' The page loop ends only when TotalRowCount is no longer positive, an
                        ' error clears IsOpened, or Exit Do runs. Running out of reader rows ends
                        ' only the inner row loop.
                        Do While e.TotalRowCount > 0 And IsOpened
                            Try
                                e.OnBeginPage()
                                iterator = 0
                                ' The page size is taken from the writer at the start of each
                                ' page, so progress restarts on every page. With PageRowCount 50,
                                ' after 25 rows CInt(25 / 50 * 100) gives 50 percent.
                                cb = e.PageRowCount
                                While iterator < cb AndAlso mdr.Read
                                    ' Each row carries seven cells, and DBNull values become empty
                                    ' strings. The C1_13 column is not copied into a cell: the
                                    ' cell gets imagefile when the column has a value and Nothing
                                    ' when it is null. The column's text, or an empty string, is
                                    ' also passed as the last AddRow argument.
                                    e.AddRow(New Object() {IIf(mdr(ResourceStrings.Report_TableHdrName_C1_1) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_1)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_2) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_2)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_10) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_10)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_4) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_4)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_5) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_5)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_13) Is DBNull.Value, Nothing, imagefile), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_7) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_7))}, False, False, False, CStr(IIf(mdr(ResourceStrings.Report_TableHdrName_C1_13) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_13))))
                                    iterator += 1
                                    'ACTIVITY LOG DATA UPDATION
                                    UpdateHost.OnProcessStatusUpdate(e.ProcessText, CInt(iterator / cb * 100))
                                    If UpdateHost.IsCancelRequested Then
                                        ' Cancelling leaves both the row loop and the page loop;
                                        ' the Finally still ends the current page.
                                        Exit Do
                                    End If
                                End While
                                '**********LOOP END************************************
                            Catch ex As Exception
                                ' Clearing IsOpened stops the page loop. The error is logged and
                                ' shown in a message box owned by the updater window, and the
                                ' Finally still ends the page.
                                IsOpened = False
                                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_General_102, ResourceStrings.Logging_Err02, ex.Message)
                                MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Do
                            Finally
                                ' OnEndPage runs after every OnBeginPage, whether the page
                                ' finished, failed or was cancelled.
                                e.OnEndPage()
                            End Try
                        Loop
                    Else
                        ' not grouped
                        Do While iterator < cb AndAlso mdr.Read
                            ' Rows for other writers have eight cells, with the C1_2 column both
                            ' first and third, and are limited by the total count rather than a
                            ' page size. For a count of 200, progress after 50 rows is CInt(50 /
                            ' 200 * 100) = 25 percent.
                            e.AddRow(New Object() {IIf(mdr(ResourceStrings.Report_TableHdrName_C1_2) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_2)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_1) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_1)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_2) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_2)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_10) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_10)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_4) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_4)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_5) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_5)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_13) Is DBNull.Value, Nothing, imagefile), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_7) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_7))}, False, False, False, CStr(IIf(mdr(ResourceStrings.Report_TableHdrName_C1_13) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_13))))
                            iterator += 1

                            UpdateHost.OnProcessStatusUpdate(e.ProcessText, CInt(iterator / cb * 100))
                            If UpdateHost.IsCancelRequested Then
                                Exit Do
                            End If
                        Loop
                    End If
                Else
                    ' Two resource message strings form the single placeholder row when no data
                    ' could be read.
                    e.AddRow(New Object() {ResourceStrings.Report_RecordMsg_C1_2, ResourceStrings.Report_RecordMsg_C1_3}, False, False, False, "")
                End If
                ' Progress is set to 100 with the report description after normal completion and
                ' also after a cancellation.
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.Report_TableDescr_C1_1, 100)
            Catch ex As Exception
                ' An exception from OnPrepare or the row loops lands here, is logged, and still
                ' reaches OnEnd and the cleanup below.
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_General_102, ResourceStrings.Logging_Err02, ex.Message)
            Finally
                ' OnEnd is called on every path before the reader and connection are released.
                e.OnEnd()
                ' Clean up
                If Not mdr Is Nothing Then
                    ' The reader is closed before the connection it depends on.
                    If Not mdr.IsClosed Then
                        mdr.Close()
                    End If
                    mdr = Nothing
                End If
                If Not op Is Nothing Then
                    If Not (op.State = ConnectionState.Closed) Then
                        op.Close()
                    End If
                    ' The connection is disposed whether or not it was open, so a connection that
                    ' failed to open is also released.
                    op.Dispose()
                    op = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Gets data to report.
        ''' </summary>
        ''' <param name="e">
        ''' The <see cref="ReportWriter"/> instance that provides the host for this method.
        ''' </param>
        ''' -----------------------------------------------------------------------------
        Private Sub FillRecentReport(ByVal e As ReportWriter)
            ' Compared with FillFilteredReport, this method runs one count query and one fixed SQL
            ' query against a different table file, updates no labels, and always uses the page
            ' loop whatever the writer type.
            Dim op As OleDbConnection, mdr As OleDbDataReader, oCmd As OleDbCommand, eCmd As OleDbCommand,
            oSql As Text.StringBuilder
            Dim rCount As Long, iterator As Long, cb As Long, IsOpened As Boolean = False
            Dim dbPassword As String = ResourceStrings.ActivityLogDbPassword
            '---------------------------------------------------------------------------------------
            Try
                'OPEN CONNECTION STRING
                'EXECUTING SQL SCALAR COMMANDS
                oSql = New System.Text.StringBuilder(AppUtilities.ConnectionStrings.BuildOleDbConnectionString(ActivityLogPath & ResourceStrings.Report_table3Name_C3, dbPassword))

                op = New OleDbConnection(oSql.ToString())
                op.Open()

                rCount = 0
                eCmd = New OleDbCommand

                eCmd.Connection = op
                eCmd.CommandText = ResourceStrings.Report_cmdLabel_C3
                ' The single count becomes both the writer's TotalRowCount and the condition for
                ' reading rows at all.
                rCount = Convert.ToInt64(eCmd.ExecuteScalar())
                oCmd = New OleDbCommand(ResourceStrings.Report_SQLQuery_C3, op)
                mdr = oCmd.ExecuteReader()
                ' IsOpened is reached only after the count and the reader both succeeded.
                IsOpened = True
            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_RecentLog, ResourceStrings.Logging_Err01, ex.Message)
            Finally
                ' Only the commands are released; the reader and connection remain open for the
                ' page loop.
                If Not eCmd Is Nothing Then
                    eCmd.Dispose()
                    eCmd = Nothing
                End If
                If Not oCmd Is Nothing Then
                    oCmd.Dispose()
                    oCmd = Nothing
                End If
            End Try
            iterator = 0
            cb = rCount
            '---------------------------------------------------------------------------------------
            Try
                ' SQL COMMAND EXECUTE
                e.TotalRowCount = rCount
                e.OnPrepare()
                UpdateHost.CanCancel = True
                ' With no reader or a zero count, the one-cell placeholder row is written instead
                ' of data.
                If IsOpened And cb > 0 And Not mdr Is Nothing Then

                    ' loop pages
                    Do While e.TotalRowCount > 0 And IsOpened
                        Try
                            e.OnBeginPage()
                            '-----------------------------------------------------------------------
                            iterator = 0
                            ' get the # rows for the next page
                            cb = e.PageRowCount
                            '-----------------------------------------------------------------------
                            While iterator < cb AndAlso mdr.Read
                                ' The seven cells come in a different order from the filtered
                                ' report, with the C1_7 column before the image cell. A non-null
                                ' C1_13 value appears as the standard information icon, and the
                                ' last AddRow argument is always empty.
                                e.AddRow(New Object() {IIf(mdr(ResourceStrings.Report_TableHdrName_C1_1) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_1)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_2) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_2)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_10) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_10)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_4) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_4)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_5) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_5)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_7) Is DBNull.Value, "", mdr(ResourceStrings.Report_TableHdrName_C1_7)), IIf(mdr(ResourceStrings.Report_TableHdrName_C1_13) Is DBNull.Value, Nothing, System.Drawing.SystemIcons.Information)}, False, False, False, "")

                                iterator += 1
                                UpdateHost.OnProcessStatusUpdate(e.ProcessText, CInt(iterator / cb * 100))
                                If UpdateHost.IsCancelRequested Then
                                    Exit Do
                                End If
                            End While
                            '**********LOOP END**************************************************************
                        Catch ex As Exception
                            ' An error clears IsOpened so no further page starts; it is logged
                            ' under the recent-log category and shown to the user.
                            IsOpened = False
                            Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_RecentLog, ResourceStrings.Logging_Err02, ex.Message)
                            MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Do
                        Finally
                            e.OnEndPage()
                        End Try
                    Loop
                Else
                    ' Single-cell placeholder row for an empty or unreadable log.
                    e.AddRow(New Object() {ResourceStrings.Report_RecordMsg_C3}, False, False, False, "")
                End If
                ' Final progress of 100 with the recent-report description is reported after
                ' completion or cancellation.
                UpdateHost.OnProcessStatusUpdate(ResourceStrings.Report_table3Descr_C3, 100)

            Catch ex As Exception
                Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationName, ResourceStrings.Logging_Category_RecentLog, ResourceStrings.Logging_Err02, ex.Message)
            Finally
                ' OnEnd always runs, then the reader and connection are closed in the same order
                ' as in FillFilteredReport.
                e.OnEnd()
                ' Clean up
                If Not mdr Is Nothing Then
                    If Not mdr.IsClosed Then
                        mdr.Close()
                    End If
                    mdr = Nothing
                End If
                If Not op Is Nothing Then
                    If Not (op.State = ConnectionState.Closed) Then
                        op.Close()
                    End If
                    op.Dispose()
                    op = Nothing
                End If
            End Try
        End Sub
    End Class
End Namespace
