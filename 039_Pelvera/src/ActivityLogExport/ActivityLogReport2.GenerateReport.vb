' Builds an activity report from an OLE DB activity database and streams its rows into a
' ReportWriter. A first block runs five scalar count queries to fill the summary labels. It then
' joins a base query with optional UNION ALL parts, one per activity type, and opens a data reader
' on the result. A second block feeds the rows to the writer, either page by page when the writer
' is a PageCounter or in a single pass capped at the session count. Progress and cancel go through
' ProgressReporter, and errors are logged rather than rethrown.
Imports System.Data.OleDb
Imports System.Text
Imports ExportWizard

Namespace ActivityLogExport
Partial Public Class ActivityLogReport2
    Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' The four flags only decide which UNION ALL parts join the row query. All five scalar counts
    ''' and the labels they fill are computed whatever the flags are.
    ''' </summary>
    Private Sub GenerateReport(ByVal writer As ReportWriter, Optional ByVal includeSearches As Boolean = True, Optional ByVal includePageViews As Boolean = True, Optional ByVal includeSharePointCalls As Boolean = True, Optional ByVal includeUserLogins As Boolean = True)
        Dim connection As OleDbConnection
        Dim reader As OleDbDataReader
        Dim readerCommand As OleDbCommand
        Dim totalRows As Int64
        Dim scalarCommand As OleDbCommand
        Dim connectionText As StringBuilder
        Dim pageViews As Int64
        Dim searches As Int64
        Dim querySucceeded As Boolean = False
        Dim connectionKey As String = Strings2.GetAssemblyCopyright()
        Dim uniqueVisits As Long = 0
        Dim query As String = ""
        Dim sharePointCalls As Int64
        Dim searchQuery As String
        Dim sharePointQuery As String
        Dim loginQuery As String
        Dim pageViewQuery As String
        Try
            ' The connection string comes from ActivityLogPath followed by the relative database
            ' path from Strings2, plus connectionKey passed as the builder's second argument.
            connectionText = New StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.GetActivityDBPath(), connectionKey))
            connection = New OleDbConnection(connectionText.ToString())
            connection.Open()
            ' All scalar queries reuse one command object on the open connection, changing only
            ' CommandText between calls.
            totalRows = 0
            scalarCommand = New OleDbCommand()
            scalarCommand.Connection = connection
            scalarCommand.CommandText = Strings2.GetActiveSessionCountQuery()
            ' totalRows is the active-session count. It becomes writer.TotalRowCount and, in the
            ' single-pass branch, the maximum number of rows read. Zero here sends the export to
            ' the "no user activities found" row.
            totalRows = Convert.ToInt64(scalarCommand.ExecuteScalar())
            scalarCommand.CommandText = Strings2.GetPageViewsQuery()
            pageViews = Convert.ToInt64(scalarCommand.ExecuteScalar())
            scalarCommand.CommandText = Strings2.GetSharePointCallsQuery()
            sharePointCalls = Convert.ToInt64(scalarCommand.ExecuteScalar())
            scalarCommand.CommandText = Strings2.GetSearchesQuery()
            searches = Convert.ToInt64(scalarCommand.ExecuteScalar())
            scalarCommand.CommandText = Strings2.GetUniqueVisitsQuery()
            uniqueVisits = Convert.ToInt64(scalarCommand.ExecuteScalar())
            ' Each label shows the number followed by a Strings2 suffix, because & turns the Int64
            ' into text, so 120 pageViews displays as "120" plus the suffix.
            Me.pageViewsLabel.Text = pageViews & Strings2.GetPageViewsReport()
            Me.searchesLabel.Text = searches & Strings2.GetSearchesReport()
            Me.sharePointCallsLabel.Text = sharePointCalls & Strings2.GetSharePointCallsReport()
            Me.uniqueVisitsLabel.Text = uniqueVisits & Strings2.GetUniqueVisitsReport()
            ' An empty part string means "leave this activity type out". Each part below gets its
            ' Strings2 text only when its flag is True.
            pageViewQuery = String.Empty
            searchQuery = String.Empty
            sharePointQuery = String.Empty
            loginQuery = String.Empty
            If includePageViews Then
                pageViewQuery = Strings2.GetPageViewQuery()
            Else
                pageViewQuery = ""
            End If
            If includeSearches Then
                searchQuery = Strings2.GetSearchQuery()
            Else
                searchQuery = ""
            End If
            If includeSharePointCalls Then
                sharePointQuery = Strings2.GetSharePointCallsQuery_Partial()
            Else
                sharePointQuery = ""
            End If
            If includeUserLogins Then
                loginQuery = Strings2.GetUserLoginQuery()
            Else
                loginQuery = ""
            End If
            ' The base query is always present. Each non-empty part is appended after a union
            ' separator in a fixed order: page views, searches, SharePoint calls, logins. With
            ' only page views and logins enabled, the result is base + union + page views + union
            ' + logins.
            query = Strings2.GetCombinedQuery()
            If Not String.IsNullOrEmpty(pageViewQuery) Then
                query = query & Strings2.GetUnionAllQuery() & pageViewQuery
            End If
            If Not String.IsNullOrEmpty(searchQuery) Then
                query = query & Strings2.GetUnionAllQuery() & searchQuery
            End If
            If Not String.IsNullOrEmpty(sharePointQuery) Then
                query = query & Strings2.GetUnionAllQuery() & sharePointQuery
            End If
            If Not String.IsNullOrEmpty(loginQuery) Then
                query = query & Strings2.GetUnionAllQuery() & loginQuery
            End If
            readerCommand = New OleDbCommand(query, connection)
            reader = readerCommand.ExecuteReader()
            ' querySucceeded is set only after ExecuteReader returns, so any failure above leaves
            ' it False and the second block writes the placeholder row.
            querySucceeded = True
        Catch queryError As Exception
            ' A setup failure is logged with its message and swallowed, and execution continues
            ' into the export block.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetActivityReportErrorPrefixInLogFile(), Strings2.GetLogErrorType(), Strings2.GetExecuteReportQueryErrorInLogFile(), queryError.Message)
        Finally
            ' Both commands are released here whether or not setup succeeded. The reader and
            ' connection stay open for the export block and are closed in its Finally.
            If scalarCommand IsNot Nothing Then
                scalarCommand.Dispose()
                scalarCommand = Nothing
            End If
            If readerCommand IsNot Nothing Then
                readerCommand.Dispose()
                readerCommand = Nothing
            End If
        End Try
        ' Checking the box only ever shows the details panel; this code never hides it.
        If Me.showDetailsCheckBox.Checked Then
            Me.detailsPanel.Visible = True
        End If
        Dim processed As Int64 = 0
        Dim pageRows As Int64 = totalRows
        Dim statusCode As Int32
        Dim dateValue As Double
        Dim timeValue As Double
        Dim durationValue As Double
        Try
            ' The writer learns the total row count before OnPrepare, so it is available while the
            ' writer prepares.
            writer.TotalRowCount = totalRows
            writer.OnPrepare()
            ProgressReporter.SetBusy(True)
            ' Rows are read only if the query ran, the session count is positive and a reader
            ' exists. Otherwise a single placeholder row is written.
            If querySucceeded And pageRows > 0 And Not reader Is Nothing Then
                statusCode = 0
                If TypeOf writer Is PageCounter Then
                    ' The page loop ends only when writer.TotalRowCount reaches zero, a page error
                    ' clears querySucceeded, or a cancel is requested.
                    While writer.TotalRowCount > 0 And querySucceeded
                        Try
                            writer.OnBeginPage()
                            processed = 0
                            ' In paged mode the per-page row limit and the progress denominator
                            ' come from the writer, not from the session count.
                            pageRows = writer.PageRowCount
                            While processed < pageRows AndAlso reader.Read()
                                ' The parsed values are reset for each row so a previous row's
                                ' value never carries over. durationValue stays 0 when the column
                                ' is null or unparsable, because TryParse writes 0 on failure.
                                dateValue = 0
                                timeValue = 0
                                durationValue = 0
                                If reader(Strings2.GetDateColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetDateColumnName()), dateValue)
                                If reader(Strings2.GetTimeColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetTimeColumnName()), timeValue)
                                If reader(Strings2.GetDurationColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetDurationColumnName()), durationValue)
                                ' Null text columns become empty strings and a null date becomes
                                ' Strings2's default empty time. Duration is formatted with
                                ' Strings2's number format, so a null duration is written as 0 in
                                ' that format. The last flag is always False in paged mode.
                                writer.AddRow(New Object() {
                                    IIf(reader(Strings2.GetUri_stemColumnName()) Is DBNull.Value, "", reader(Strings2.GetUri_stemColumnName())),
                                    IIf(reader(Strings2.GetUsernameColumnName()) Is DBNull.Value, "", reader(Strings2.GetUsernameColumnName())),
                                    IIf(reader(Strings2.GetUserdomainColumnName()) Is DBNull.Value, "", reader(Strings2.GetUserdomainColumnName())),
                                    IIf(reader(Strings2.GetTitle_controlColumnName()) Is DBNull.Value, "", reader(Strings2.GetTitle_controlColumnName())),
                                    IIf(reader(Strings2.GetWnoColumnName()) Is DBNull.Value, "", reader(Strings2.GetWnoColumnName())),
                                    IIf(reader(Strings2.GetWstaColumnName()) Is DBNull.Value, "", reader(Strings2.GetWstaColumnName())),
                                    IIf(reader(Strings2.GetDateColumnName()) Is DBNull.Value, Strings2.GetDefaultEmptyTime(), reader(Strings2.GetDateColumnName())),
                                    IIf(reader(Strings2.GetTimeColumnName()) Is DBNull.Value, "", reader(Strings2.GetTimeColumnName())),
                                    durationValue.ToString(Strings2.GetFormatNumber2()),
                                    IIf(reader(Strings2.GetGeolocation_cityColumnName()) Is DBNull.Value, "", reader(Strings2.GetGeolocation_cityColumnName())),
                                    IIf(reader(Strings2.GetGeolocation_countryColumnName()) Is DBNull.Value, "", reader(Strings2.GetGeolocation_countryColumnName())),
                                    IIf(reader(Strings2.GetClient_ipColumnName()) Is DBNull.Value, "", reader(Strings2.GetClient_ipColumnName()))}, False, False, False)
                                processed = processed + 1
                                ' Progress is the percentage of the current page, so row 37 of a
                                ' 250-row page gives 37 / 250 * 100 = 14.8, which CInt rounds to
                                ' 15.
                                ProgressReporter.UpdateProgress(writer.ProcessText, CInt(processed / pageRows * 100))
                                ' This exit leaves only the row loop. The check after OnEndPage
                                ' also leaves the page loop.
                                If ProgressReporter.IsCancelRequested() Then Exit While
                            End While
                        Catch pageError As Exception
                            ' A page error stops further pages. It is logged and shown in an error
                            ' box owned by the progress window, titled with the writer's process
                            ' text.
                            querySucceeded = False
                            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetActivityReportErrorPrefixInLogFile(), Strings2.GetLogErrorType(), Strings2.GetFetchActivityDataErrorInLogFile(), pageError.Message)
                            MessageBox.Show(ProgressReporter.GetOwnerWindow(), pageError.Message, writer.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' OnEndPage runs even when a row fails, so each OnBeginPage is matched
                            ' by an OnEndPage.
                            writer.OnEndPage()
                        End Try
                        If ProgressReporter.IsCancelRequested() Then Exit While
                    End While
                Else
                    ' Single pass: pageRows still equals totalRows here, so at most that many rows
                    ' are read even if the reader holds more.
                    While processed < pageRows AndAlso reader.Read()
                        dateValue = 0
                        timeValue = 0
                        durationValue = 0
                        If reader(Strings2.GetDateColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetDateColumnName()), dateValue)
                        If reader(Strings2.GetTimeColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetTimeColumnName()), timeValue)
                        If reader(Strings2.GetDurationColumnName()) IsNot DBNull.Value Then Double.TryParse(reader(Strings2.GetDurationColumnName()), durationValue)
                        ' statusCode is reset per row. A null status leaves it 0, and an
                        ' unparsable one also sets it to 0, because TryParse writes 0
                        ' when it fails.
                        statusCode = 0
                        If reader(Strings2.GetStatusCodeColumnName()) IsNot DBNull.Value Then Int32.TryParse(reader(Strings2.GetStatusCodeColumnName()), statusCode)
                        ' Rows here carry 13 values, with the title-control column ahead of the
                        ' same 12 the paged branch writes. The last flag is True only for rows
                        ' whose status code parses to -5.
                        writer.AddRow(New Object() {IIf(reader(Strings2.GetTitle_controlColumnName()) Is DBNull.Value, "", reader(Strings2.GetTitle_controlColumnName())),
                               IIf(reader(Strings2.GetUri_stemColumnName()) Is DBNull.Value, "", reader(Strings2.GetUri_stemColumnName())),
                               IIf(reader(Strings2.GetUsernameColumnName()) Is DBNull.Value, "", reader(Strings2.GetUsernameColumnName())),
                               IIf(reader(Strings2.GetUserdomainColumnName()) Is DBNull.Value, "", reader(Strings2.GetUserdomainColumnName())),
                               IIf(reader(Strings2.GetTitle_controlColumnName()) Is DBNull.Value, "", reader(Strings2.GetTitle_controlColumnName())),
                               IIf(reader(Strings2.GetWnoColumnName()) Is DBNull.Value, "", reader(Strings2.GetWnoColumnName())),
                               IIf(reader(Strings2.GetWstaColumnName()) Is DBNull.Value, "", reader(Strings2.GetWstaColumnName())),
                               IIf(reader(Strings2.GetDateColumnName()) Is DBNull.Value, Strings2.GetDefaultEmptyTime(), reader(Strings2.GetDateColumnName())),
                               IIf(reader(Strings2.GetTimeColumnName()) Is DBNull.Value, "", reader(Strings2.GetTimeColumnName())),
                               durationValue.ToString(Strings2.GetFormatNumber2()),
                               IIf(reader(Strings2.GetGeolocation_cityColumnName()) Is DBNull.Value, "", reader(Strings2.GetGeolocation_cityColumnName())),
                               IIf(reader(Strings2.GetGeolocation_countryColumnName()) Is DBNull.Value, "", reader(Strings2.GetGeolocation_countryColumnName())),
                               IIf(reader(Strings2.GetClient_ipColumnName()) Is DBNull.Value, "", reader(Strings2.GetClient_ipColumnName()))}, False, False, statusCode = -5)
                        processed = processed + 1
                        ProgressReporter.UpdateProgress(writer.ProcessText, CInt(processed / pageRows * 100))
                        If ProgressReporter.IsCancelRequested() Then Exit While
                    End While
                End If
            Else
                ' The placeholder row has two cells: an empty first cell and the "no user
                ' activities found" text.
                writer.AddRow(New Object() {"", Strings2.GetNoUserActivitiesFound()}, False, False, False)
            End If
            ' Progress is forced to 100 at the end, also after a cancel or the placeholder path.
            ProgressReporter.UpdateProgress(writer.ProcessText, 100)
        Catch exportError As Exception
            ' Export failures are logged together with the method name from Strings2 and are not
            ' rethrown.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.GetActivityReportErrorPrefixInLogFile(), Strings2.GetLogErrorType(), Strings2.GetExportActivitiesToExcelErrorInLogFile(), Strings2.GetGenerateReportMethodName(), exportError.Message)
        Finally
            ' OnEnd sits in Finally, so it runs even when an exception reached the Catch above.
            writer.OnEnd()
            ' FlushMemory is called with IntPtr.Zero after the writer has finished.
            AppHost.GridHelper.FlushMemory(IntPtr.Zero)
            ' The reader is closed before its connection, and only if it exists and is still open.
            If reader IsNot Nothing AndAlso Not reader.IsClosed Then reader.Close()
            If reader IsNot Nothing Then reader = Nothing
            If connection IsNot Nothing Then
                ' The connection is closed only if it is not already closed, then disposed in
                ' every case where it exists.
                If Not connection.State = ConnectionState.Closed Then connection.Close()
                connection.Dispose()
                connection = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
