' Reads activity log rows from a database file under ActivityLogPath through OLE DB and feeds them
' into a ReportWriter, one method for the filtered log and one for the full log. Each method works
' in two phases: the first opens the connection, runs count queries and opens a data reader, and
' sets a success flag only once the reader is open; the second drives the writer through
' OnPrepare, AddRow calls (per page where paging is used) and OnEnd, reporting progress to
' ReportHost and stopping when the user cancels. The connection and reader opened in the first
' phase are shared with the second and are closed only in its Finally block. Errors in either
' phase are logged rather than rethrown, so the writer is still finished.
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms
Imports Contracts
Imports ExportTemplateWizard
Imports Logging

Namespace ActivityLogReports
    Partial Public Class ActivityLogReport
        Inherits ReportBase

        ''' <summary>
        ''' Loads the filtered log. The two flags pick one of four row queries. Writers that are a
        ''' PagedReportBuilder get rows page by page between OnBeginPage and OnEndPage; any other
        ''' writer gets one flat run of rows, capped at the total count.
        ''' </summary>
        Private Sub LoadFilteredRows(ByVal e As ReportWriter, Optional ByVal includeProcessed As Boolean = True, Optional ByVal includeErrors As Boolean = True)
            Dim connection As OleDbConnection
            Dim reader As OleDbDataReader
            Dim readerCommand As OleDbCommand
            Dim totalCount As Long
            Dim countCommand As OleDbCommand
            Dim connectionString As StringBuilder
            Dim processedCount, errorCount As Long
            Dim strSQL As String

            ' Becomes True only after ExecuteReader succeeds. While it stays False, the second
            ' phase writes a placeholder row instead of reading.
            Dim convertSuccess As Boolean = False

            Dim CRPDatabasePassWord As String = ReportStrings.DatabasePassword

            ' The four branches below cover every combination of the two flags, so one of them
            ' always replaces this value.
            strSQL = ""
            Try

                'Get the Log Path for activity Log
                connectionString = New StringBuilder(ConnectionStringBuilder.Build(ActivityLogPath & ReportStrings.FilteredLogFileName, CRPDatabasePassWord))

                connection = New OleDbConnection(connectionString.ToString)
                connection.Open()
                totalCount = 0
                countCommand = New OleDbCommand
                countCommand.Connection = connection

                'Total count
                countCommand.CommandText = ReportStrings.FilteredTotalCountQuery
                ' Convert.ToInt64 returns 0 for Nothing but throws on DBNull.Value. The throw
                ' lands in the Catch below and leaves convertSuccess False.
                totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

                ' The same command object is reused for each scalar query by swapping its
                ' CommandText. Only totalCount feeds the writer; the other two counts are for
                ' display.
                countCommand.CommandText = ReportStrings.ProcessedCountQuery
                processedCount = Convert.ToInt64(countCommand.ExecuteScalar())

                countCommand.CommandText = ReportStrings.ErrorCountQuery
                errorCount = Convert.ToInt64(countCommand.ExecuteScalar())

                ' The counts are shown before the row query runs, so the text boxes keep them even
                ' if opening the reader fails.
                txtProcessed.Text = processedCount & ReportStrings.ProcessedLabelSuffix
                txtError.Text = errorCount & ReportStrings.ErrorLabelSuffix

                If includeProcessed And includeErrors Then
                    strSQL = ReportStrings.ProcessedAndErrorsQuery
                ElseIf (includeProcessed And Not includeErrors) Then
                    strSQL = ReportStrings.ProcessedOnlyQuery
                ElseIf (Not includeProcessed And includeErrors) Then
                    strSQL = ReportStrings.ErrorsOnlyQuery
                ElseIf (Not includeProcessed And Not includeErrors) Then
                    strSQL = ReportStrings.NeitherQuery
                End If
                ' The reader stays open on the shared connection after this Try ends; the second
                ' phase consumes it.
                readerCommand = New OleDbCommand(strSQL, connection)
                reader = readerCommand.ExecuteReader
                convertSuccess = True

            Catch ex As Exception
                ' Only logged. Execution falls through to the second phase with convertSuccess
                ' False, and the writer gets a placeholder row there.
                LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadFilteredRowsTitle, ReportStrings.OpenErrorMessage, ex.Message)

            Finally
                ' The locals have no initializer, so VB gives them Nothing. These checks therefore
                ' hold even when an exception came before a command was created.
                If Not (countCommand Is Nothing) Then
                    countCommand.Dispose()
                    countCommand = Nothing
                End If
                If Not (readerCommand Is Nothing) Then
                    readerCommand.Dispose()
                    readerCommand = Nothing
                End If
            End Try


            Dim rowIndex As Long = 0
            ' Starts as the query's total. The paged branch replaces it with PageRowCount on each
            ' page, while the flat branch keeps it as the cap on rows read.
            Dim rowLimit As Long = totalCount
            Dim CommissionReward2Sum As Double
            Dim CommissionReward2Rest As Double

            Try

                ' The total is set before OnPrepare so the writer knows it while preparing. After
                ' a failed first phase it is 0.
                e.TotalRowCount = totalCount
                e.OnPrepare()

                ReportHost.ShowProgress(True)
                ' All three must hold. A zero count, a failed open or a missing reader sends
                ' control to the placeholder row in the Else branch.
                If convertSuccess And rowLimit > 0 And Not reader Is Nothing Then
                    If TypeOf e Is PagedReportBuilder Then
                        ' The page loop repeats while the writer reports a positive TotalRowCount
                        ' and no read error has cleared convertSuccess. Cancellation also ends it,
                        ' through the check after each page.
                        While (e.TotalRowCount > 0) And convertSuccess
                            Try
                                e.OnBeginPage()

                                rowIndex = 0
                                ' Progress is measured within the current page. For example, with
                                ' PageRowCount 50, the 25th row reports 25 / 50 * 100 = 50.
                                rowLimit = e.PageRowCount
                                CommissionReward2Sum = 0
                                CommissionReward2Rest = 0
                                ' AndAlso keeps Read from being called once the page is full. With
                                ' And, one row would be consumed and never added.
                                While rowIndex < rowLimit AndAlso reader.Read

                                    If Not reader(ReportStrings.SumColumn) Is DBNull.Value Then
                                        ' The reader value is converted to String implicitly. If
                                        ' it doesn't parse, TryParse sets the target to 0. The sum
                                        ' and rest variables are reset only at the start of each
                                        ' page.
                                        Double.TryParse(reader(ReportStrings.SumColumn), CommissionReward2Sum)
                                    End If
                                    If Not reader(ReportStrings.RestColumn) Is DBNull.Value Then
                                        Double.TryParse(reader(ReportStrings.RestColumn), CommissionReward2Rest)
                                    End If
                                    ' Text columns that are DBNull become "", and a DBNull sum
                                    ' becomes EmptySumText. The link slot holds linkImage only
                                    ' when a link exists, and the link text itself goes in the
                                    ' last argument. IIf evaluates both branches, so each column
                                    ' is read more than once.
                                    e.AddRow(New Object() { _
                                        IIf(reader(ReportStrings.NameColumn) Is DBNull.Value, "", reader(ReportStrings.NameColumn)), _
                                        IIf(reader(ReportStrings.TypeColumn) Is DBNull.Value, "", reader(ReportStrings.TypeColumn)), _
                                        IIf(reader(ReportStrings.SourceColumn) Is DBNull.Value, "", reader(ReportStrings.SourceColumn)), _
                                        IIf(reader(ReportStrings.StatusColumn) Is DBNull.Value, "", reader(ReportStrings.StatusColumn)), _
                                        IIf(reader(ReportStrings.TargetColumn) Is DBNull.Value, "", reader(ReportStrings.TargetColumn)), _
                                        IIf(reader(ReportStrings.ActionColumn) Is DBNull.Value, "", reader(ReportStrings.ActionColumn)), _
                                        IIf(reader(ReportStrings.SumColumn) Is DBNull.Value, ReportStrings.EmptySumText, reader(ReportStrings.SumColumn)), _
                                        IIf(reader(ReportStrings.RestColumn) Is DBNull.Value, "", reader(ReportStrings.RestColumn)), _
                                        IIf(reader(ReportStrings.StartTimeColumn) Is DBNull.Value, "", reader(ReportStrings.StartTimeColumn)), _
                                        IIf(reader(ReportStrings.EndTimeColumn) Is DBNull.Value, "", reader(ReportStrings.EndTimeColumn)), _
                                        IIf(reader(ReportStrings.LinkColumn) Is DBNull.Value, Nothing, linkImage), _
                                        IIf(reader(ReportStrings.CommentColumn) Is DBNull.Value, "", reader(ReportStrings.CommentColumn))}, False, False, False, _
                                        IIf(reader(ReportStrings.LinkColumn) Is DBNull.Value, "", reader(ReportStrings.LinkColumn)))

                                    rowIndex += 1
                                    ReportHost.SetProgress(e.ProcessText, (CType(rowIndex / rowLimit, Double)) * 100)
                                    ' Exit While leaves only this inner row loop. The check after
                                    ' the page ends the outer loop too.
                                    If ReportHost.IsCancelled() Then Exit While
                                End While


                            Catch ex As Exception
                                ' Clearing the flag stops the page loop once the Finally has
                                ' closed the page. The user sees the error in a message box as
                                ' well as in the log.
                                convertSuccess = False
                                LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadFilteredRowsTitle, ReportStrings.ReadErrorMessage, ex.Message)
                                MessageBox.Show(ReportHost.MainWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                ' It is in the Finally so that every page begun with OnBeginPage
                                ' is ended, even after a read error or a throw inside OnBeginPage.
                                e.OnEndPage()
                            End Try
                            If ReportHost.IsCancelled() Then Exit While
                        End While
                    Else

                        ' This flat path has no pages, so rowLimit is still the total count and
                        ' progress covers the whole run. For example, after 50 of 200 rows it
                        ' reports 25.
                        While rowIndex < rowLimit AndAlso reader.Read
                            ' Unlike the paged branch, the parsed values are reset for every row
                            ' here.
                            CommissionReward2Sum = 0
                            CommissionReward2Rest = 0
                            If Not reader(ReportStrings.SumColumn) Is DBNull.Value Then
                                Double.TryParse(reader(ReportStrings.SumColumn), CommissionReward2Sum)
                            End If
                            If Not reader(ReportStrings.RestColumn) Is DBNull.Value Then
                                Double.TryParse(reader(ReportStrings.RestColumn), CommissionReward2Rest)
                            End If
                            ' This array has thirteen entries: the status value first, then the
                            ' same twelve values, in the same order, as in the paged branch.
                            e.AddRow(New Object() { _
                                IIf(reader(ReportStrings.StatusColumn) Is DBNull.Value, "", reader(ReportStrings.StatusColumn)), _
                                    IIf(reader(ReportStrings.NameColumn) Is DBNull.Value, "", reader(ReportStrings.NameColumn)), _
                                    IIf(reader(ReportStrings.TypeColumn) Is DBNull.Value, "", reader(ReportStrings.TypeColumn)), _
                                    IIf(reader(ReportStrings.SourceColumn) Is DBNull.Value, "", reader(ReportStrings.SourceColumn)), _
                                    IIf(reader(ReportStrings.StatusColumn) Is DBNull.Value, "", reader(ReportStrings.StatusColumn)), _
                                    IIf(reader(ReportStrings.TargetColumn) Is DBNull.Value, "", reader(ReportStrings.TargetColumn)), _
                                    IIf(reader(ReportStrings.ActionColumn) Is DBNull.Value, "", reader(ReportStrings.ActionColumn)), _
                                    IIf(reader(ReportStrings.SumColumn) Is DBNull.Value, ReportStrings.EmptySumText, reader(ReportStrings.SumColumn)), _
                                    IIf(reader(ReportStrings.RestColumn) Is DBNull.Value, "", reader(ReportStrings.RestColumn)), _
                                    IIf(reader(ReportStrings.StartTimeColumn) Is DBNull.Value, "", reader(ReportStrings.StartTimeColumn)), _
                                    IIf(reader(ReportStrings.EndTimeColumn) Is DBNull.Value, "", reader(ReportStrings.EndTimeColumn)), _
                                    IIf(reader(ReportStrings.LinkColumn) Is DBNull.Value, Nothing, linkImage), _
                                    IIf(reader(ReportStrings.CommentColumn) Is DBNull.Value, "", reader(ReportStrings.CommentColumn))}, False, False, False, _
                                    IIf(reader(ReportStrings.LinkColumn) Is DBNull.Value, "", reader(ReportStrings.LinkColumn)))

                            rowIndex += 1
                            ReportHost.SetProgress(e.ProcessText, (CType(rowIndex / rowLimit, Double)) * 100)
                            ' Cancelling ends the flat run at once, and the rows already added are
                            ' kept.
                            If ReportHost.IsCancelled() Then Exit While
                        End While


                    End If
                Else
                    ' The placeholder row has two columns: an empty cell and the no-rows text.
                    e.AddRow(New Object() {"", ReportStrings.NoFilteredRowsText}, False, False, False, "")
                End If

                ' Progress is set to 100 after either path, including after a cancel or a read
                ' error that was already caught inside the page loop.
                ReportHost.SetProgress(ReportStrings.FilteredDoneText, 100)

            Catch ex As Exception
                ' Catches failures outside the per-page handler, such as from OnPrepare,
                ' ShowProgress or the flat loop. These are logged without showing a message box.
                LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadFilteredRowsTitle, ReportStrings.ReadErrorMessage, ex.Message)
            Finally
                ' OnEnd runs in every case, before the reader and connection are released.
                e.OnEnd()
                ' The reader is closed before the connection it reads from.
                If Not (reader Is Nothing) Then
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If
                    reader = Nothing
                End If
                If Not (connection Is Nothing) Then
                    ' Close is skipped when the connection is already closed, for example when
                    ' Open failed. Dispose is still called.
                    If connection.State <> ConnectionState.Closed Then
                        connection.Close()
                    End If
                    connection.Dispose()
                    connection = Nothing
                End If
            End Try

        End Sub


        ''' <summary>
        ''' Loads the full log with the same two-phase structure, using one count query and one row
        ''' query against a different file name. Unlike the filtered load, it uses the page loop for
        ''' every writer type, has no link column and passes an empty link text.
        ''' </summary>
        Private Sub LoadAllRows(ByVal e As ReportWriter)
            Dim connection As OleDbConnection
            Dim reader As OleDbDataReader
            Dim readerCommand As OleDbCommand
            Dim totalCount As Long
            Dim countCommand As OleDbCommand
            Dim connectionString As StringBuilder
            Dim rowIndex, rowLimit As Long

            Dim strSQL As String

            ' This flag gates the second phase the same way as in the filtered load: it turns True
            ' only once the reader is open.
            Dim convertSuccess As Boolean = False

            Dim CRPDatabasePassWord As String = ReportStrings.DatabasePassword

            Try

                'Get the Log Path for activity Log
                connectionString = New StringBuilder(ConnectionStringBuilder.Build(ActivityLogPath & ReportStrings.AllLogFileName, CRPDatabasePassWord))

                connection = New OleDbConnection(connectionString.ToString)
                connection.Open()
                totalCount = 0
                countCommand = New OleDbCommand
                countCommand.Connection = connection

                'Total count
                countCommand.CommandText = ReportStrings.AllTotalCountQuery
                ' This is the only count here. It sets both the gate and the writer's
                ' TotalRowCount. A DBNull result throws and leaves convertSuccess False.
                totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

                strSQL = ReportStrings.AllRowsQuery

                readerCommand = New OleDbCommand(strSQL, connection)
                reader = readerCommand.ExecuteReader
                convertSuccess = True

            Catch ex As Exception
                ' The error is logged under the all-rows title. The method still continues to the
                ' second phase so that OnPrepare and OnEnd run.
                LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadAllRowsTitle, ReportStrings.OpenErrorMessage, ex.Message)
            Finally
                ' Disposing the commands here leaves the reader and connection open for the row
                ' phase.
                If Not (countCommand Is Nothing) Then
                    countCommand.Dispose()
                    countCommand = Nothing
                End If
                If Not (readerCommand Is Nothing) Then
                    readerCommand.Dispose()
                    readerCommand = Nothing
                End If
            End Try


            ' rowLimit is reset to PageRowCount on each page, so the total only matters for the
            ' rowLimit > 0 gate below.
            rowIndex = 0
            rowLimit = totalCount
            Dim CommissionReward2Sum As Double
            Dim CommissionReward2Rest As Double
            Try

                e.TotalRowCount = totalCount
                e.OnPrepare()

                ReportHost.ShowProgress(True)

                If convertSuccess And rowLimit > 0 And Not reader Is Nothing Then

                    ' OnBeginPage and OnEndPage are called for any writer, not only for a
                    ' PagedReportBuilder. Otherwise the loop ends under the same conditions as in
                    ' the filtered load.
                    While (e.TotalRowCount > 0) And convertSuccess
                        Try
                            e.OnBeginPage()

                            rowIndex = 0
                            rowLimit = e.PageRowCount
                            CommissionReward2Sum = 0
                            CommissionReward2Rest = 0
                            ' AndAlso again prevents reading one row past a full page.
                            While rowIndex < rowLimit AndAlso reader.Read

                                If Not reader(ReportStrings.SumColumn) Is DBNull.Value Then
                                    Double.TryParse(reader(ReportStrings.SumColumn), CommissionReward2Sum)
                                End If
                                If Not reader(ReportStrings.RestColumn) Is DBNull.Value Then
                                    Double.TryParse(reader(ReportStrings.RestColumn), CommissionReward2Rest)
                                End If
                                ' Eleven values in the same order as the filtered paged rows,
                                ' without the link slot. The trailing link argument is always "".
                                e.AddRow(New Object() { _
                                    IIf(reader(ReportStrings.NameColumn) Is DBNull.Value, "", reader(ReportStrings.NameColumn)), _
                                    IIf(reader(ReportStrings.TypeColumn) Is DBNull.Value, "", reader(ReportStrings.TypeColumn)), _
                                    IIf(reader(ReportStrings.SourceColumn) Is DBNull.Value, "", reader(ReportStrings.SourceColumn)), _
                                    IIf(reader(ReportStrings.StatusColumn) Is DBNull.Value, "", reader(ReportStrings.StatusColumn)), _
                                    IIf(reader(ReportStrings.TargetColumn) Is DBNull.Value, "", reader(ReportStrings.TargetColumn)), _
                                    IIf(reader(ReportStrings.ActionColumn) Is DBNull.Value, "", reader(ReportStrings.ActionColumn)), _
                                    IIf(reader(ReportStrings.SumColumn) Is DBNull.Value, ReportStrings.EmptySumText, reader(ReportStrings.SumColumn)), _
                                    IIf(reader(ReportStrings.RestColumn) Is DBNull.Value, "", reader(ReportStrings.RestColumn)), _
                                    IIf(reader(ReportStrings.StartTimeColumn) Is DBNull.Value, "", reader(ReportStrings.StartTimeColumn)), _
                                    IIf(reader(ReportStrings.EndTimeColumn) Is DBNull.Value, "", reader(ReportStrings.EndTimeColumn)), _
                                    IIf(reader(ReportStrings.CommentColumn) Is DBNull.Value, "", reader(ReportStrings.CommentColumn))}, False, False, False, "")

                                rowIndex += 1
                                ' PageRowCount must be positive for this line to run, so the
                                ' division never divides by zero.
                                ReportHost.SetProgress(e.ProcessText, (CType(rowIndex / rowLimit, Double)) * 100)

                                If ReportHost.IsCancelled() Then Exit While
                            End While


                        Catch ex As Exception
                            ' The flag stops further pages once this page has been ended in the
                            ' Finally.
                            convertSuccess = False
                            LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadAllRowsTitle, ReportStrings.ReadErrorMessage, ex.Message)
                            MessageBox.Show(ReportHost.MainWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            e.OnEndPage()
                        End Try
                        ' A cancel seen inside the row loop only breaks that loop. This check
                        ' stops the remaining pages.
                        If ReportHost.IsCancelled() Then Exit While
                    End While
                Else

                    ' This placeholder row has a single column, unlike the two-column one in the
                    ' filtered load.
                    e.AddRow(New Object() {ReportStrings.NoRowsText}, False, False, False, "")
                End If

                ReportHost.SetProgress(ReportStrings.AllDoneText, 100)

            Catch ex As Exception
                ' Logs failures from outside the page loop, such as from OnPrepare or
                ' ShowProgress.
                LogService.GetWriter.WriteToLog(ReportStrings.LogSource, ReportStrings.LoadAllRowsTitle, ReportStrings.ReadErrorMessage, ex.Message)
            Finally
                ' As in the filtered load, the writer is ended first, then the reader is closed
                ' and the connection is closed and disposed.
                e.OnEnd()
                If Not (reader Is Nothing) Then
                    If Not reader.IsClosed Then
                        reader.Close()
                    End If
                    reader = Nothing
                End If
                If Not (connection Is Nothing) Then
                    If connection.State <> ConnectionState.Closed Then
                        connection.Close()
                    End If
                    connection.Dispose()
                    connection = Nothing
                End If
            End Try
        End Sub

    End Class

End Namespace
