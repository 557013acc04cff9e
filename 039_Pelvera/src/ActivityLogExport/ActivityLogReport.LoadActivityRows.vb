' Reads activity records from an OLE DB database and streams them into a ReportBuilder one row at
' a time, reporting progress and stopping early if the user cancels. Both methods work in two
' phases. The first opens the connection, counts the rows, starts a data reader and disposes the
' commands. The second sets the report's total, calls OnPrepare, writes rows (inside
' OnBeginPage/OnEndPage pairs when paging), then always calls OnEnd and closes the reader before
' the connection. Any failure is logged, and a read error is also shown in a message box. A source
' that is empty or could not be opened produces a single placeholder row instead.
Namespace ActivityLogExport
Partial Public Class ActivityLogReport
    Inherits AppHost.ExportTaskBase

#Region "iService related methods"

#Region "Export"

#Region "Event logs Export"
    ''' <summary>
    ''' Exports the activity log into report. The two flags choose which of four select queries
    ''' runs, and both default to True. The method also writes two totals into the form's labels
    ''' before any rows are read.
    ''' </summary>
    Private Sub LoadActivityRows(ByVal report As ReportBuilder, Optional ByVal includeFirst As Boolean = True, Optional ByVal includeSecond As Boolean = True)
        Dim connection As System.Data.OleDb.OleDbConnection
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim readerCommand As System.Data.OleDb.OleDbCommand
        Dim rowCount As Long
        Dim countCommand As System.Data.OleDb.OleDbCommand
        Dim connectionBuilder As System.Text.StringBuilder
        Dim firstTotal As Long
        Dim pageRowCount As Long
        Dim rowIndex As Long
        Dim query As String
        Dim isOpen As Boolean
        ' isOpen becomes True only after the reader exists. It stays False if opening, counting or
        ' querying throws, and the second phase then writes the placeholder row instead of
        ' reading.
        isOpen = False
        query = ""
        Dim password As String = ExportWizard.Strings2.DatabasePassword()
        Dim secondTotal As Long
        Dim firstNumber As Double
        Dim secondNumber As Double

        Try
            ' The connection string is built from ActivityLogPath joined to the database file
            ' name, plus the password.
            connectionBuilder = New System.Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & ExportWizard.Strings2.ActivityDatabaseFile(), password))
            connection = New System.Data.OleDb.OleDbConnection(connectionBuilder.ToString())
            connection.Open()

            rowCount = 0
            countCommand = New System.Data.OleDb.OleDbCommand
            countCommand.Connection = connection
            countCommand.CommandText = ExportWizard.Strings2.CountActivityRowsQuery()
            ' rowCount stays 0 if any step before this throws. A Long defaults to 0, so the
            ' row-writing branch is skipped even when the failure happens before this line.
            rowCount = Convert.ToInt64(countCommand.ExecuteScalar())

            ' The same command object runs all three scalar queries by swapping CommandText, so
            ' only one command needs disposing.
            countCommand.CommandText = ExportWizard.Strings2.FirstTotalQuery()
            firstTotal = Convert.ToInt64(countCommand.ExecuteScalar())

            countCommand.CommandText = ExportWizard.Strings2.SecondTotalQuery()
            secondTotal = Convert.ToInt64(countCommand.ExecuteScalar())

            FirstTotalLabel.Text = CStr(firstTotal) & ExportWizard.Strings2.FirstTotalSuffix()
            SecondTotalLabel.Text = CStr(secondTotal) & ExportWizard.Strings2.SecondTotalSuffix()

            ' The flags map to four exclusive queries. For example, includeFirst=True and
            ' includeSecond=False selects SelectFirstOnlyQuery, and False/False selects
            ' SelectNoneQuery.
            If includeFirst And includeSecond Then
                query = ExportWizard.Strings2.SelectBothQuery()

            ElseIf includeFirst And Not includeSecond Then
                query = ExportWizard.Strings2.SelectFirstOnlyQuery()

            ElseIf Not includeFirst And includeSecond Then
                query = ExportWizard.Strings2.SelectSecondOnlyQuery()

            ElseIf Not includeFirst And Not includeSecond Then
                query = ExportWizard.Strings2.SelectNoneQuery()
            End If

            readerCommand = New System.Data.OleDb.OleDbCommand(query, connection)
            reader = readerCommand.ExecuteReader()

            isOpen = True

        Catch ex As Exception
            ' An open or query failure is only logged here. Execution continues into the second
            ' Try, which still runs OnPrepare and OnEnd so the report is always closed off.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadActivityRowsContext(), ExportWizard.Strings2.OpenDatabaseFailed(), ex.Message)
        Finally
            ' Only the commands are disposed at this point. The reader and connection must stay
            ' open for the row loop and are closed in the last Finally block.
            If (Not (countCommand) Is Nothing) Then
                countCommand.Dispose()
                countCommand = Nothing
            End If

            If (Not (readerCommand) Is Nothing) Then
                readerCommand.Dispose()
                readerCommand = Nothing
            End If
        End Try

        rowIndex = 0
        ' Starts the page size at the counted total. The non-paged branch keeps this value, so
        ' there it caps the whole export at rowCount rows.
        pageRowCount = rowCount

        Try
            ' TotalRowCount must be set before OnPrepare so the report is prepared knowing how
            ' many rows are coming.
            report.TotalRowCount = rowCount
            report.OnPrepare()
            ProgressReporter.Start(True)

            If (isOpen) And (pageRowCount > 0) And (reader IsNot Nothing) Then
                ' A ListPageWriter gets rows in pages bracketed by OnBeginPage/OnEndPage. Any
                ' other builder gets one unpaged run.
                If TypeOf report Is ListPageWriter Then
                    ' This loop keeps going while the report's TotalRowCount stays positive and
                    ' isOpen holds. Cancelling or an error clears isOpen.
                    While (report.TotalRowCount > 0) And (isOpen)
                        Try
                            report.OnBeginPage()

                            rowIndex = 0
                            ' The page size comes from the report after OnBeginPage, and rowIndex
                            ' restarts at 0, so progress is measured per page.
                            pageRowCount = report.PageRowCount

                            ' AndAlso matters here. Once rowIndex reaches the page size, Read is
                            ' not called, so no row is consumed and lost between pages.
                            While (rowIndex < pageRowCount) AndAlso reader.Read()

                                ' Both numbers are reset for every row. A null column or a failed
                                ' TryParse (which yields 0) therefore leaves 0 instead of the
                                ' previous row's value.
                                firstNumber = 0
                                secondNumber = 0

                                If reader(ExportWizard.Strings2.FirstNumberColumn()) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(reader(ExportWizard.Strings2.FirstNumberColumn())), firstNumber)
                                End If

                                If reader(ExportWizard.Strings2.SecondNumberColumn()) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(reader(ExportWizard.Strings2.SecondNumberColumn())), secondNumber)
                                End If

                                ' IIf evaluates both branches, so each column is read twice. Null
                                ' columns become "", except that a null first number becomes
                                ' DefaultNumber. The extra column contributes ExtraValue when it
                                ' is non-null and Nothing when it is null, and its own text (or
                                ' "") goes in the last argument.
                                report.AddRow(New Object() {IIf(reader(ExportWizard.Strings2.ColumnA()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnA())), IIf(reader(ExportWizard.Strings2.ColumnB()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnB())), IIf(reader(ExportWizard.Strings2.ColumnC()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnC())), IIf(reader(ExportWizard.Strings2.ColumnD()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnD())), IIf(reader(ExportWizard.Strings2.ColumnE()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnE())), IIf(reader(ExportWizard.Strings2.ColumnF()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnF())), IIf(reader(ExportWizard.Strings2.FirstNumberColumn()) Is DBNull.Value, ExportWizard.Strings2.DefaultNumber(), reader(ExportWizard.Strings2.FirstNumberColumn())), IIf(reader(ExportWizard.Strings2.SecondNumberColumn()) Is DBNull.Value, "", reader(ExportWizard.Strings2.SecondNumberColumn())), IIf(reader(ExportWizard.Strings2.ColumnG()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnG())), IIf(reader(ExportWizard.Strings2.ColumnH()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnH())), IIf(reader(ExportWizard.Strings2.ExtraColumn()) Is DBNull.Value, Nothing, ExtraValue), IIf(reader(ExportWizard.Strings2.ColumnI()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnI()))}, False, False, False, CStr(IIf(reader(ExportWizard.Strings2.ExtraColumn()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ExtraColumn()))))

                                rowIndex += 1

                                ' The division is floating point and then rounded by CInt. For
                                ' example, 1 of 3 rows gives 33.33, reported as 33, and 25 of 50
                                ' gives 50.
                                ProgressReporter.Report(report.ProcessText, CInt((rowIndex / pageRowCount) * 100))

                                ' Cancelling clears isOpen, which ends both the page loop and the
                                ' outer loop. OnEndPage still runs from the Finally block.
                                If ProgressReporter.IsCancelled() Then
                                    isOpen = False
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ' Clearing isOpen stops further pages after an error. The message box
                            ' is owned by the progress window and titled with the report's
                            ' ProcessText.
                            isOpen = False
                            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadActivityRowsContext(), ExportWizard.Strings2.ReadRowsFailed(), ex.Message)
                            System.Windows.Forms.MessageBox.Show(CType(ProgressReporter.OwnerWindow(), System.Windows.Forms.IWin32Window), ex.Message, report.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                        Finally
                            ' Runs on success, cancel and error alike, so every OnBeginPage is
                            ' paired with an OnEndPage.
                            report.OnEndPage()
                        End Try
                    End While
                Else
                    ' Unpaged path. pageRowCount is still rowCount here, so at most the counted
                    ' number of rows is read and progress covers the whole export.
                    While (rowIndex < pageRowCount) AndAlso reader.Read()
                        firstNumber = 0
                        secondNumber = 0

                        If reader(ExportWizard.Strings2.FirstNumberColumn()) IsNot DBNull.Value Then
                            Double.TryParse(CStr(reader(ExportWizard.Strings2.FirstNumberColumn())), firstNumber)
                        End If

                        If reader(ExportWizard.Strings2.SecondNumberColumn()) IsNot DBNull.Value Then
                            Double.TryParse(CStr(reader(ExportWizard.Strings2.SecondNumberColumn())), secondNumber)
                        End If

                        ' This layout repeats ColumnD as its first cell, in front of the same
                        ' twelve values the paged branch writes, for 13 cells in total.
                        report.AddRow(New Object() {IIf(reader(ExportWizard.Strings2.ColumnD()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnD())), IIf(reader(ExportWizard.Strings2.ColumnA()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnA())), IIf(reader(ExportWizard.Strings2.ColumnB()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnB())), IIf(reader(ExportWizard.Strings2.ColumnC()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnC())), IIf(reader(ExportWizard.Strings2.ColumnD()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnD())), IIf(reader(ExportWizard.Strings2.ColumnE()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnE())), IIf(reader(ExportWizard.Strings2.ColumnF()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnF())), IIf(reader(ExportWizard.Strings2.FirstNumberColumn()) Is DBNull.Value, ExportWizard.Strings2.DefaultNumber(), reader(ExportWizard.Strings2.FirstNumberColumn())), IIf(reader(ExportWizard.Strings2.SecondNumberColumn()) Is DBNull.Value, "", reader(ExportWizard.Strings2.SecondNumberColumn())), IIf(reader(ExportWizard.Strings2.ColumnG()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnG())), IIf(reader(ExportWizard.Strings2.ColumnH()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnH())), IIf(reader(ExportWizard.Strings2.ExtraColumn()) Is DBNull.Value, Nothing, ExtraValue), IIf(reader(ExportWizard.Strings2.ColumnI()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnI()))}, False, False, False, CStr(IIf(reader(ExportWizard.Strings2.ExtraColumn()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ExtraColumn()))))

                        rowIndex += 1

                        ProgressReporter.Report(report.ProcessText, CInt((rowIndex / pageRowCount) * 100))

                        ' Cancelling here only leaves the loop, because no page bracketing is
                        ' involved.
                        If ProgressReporter.IsCancelled() Then
                            Exit While
                        End If
                    End While
                End If
            Else
                ' Placeholder used when nothing was opened or counted: a blank first cell followed
                ' by the no-rows message.
                report.AddRow(New Object() {"", ExportWizard.Strings2.NoActivityRows()}, False, False, False, "")
            End If

            ' Reports 100% even after a cancel or an early exit from the loop.
            ProgressReporter.Report(ExportWizard.Strings2.ExportCompleted(), 100)
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadActivityRowsContext(), ExportWizard.Strings2.ReadRowsFailed(), ex.Message)
        Finally

            ' OnEnd runs even if OnPrepare or the progress start threw, so the report is always
            ' finished.
            report.OnEnd()

            ' The reader is closed before the connection it reads from.
            If (reader IsNot Nothing) Then
                If Not reader.IsClosed Then
                    reader.Close()
                End If

                reader = Nothing
            End If

            If (Not (connection) Is Nothing) Then
                ' The connection is only closed when it is not already closed, and it is disposed
                ' in either case.
                If (Not connection.State = ConnectionState.Closed) Then connection.Close()

                connection.Dispose()
                connection = Nothing
            End If

        End Try
    End Sub
#End Region

#Region "EventsLog Export"
    ''' <summary>
    ''' Same two-phase flow as LoadActivityRows, but against a different database file with one
    ''' fixed query and no totals or labels. It always uses the paged loop, whatever the report
    ''' type.
    ''' </summary>
    Private Sub LoadAllActivityRows(ByVal report As ReportBuilder)
        Dim connection As System.Data.OleDb.OleDbConnection
        Dim reader As System.Data.OleDb.OleDbDataReader
        Dim readerCommand As System.Data.OleDb.OleDbCommand
        Dim rowCount As Long
        Dim countCommand As System.Data.OleDb.OleDbCommand
        Dim connectionBuilder As System.Text.StringBuilder
        Dim pageRowCount As Long
        Dim rowIndex As Long
        Dim isOpen As Boolean = False
        Dim password As String = ExportWizard.Strings2.DatabasePassword()
        Dim firstNumber As Double
        Dim secondNumber As Double

        Try
            connectionBuilder = New System.Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & ExportWizard.Strings2.AllActivityDatabaseFile(), password))
            connection = New System.Data.OleDb.OleDbConnection(connectionBuilder.ToString())
            connection.Open()

            rowCount = 0

            countCommand = New System.Data.OleDb.OleDbCommand
            countCommand.Connection = connection
            countCommand.CommandText = ExportWizard.Strings2.CountAllActivityRowsQuery()

            ' Only one count is taken here. It alone decides between the placeholder row and the
            ' read loop.
            rowCount = Convert.ToInt64(countCommand.ExecuteScalar())

            readerCommand = New System.Data.OleDb.OleDbCommand(ExportWizard.Strings2.SelectAllActivityQuery(), connection)
            reader = readerCommand.ExecuteReader()

            isOpen = True

        Catch ex As Exception
            ' Logged under this method's own context string, so the two exports can be told apart
            ' in the log.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadAllActivityRowsContext(), ExportWizard.Strings2.OpenDatabaseFailed(), ex.Message)
        Finally
            If (Not (countCommand) Is Nothing) Then
                countCommand.Dispose()
                countCommand = Nothing
            End If

            If (Not (readerCommand) Is Nothing) Then
                readerCommand.Dispose()
                readerCommand = Nothing
            End If
        End Try

        rowIndex = 0
        pageRowCount = rowCount

        Try
            report.TotalRowCount = rowCount
            report.OnPrepare()
            ProgressReporter.Start(True)

            If (isOpen) And (pageRowCount > 0) And (reader IsNot Nothing) Then
                ' The loop ends only when isOpen is cleared by a cancel or an error, or when the
                ' report's TotalRowCount stops being positive.
                While (report.TotalRowCount > 0) And (isOpen)
                    Try
                        report.OnBeginPage()

                        rowIndex = 0
                        pageRowCount = report.PageRowCount

                        While (rowIndex < pageRowCount) AndAlso reader.Read()

                            firstNumber = 0
                            secondNumber = 0

                            If reader(ExportWizard.Strings2.FirstNumberColumn()) IsNot DBNull.Value Then
                                Double.TryParse(CStr(reader(ExportWizard.Strings2.FirstNumberColumn())), firstNumber)
                            End If

                            If reader(ExportWizard.Strings2.SecondNumberColumn()) IsNot DBNull.Value Then
                                Double.TryParse(CStr(reader(ExportWizard.Strings2.SecondNumberColumn())), secondNumber)
                            End If

                            ' Eleven cells with no extra column, so the trailing text argument is
                            ' always "". Nulls become "", except that a null first number becomes
                            ' DefaultNumber.
                            report.AddRow(New Object() {IIf(reader(ExportWizard.Strings2.ColumnA()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnA())), IIf(reader(ExportWizard.Strings2.ColumnB()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnB())), IIf(reader(ExportWizard.Strings2.ColumnC()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnC())), IIf(reader(ExportWizard.Strings2.ColumnD()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnD())), IIf(reader(ExportWizard.Strings2.ColumnE()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnE())), IIf(reader(ExportWizard.Strings2.ColumnF()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnF())), IIf(reader(ExportWizard.Strings2.FirstNumberColumn()) Is DBNull.Value, ExportWizard.Strings2.DefaultNumber(), reader(ExportWizard.Strings2.FirstNumberColumn())), IIf(reader(ExportWizard.Strings2.SecondNumberColumn()) Is DBNull.Value, "", reader(ExportWizard.Strings2.SecondNumberColumn())), IIf(reader(ExportWizard.Strings2.ColumnG()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnG())), IIf(reader(ExportWizard.Strings2.ColumnH()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnH())), IIf(reader(ExportWizard.Strings2.ColumnI()) Is DBNull.Value, "", reader(ExportWizard.Strings2.ColumnI()))}, False, False, False, "")

                            rowIndex += 1

                            ProgressReporter.Report(report.ProcessText, CInt((rowIndex / pageRowCount) * 100))

                            If ProgressReporter.IsCancelled() Then
                                isOpen = False
                                Exit While
                            End If
                        End While
                    Catch ex As Exception
                        ' Stops any further pages and shows the error over the progress window, as
                        ' in the other export.
                        isOpen = False
                        Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadAllActivityRowsContext(), ExportWizard.Strings2.ReadRowsFailed(), ex.Message)
                        System.Windows.Forms.MessageBox.Show(CType(ProgressReporter.OwnerWindow(), System.Windows.Forms.IWin32Window), ex.Message, report.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                    Finally
                        report.OnEndPage()
                    End Try
                End While
            Else
                ' Unlike the other export, the placeholder row has a single cell holding the
                ' no-rows message.
                report.AddRow(New Object() {ExportWizard.Strings2.NoAllActivityRows()}, False, False, False, "")
            End If

            ProgressReporter.Report(ExportWizard.Strings2.AllExportCompleted(), 100)
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.LogSource(), ExportWizard.Strings2.LoadAllActivityRowsContext(), ExportWizard.Strings2.ReadRowsFailed(), ex.Message)
        Finally

            ' Ends the report and then releases the reader and the connection, in that order,
            ' whether the export finished, was cancelled or failed.
            report.OnEnd()

            If (reader IsNot Nothing) Then
                If Not reader.IsClosed Then reader.Close()
                reader = Nothing
            End If

            If (Not (connection) Is Nothing) Then
                If (Not connection.State = ConnectionState.Closed) Then connection.Close()

                connection.Dispose()
                connection = Nothing
            End If
        End Try
    End Sub
#End Region

#End Region

#End Region

End Class
End Namespace
