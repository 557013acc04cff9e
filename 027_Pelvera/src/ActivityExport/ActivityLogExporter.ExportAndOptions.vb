' Reads activity records from an OLE DB data source built from ActivityLogPath and writes them
' into sheets of a target file through OpenXmlManager.Write, and handles the option and grid-view
' events of the exporter form. Both export methods follow the same path: count the rows with a
' scalar query, open a reader on the matching results query, and build a DataTable whose first row
' repeats the column captions. They then fill that table in pages of at most 65535 data rows and
' write each page when the next one starts. TaskType selects the column layout, and for any type
' other than the active one an application-name column comes first. The shared m_IsCancelled flag
' stops row reading, ProgressForm receives progress, and errors are caught and logged, with the
' export methods also showing them in a message box. The two name builders rebuild the sheet names
' the two exporters use and return an empty string when SheetExists finds no matching sheet.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Text
Imports Pelvera.Windows.Application.Data
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard
Imports WizardFramework

Namespace ActivityExport
Partial Public Class ActivityLogExporter
    Inherits AppEnvironmentHost.FormBase

#Region "Methods"

    ''' <summary>
    ''' Exports the activity details in the activity log file to the specified excel file.
    ''' </summary>
    ''' <param name="targetFileName">The Name of excel file to which the activity details is to be exported.</param> 
    ''' <remarks></remarks>
    Private Sub ExportActivityLogChunked(ByVal targetFileName As String)
        ' Create an instance of 'Connection' and 'DataReader' object.
        Dim connection As OleDbConnection
        ' Reference-type locals start as Nothing in Visual Basic, so the Finally block at the end
        ' can test each one to learn how far setup got before an exception.
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim countCommand As OleDbCommand
        Dim sheetName As String
        ' One table is reused for every page; each page write clears it back to the caption row.
        Dim targetDataTable As New DataTable


        Dim connectionStringBuilder As StringBuilder
        Try
            ' Update the updater UI.
            ProgressForm.OnProcessStatusUpdate(UiText.SITE_WISE_ACTIVITIES, 0)
            ' Form the connection object to create connection to log file.

            connectionStringBuilder = New StringBuilder(UiText.CONNECTION_STRING)
            ' No separator is inserted between ActivityLogPath and the log name, so any separator
            ' the path needs must already be part of one of them.
            connectionStringBuilder.Append(ActivityLogPath & UiText.ACTIVITY_LOG_NAME)
            connectionStringBuilder.Append(UiText.ACTIVITY_LOG_FILE_EXTENSION)

            ' Create an instance of the connection.
            connection = New OleDbConnection(connectionStringBuilder.ToString())
            connection.Open()

            Dim totalItems As Long = 0
            countCommand = New OleDbCommand

            With countCommand
                .Connection = connection
                .CommandText = UiText.QUERY_ACTIVITY_RESULTS_COUNT
                ' This count alone decides how many pages are made and how many rows are read; the
                ' reader below stops at the counted total even if the results query would return
                ' more.
                totalItems = Convert.ToInt64(.ExecuteScalar)
            End With

            command = New OleDbCommand(UiText.QUERY_ACTIVITY_RESULTS, connection)

            ' Take the data reader.
            reader = command.ExecuteReader()
            Dim currentPageNumber As Integer = 0
            ' pageSize is reassigned inside the loop before any use. CInt throws OverflowException
            ' if the count exceeds Integer.MaxValue, and the outermost Catch reports that as a
            ' log-open failure.
            Dim pageSize As Integer = CInt(totalItems)

            Try
                ' Columns added by name only are String-typed, so each reader value assigned later
                ' is stored as text and DBNull values stay DBNull. The active layout has seven
                ' columns, and the other layout has eight with the application name first.
                If TaskType = UiText.ACTIVE_TASK_TYPE Then
                    targetDataTable.Columns.Add(UiText.COLUMN_KEY)
                    targetDataTable.Columns.Add(UiText.COLUMN_NAME)
                    targetDataTable.Columns.Add(UiText.COLUMN_USERNAME)
                    targetDataTable.Columns.Add(UiText.COLUMN_TIME_STAMP)
                    targetDataTable.Columns.Add(UiText.COLUMN_DETAILS)
                    targetDataTable.Columns.Add(UiText.COLUMN_DOMAIN)
                    targetDataTable.Columns.Add(UiText.COLUMN_URL)
                    ' The caption row is an ordinary data row holding the column titles, so it is
                    ' row 0 of every page; the domain cell takes COLUMN_DOMAIN_CAPTION instead of
                    ' the column's own name.
                    Dim targetRow As DataRow = targetDataTable.NewRow()
                    targetRow(UiText.COLUMN_KEY) = UiText.COLUMN_KEY
                    targetRow(UiText.COLUMN_NAME) = UiText.COLUMN_NAME
                    targetRow(UiText.COLUMN_USERNAME) = UiText.COLUMN_USERNAME
                    targetRow(UiText.COLUMN_TIME_STAMP) = UiText.COLUMN_TIME_STAMP
                    targetRow(UiText.COLUMN_DETAILS) = UiText.COLUMN_DETAILS
                    targetRow(UiText.COLUMN_DOMAIN) = UiText.COLUMN_DOMAIN_CAPTION
                    targetRow(UiText.COLUMN_URL) = UiText.COLUMN_URL
                    targetDataTable.Rows.Add(targetRow)
                Else
                    targetDataTable.Columns.Add(UiText.COLUMN_APPLICATION_NAME)
                    targetDataTable.Columns.Add(UiText.COLUMN_KEY)
                    targetDataTable.Columns.Add(UiText.COLUMN_NAME)
                    targetDataTable.Columns.Add(UiText.COLUMN_USERNAME)
                    targetDataTable.Columns.Add(UiText.COLUMN_TIME_STAMP)
                    targetDataTable.Columns.Add(UiText.COLUMN_DETAILS)
                    targetDataTable.Columns.Add(UiText.COLUMN_DOMAIN)
                    targetDataTable.Columns.Add(UiText.COLUMN_URL)
                    Dim targetRow As DataRow = targetDataTable.NewRow()
                    targetRow(UiText.COLUMN_APPLICATION_NAME) = UiText.COLUMN_APPLICATION_NAME
                    targetRow(UiText.COLUMN_KEY) = UiText.COLUMN_KEY
                    targetRow(UiText.COLUMN_NAME) = UiText.COLUMN_NAME
                    targetRow(UiText.COLUMN_USERNAME) = UiText.COLUMN_USERNAME
                    targetRow(UiText.COLUMN_TIME_STAMP) = UiText.COLUMN_TIME_STAMP
                    targetRow(UiText.COLUMN_DETAILS) = UiText.COLUMN_DETAILS
                    targetRow(UiText.COLUMN_DOMAIN) = UiText.COLUMN_DOMAIN_CAPTION
                    targetRow(UiText.COLUMN_URL) = UiText.COLUMN_URL
                    targetDataTable.Rows.Add(targetRow)
                End If

                ' For 100000 rows, the first pass takes 65535 rows as page 1. The second pass
                ' finds 34465 left, sets page 2, writes page 1 under the suffix-1 name, then fills
                ' page 2, which the write after the loop stores. For 1000 rows the page number
                ' stays 0 and the sheet name has no suffix. Exactly 65535 rows give a single sheet
                ' with suffix 1. With a count of 0 the loop body never runs.
                While totalItems > 0

                    ' From the second pass on, the page read by the previous pass is written under
                    ' the name set in that pass, before the sheet name changes further down, and
                    ' the table is cleared back to the caption row.
                    If totalItems >= 65535 Then
                        pageSize = 65535
                        totalItems = totalItems - 65535

                        ' A full page always advances the number, so the first full page is
                        ' numbered 1.
                        currentPageNumber = currentPageNumber + 1
                    Else
                        pageSize = CInt(totalItems)
                        totalItems = 0
                        ' A short last page is numbered only when earlier full pages have already
                        ' numbered the sheets; a lone short page stays at 0.
                        If currentPageNumber > 0 Then currentPageNumber = currentPageNumber + 1
                    End If
                    If currentPageNumber > 1 Then
                        ' ItemArray copies the caption values before Rows.Clear removes the rows,
                        ' so they can be re-added as the new row 0 of the next page.
                        Dim captions As Object() = targetDataTable.Rows(0).ItemArray
                        OpenXmlManager.Write(targetFileName, sheetName, targetDataTable)
                        targetDataTable.Rows.Clear()
                        targetDataTable.Rows.Add(captions)
                    End If

                    ' IIf returns Object and & turns the page number into text, so page 0 gives
                    ' the bare ACTIVITY_SHEET_NAME and page 2 gives that name followed by 2.
                    sheetName = UiText.ACTIVITY_SHEET_NAME & IIf(currentPageNumber = 0, "", currentPageNumber)

                    Dim iterationCount As Long = 0
                    Dim maxIterationCount As Long = pageSize
                    Dim percentage As Integer
                    Dim siteWiseDescription As String

                    Try
                        ProgressForm.CanCancel = True
                        If (maxIterationCount > 0 And reader IsNot Nothing) Then
                            If TaskType = UiText.ACTIVE_TASK_TYPE Then

                                'Identifies the column is null or not.
                                While iterationCount < maxIterationCount AndAlso reader.Read

                                    ' The flag is tested after Read has advanced, so the row read
                                    ' on the cancelling pass is consumed but not added. Cancelling
                                    ' ends only this page's reading; the outer loop still runs its
                                    ' remaining passes and writes.
                                    If m_IsCancelled Then
                                        Exit While
                                    End If

                                    Dim siteWiseRow As DataRow = targetDataTable.NewRow
                                    ' Only the name column is screened for DBNull and replaced
                                    ' with an empty string; the other columns are copied as the
                                    ' reader returns them.
                                    siteWiseDescription = UiText.EMPTY_STRING
                                    'Assign all details of active type to datarow.
                                    If reader.Item(UiText.COLUMN_NAME) IsNot DBNull.Value Then
                                        siteWiseDescription = CType(reader.Item(UiText.COLUMN_NAME), String)
                                    End If
                                    siteWiseRow(UiText.COLUMN_KEY) = reader.Item(UiText.COLUMN_KEY)
                                    siteWiseRow(UiText.COLUMN_NAME) = siteWiseDescription
                                    siteWiseRow(UiText.COLUMN_USERNAME) = reader.Item(UiText.COLUMN_USERNAME)
                                    siteWiseRow(UiText.COLUMN_DETAILS) = reader.Item(UiText.COLUMN_DETAILS)
                                    siteWiseRow(UiText.COLUMN_TIME_STAMP) = reader.Item(UiText.COLUMN_TIME_STAMP)
                                    siteWiseRow(UiText.COLUMN_URL) = reader.Item(UiText.COLUMN_URL)
                                    siteWiseRow(UiText.COLUMN_DOMAIN) = reader.Item(UiText.COLUMN_DOMAIN)

                                    ' Add the data row to the datatable.
                                    targetDataTable.Rows.Add(siteWiseRow)
                                    iterationCount = iterationCount + 1
                                    ' The division yields a Double that is rounded into the
                                    ' Integer. On a 1000-row page, row 50 gives 5 and row 51 gives
                                    ' 5.1, rounded to 5, so both report. On a 65535-row page the
                                    ' first rows round to 0, which also passes the Mod 5 test, so
                                    ' the form is updated on many consecutive rows.
                                    percentage = iterationCount / maxIterationCount * 100
                                    If (percentage Mod 5 = 0) Then
                                        ' Update the updater UI.
                                        ProgressForm.OnProcessStatusUpdate(UiText.SITE_WISE_ACTIVITIES, percentage)
                                    End If

                                End While

                            Else

                                ' Here the cancel test follows reader.Read() in the condition, so,
                                ' as in the active branch, one row is consumed before the loop
                                ' stops.
                                While iterationCount < maxIterationCount AndAlso reader.Read() AndAlso Not m_IsCancelled

                                    Dim siteWiseRow As DataRow = targetDataTable.NewRow()

                                    siteWiseDescription = UiText.EMPTY_STRING
                                    If (reader.Item(UiText.COLUMN_NAME)) IsNot DBNull.Value Then
                                        ' Without CType, this assignment relies on implicit
                                        ' conversion of the reader's Object value to String.
                                        siteWiseDescription = reader.Item(UiText.COLUMN_NAME)
                                    End If
                                    'Assign all details of inactive type to datarow.
                                    siteWiseRow(UiText.COLUMN_APPLICATION_NAME) = reader.Item(UiText.COLUMN_APPLICATION_NAME)
                                    siteWiseRow(UiText.COLUMN_KEY) = reader.Item(UiText.COLUMN_KEY)
                                    siteWiseRow(UiText.COLUMN_NAME) = siteWiseDescription
                                    siteWiseRow(UiText.COLUMN_USERNAME) = reader.Item(UiText.COLUMN_USERNAME)
                                    siteWiseRow(UiText.COLUMN_DETAILS) = reader.Item(UiText.COLUMN_DETAILS)
                                    siteWiseRow(UiText.COLUMN_TIME_STAMP) = reader.Item(UiText.COLUMN_TIME_STAMP)
                                    siteWiseRow(UiText.COLUMN_URL) = reader.Item(UiText.COLUMN_URL)
                                    siteWiseRow(UiText.COLUMN_DOMAIN) = reader.Item(UiText.COLUMN_DOMAIN)
                                    ' Add the data row to the datatable.
                                    targetDataTable.Rows.Add(siteWiseRow)
                                    iterationCount = iterationCount + 1
                                    percentage = (iterationCount / maxIterationCount * 100)
                                    If percentage Mod 5 = 0 Then
                                        ' Update the updater UI.
                                        ProgressForm.OnProcessStatusUpdate(UiText.SITE_WISE_ACTIVITIES, CType((iterationCount / maxIterationCount * 100), Integer))
                                    End If

                                End While

                            End If

                            ' These status calls run once per page after its rows are read, so a
                            ' multi-page export reports 100 percent several times.
                            ProgressForm.OnProcessStatusUpdate(UiText.PROCESS_WRITING_TO_REPORT, 100)
                            ProgressForm.MarqueeStyle = True
                        End If
                        ProgressForm.MarqueeStyle = False
                        ProgressForm.OnProcessStatusUpdate(UiText.VIRTUAL_SERVER_ACTIVITIES, 100)
                    Catch ex As Exception
                        ' A failure while reading one page is reported here and the outer loop
                        ' goes on with the next pass, so later pages can still be written after a
                        ' read error.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_SITE_ACTIVITIES, UiText.ON_READ_DETAILS, ex.Message)
                        MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.READ_SITE_ACTIVITY_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End While

                ' This write has no condition, so the last page is stored even when it holds only
                ' the caption row; on a multi-page export it is the only write of the final page.
                OpenXmlManager.Write(targetFileName, sheetName, targetDataTable)
            Catch ex As Exception
                ' This Catch covers table setup, page writes and the final write; once it fires,
                ' no further pages are processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_SITE_ACTIVITIES, UiText.ON_IMPORT_DETAILS, ex.Message)
                MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.IMPORT_ACTIVITY_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If targetDataTable IsNot Nothing Then
                    targetDataTable.Dispose()
                    targetDataTable = Nothing
                End If
            End Try
        Catch ex As Exception

            ' Reached when building the connection string, opening the connection or running
            ' either query fails, because those steps sit outside the inner Try.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_SITE_ACTIVITIES, UiText.ON_OPEN_LOG, ex.Message)
            MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.OPEN_SITE_LOG_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            connectionStringBuilder = Nothing
            ' Each object is released only if it was assigned, so a failure at connection.Open
            ' still reaches this cleanup without touching unassigned objects.
            If countCommand IsNot Nothing Then
                countCommand.Dispose()
                countCommand = Nothing
            End If

            If command IsNot Nothing Then
                command.Dispose()
                command = Nothing
            End If

            If reader IsNot Nothing Then
                If reader.IsClosed = False Then
                    reader.Close()
                End If

                reader = Nothing
            End If

            ' Close is skipped for a connection that never opened or is already closed, and
            ' Dispose runs in both cases.
            If (connection IsNot Nothing) Then
                If connection.State <> ConnectionState.Closed Then
                    connection.Close()
                End If

                connection.Dispose()
                connection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Exports the web results query from the same log source, paged exactly like
    ''' ExportActivityLogChunked, with LOG_SHEET_NAME as the sheet base name. It uses five columns
    ''' for the active task type and six otherwise. Column setup sits outside the inner Try, so a
    ''' failure there is reported as a log-open failure, and the final page is written only when it
    ''' holds data rows.
    ''' </summary>
    Private Sub ExportActivityLog(ByVal targetFileName As String)
        Dim targetDataTable As New DataTable

        Dim connection As OleDbConnection
        Dim connectionStringBuilder As StringBuilder
        Dim reader As OleDbDataReader
        Dim command As OleDbCommand
        Dim totalItems As Long
        Dim countCommand As OleDbCommand
        Dim pageSize As Integer
        Dim sheetName As String
        Try
            ProgressForm.OnProcessStatusUpdate(UiText.VIRTUAL_SERVER_ACTIVITIES, 0)

            ' Form the connection string to create connection to log file.
            connectionStringBuilder = New StringBuilder(UiText.CONNECTION_STRING)
            connectionStringBuilder.Append(ActivityLogPath & UiText.ACTIVITY_LOG_NAME)
            connectionStringBuilder.Append(UiText.ACTIVITY_LOG_FILE_EXTENSION)

            connection = New OleDbConnection(connectionStringBuilder.ToString())
            connection.Open()

            totalItems = 0
            countCommand = New OleDbCommand

            With countCommand
                .Connection = connection
                .CommandText = UiText.QUERY_WEB_RESULTS_COUNT
                ' As in the chunked export, this count alone fixes how many rows are read and how
                ' they split into pages.
                totalItems = Convert.ToInt64(.ExecuteScalar)
            End With

            command = New OleDbCommand(UiText.QUERY_WEB_RESULTS, connection)
            ' Take the data reader.
            reader = command.ExecuteReader()

            Dim currentPageNumber As Integer = 0
            pageSize = CInt(totalItems)

            ' The caption row again becomes row 0. These layouts have no username or domain
            ' columns, so the reader's values for those are never copied.
            If TaskType = UiText.ACTIVE_TASK_TYPE Then
                targetDataTable.Columns.Add(UiText.COLUMN_KEY)
                targetDataTable.Columns.Add(UiText.COLUMN_NAME)
                targetDataTable.Columns.Add(UiText.COLUMN_DETAILS)
                targetDataTable.Columns.Add(UiText.COLUMN_TIME_STAMP)
                targetDataTable.Columns.Add(UiText.COLUMN_URL)
                Dim targetRow As DataRow = targetDataTable.NewRow()
                targetRow(UiText.COLUMN_KEY) = UiText.COLUMN_KEY
                targetRow(UiText.COLUMN_NAME) = UiText.COLUMN_NAME
                targetRow(UiText.COLUMN_DETAILS) = UiText.COLUMN_DETAILS
                targetRow(UiText.COLUMN_TIME_STAMP) = UiText.COLUMN_TIME_STAMP
                targetRow(UiText.COLUMN_URL) = UiText.COLUMN_URL
                targetDataTable.Rows.Add(targetRow)
            Else
                targetDataTable.Columns.Add(UiText.COLUMN_APPLICATION_NAME)
                targetDataTable.Columns.Add(UiText.COLUMN_KEY)
                targetDataTable.Columns.Add(UiText.COLUMN_NAME)
                targetDataTable.Columns.Add(UiText.COLUMN_DETAILS)
                targetDataTable.Columns.Add(UiText.COLUMN_TIME_STAMP)
                targetDataTable.Columns.Add(UiText.COLUMN_URL)
                Dim targetRow As DataRow = targetDataTable.NewRow()
                targetRow(UiText.COLUMN_APPLICATION_NAME) = UiText.COLUMN_APPLICATION_NAME
                targetRow(UiText.COLUMN_KEY) = UiText.COLUMN_KEY
                targetRow(UiText.COLUMN_NAME) = UiText.COLUMN_NAME
                targetRow(UiText.COLUMN_DETAILS) = UiText.COLUMN_DETAILS
                targetRow(UiText.COLUMN_TIME_STAMP) = UiText.COLUMN_TIME_STAMP
                targetRow(UiText.COLUMN_URL) = UiText.COLUMN_URL
                targetDataTable.Rows.Add(targetRow)
            End If

            Try
                ' Page numbers and sheet-name suffixes follow the same rules as in
                ' ExportActivityLogChunked. A single short page stays unnumbered, and 131070 rows
                ' give pages 1 and 2, the first written inside the loop and the second after it.
                While totalItems > 0

                    ' From the second pass on, the previous page is written first and the table
                    ' is cleared back to the caption row.
                    If totalItems >= 65535 Then
                        pageSize = 65535
                        totalItems = totalItems - 65535

                        currentPageNumber = currentPageNumber + 1
                    Else
                        pageSize = CInt(totalItems)
                        totalItems = 0
                        If currentPageNumber > 0 Then currentPageNumber = currentPageNumber + 1
                    End If
                    ' sheetName still holds the previous pass's name here, because it is
                    ' reassigned only after this write.
                    If currentPageNumber > 1 Then
                        Dim captions As Object() = targetDataTable.Rows(0).ItemArray
                        OpenXmlManager.Write(targetFileName, sheetName, targetDataTable)
                        targetDataTable.Rows.Clear()
                        targetDataTable.Rows.Add(captions)
                    End If

                    sheetName = UiText.LOG_SHEET_NAME & IIf(currentPageNumber = 0, "", currentPageNumber)

                    Dim iterationCount As Long = 0
                    Dim maxIterationCount As Long = pageSize

                    Try
                        ProgressForm.CanCancel = True
                        If (maxIterationCount > 0 And reader IsNot Nothing) Then
                            Dim percentage As Integer
                            If TaskType = UiText.ACTIVE_TASK_TYPE Then
                                Dim activityName As String = UiText.EMPTY_STRING
                                While iterationCount < maxIterationCount AndAlso reader.Read AndAlso Not m_IsCancelled
                                    Dim virtualServerRow As DataRow = targetDataTable.NewRow

                                    ' Only the name column has DBNull replaced; the other values,
                                    ' DBNull included, go into the String columns as the reader
                                    ' returns them.
                                    activityName = UiText.EMPTY_STRING
                                    'Assign all details of active status to datarow.
                                    If reader.Item(UiText.COLUMN_NAME) IsNot DBNull.Value Then
                                        activityName = CType(reader.Item(UiText.COLUMN_NAME), String)
                                    End If
                                    virtualServerRow(UiText.COLUMN_KEY) = reader.Item(UiText.COLUMN_KEY)
                                    virtualServerRow(UiText.COLUMN_NAME) = activityName
                                    virtualServerRow(UiText.COLUMN_DETAILS) = reader.Item(UiText.COLUMN_DETAILS)
                                    virtualServerRow(UiText.COLUMN_TIME_STAMP) = reader.Item(UiText.COLUMN_TIME_STAMP)
                                    virtualServerRow(UiText.COLUMN_URL) = reader.Item(UiText.COLUMN_URL)
                                    ' Add the data row to the datatable.
                                    targetDataTable.Rows.Add(virtualServerRow)
                                    iterationCount = iterationCount + 1
                                    ' Rounding works as in the other export: every row whose
                                    ' rounded percentage is a multiple of 5, including 0, sends an
                                    ' update.
                                    percentage = iterationCount / maxIterationCount * 100

                                    If (percentage Mod 5 = 0) Then
                                        ' Update the updater UI.
                                        ProgressForm.OnProcessStatusUpdate(UiText.VIRTUAL_SERVER_ACTIVITIES, percentage)
                                    End If

                                End While

                            Else
                                Dim activityName As String = UiText.EMPTY_STRING
                                ' This branch reports progress under INACTIVE_PROCESS_IMPORTING,
                                ' while the active branch uses VIRTUAL_SERVER_ACTIVITIES.
                                While iterationCount < maxIterationCount AndAlso reader.Read AndAlso Not m_IsCancelled

                                    Dim virtualServerRow As DataRow = targetDataTable.NewRow()
                                    activityName = UiText.EMPTY_STRING
                                    If (reader.Item(UiText.COLUMN_NAME)) IsNot DBNull.Value Then
                                        activityName = reader.Item(UiText.COLUMN_NAME)
                                    End If
                                    'Assign all details of inactive status to datarow.
                                    virtualServerRow(UiText.COLUMN_APPLICATION_NAME) = reader.Item(UiText.COLUMN_APPLICATION_NAME)
                                    virtualServerRow(UiText.COLUMN_KEY) = reader.Item(UiText.COLUMN_KEY)
                                    virtualServerRow(UiText.COLUMN_NAME) = activityName
                                    virtualServerRow(UiText.COLUMN_DETAILS) = reader.Item(UiText.COLUMN_DETAILS)
                                    virtualServerRow(UiText.COLUMN_TIME_STAMP) = reader.Item(UiText.COLUMN_TIME_STAMP)
                                    virtualServerRow(UiText.COLUMN_URL) = reader.Item(UiText.COLUMN_URL)
                                    ' Add the data row to the datatable.
                                    targetDataTable.Rows.Add(virtualServerRow)
                                    iterationCount = iterationCount + 1
                                    percentage = (iterationCount / maxIterationCount * 100)
                                    If percentage Mod 5 = 0 Then
                                        ' Update the updater UI.
                                        ProgressForm.OnProcessStatusUpdate(UiText.INACTIVE_PROCESS_IMPORTING, CType((iterationCount / maxIterationCount * 100), Integer))
                                    End If

                                End While

                            End If

                            ProgressForm.OnProcessStatusUpdate(UiText.PROCESS_WRITING_TO_REPORT, 100)
                            ProgressForm.MarqueeStyle = True
                        End If
                        ProgressForm.MarqueeStyle = False
                        ProgressForm.OnProcessStatusUpdate(UiText.INACTIVE_PROCESS_IMPORTING, 100)
                    Catch ex As Exception
                        ' Read errors are caught per page here too, so after the message the loop
                        ' continues with the next pass.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_APPLICATION_ACTIVITIES, UiText.ON_READ_DETAILS, ex.Message)
                        MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.READ_APPLICATION_ACTIVITY_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End While

                ' A count above 1 means at least one data row besides the captions, so a log with
                ' no rows writes nothing at all.
                If targetDataTable.Rows.Count > 1 Then
                    OpenXmlManager.Write(targetFileName, sheetName, targetDataTable)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_APPLICATION_ACTIVITIES, UiText.ON_IMPORT_DETAILS, ex.Message)
                MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.IMPORT_ACTIVITY_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                If targetDataTable IsNot Nothing Then
                    targetDataTable.Dispose()
                    targetDataTable = Nothing
                End If
            End Try
        Catch ex As Exception
            ' Reached for failures in the connection, either query or the column setup, which here
            ' sits outside the inner Try.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.IMPORT_APPLICATION_ACTIVITIES, UiText.ON_OPEN_LOG, ex.Message)
            MessageBox.Show(ProgressForm.UpdaterUI, ex.Message, UiText.OPEN_APPLICATION_LOG_FAILED, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            connectionStringBuilder = Nothing
            If countCommand IsNot Nothing Then
                countCommand.Dispose()
                countCommand = Nothing
            End If

            If command IsNot Nothing Then
                command.Dispose()
                command = Nothing
            End If

            ' The reader is released only if ExecuteReader returned one, and the connection after
            ' it.
            If reader IsNot Nothing Then
                If reader.IsClosed = False Then
                    reader.Close()
                End If

                reader = Nothing
            End If

            If connection IsNot Nothing Then
                If connection.State <> ConnectionState.Closed Then
                    connection.Close()
                End If

                connection.Dispose()
                connection = Nothing
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Handles a change of the site view selection for task types other than the active one. Index
    ''' 1 shows the secondary name column instead of the primary one and sorts by application name,
    ''' and any other index restores the primary column and sorts by it. Nothing happens while the
    ''' grid has no columns, and errors are only logged, not shown.
    ''' </summary>
    Private Sub UpdateGridColumns(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The double cast needs siteGridHost to be a GridContainer whose ContentView is a
            ' DataGridView; any other type throws InvalidCastException, which the Catch logs.
            Dim grid As DataGridView = CType(CType(siteGridHost, GridContainer).ContentView, DataGridView)
            If TaskType <> UiText.ACTIVE_TASK_TYPE Then
                Dim isGrouped As Boolean = siteViewComboBox.SelectedIndex = 1
                If grid.Columns.Count > 0 Then
                    If isGrouped Then
                        grid.Columns(UiText.COLUMN_PRIMARY_NAME).Visible = False
                        grid.Columns(UiText.COLUMN_SECONDARY_NAME).Visible = True
                        grid.Sort(grid.Columns(UiText.COLUMN_APPLICATION_NAME), ListSortDirection.Ascending)
                    Else
                        grid.Columns(UiText.COLUMN_PRIMARY_NAME).Visible = True
                        grid.Columns(UiText.COLUMN_SECONDARY_NAME).Visible = False
                        grid.Sort(grid.Columns(UiText.COLUMN_PRIMARY_NAME), ListSortDirection.Ascending)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.GRID_CATEGORY, UiText.ON_SITE_VIEW_CHANGED, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same column switch and sort to the web grid for the web view selection. The
    ''' column-count check is nested differently from UpdateGridColumns, but each index leads to the
    ''' same result.
    ''' </summary>
    Private Sub UpdateGridColumnsAlt(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim grid As DataGridView = CType(CType(webGridHost, GridContainer).ContentView, DataGridView)
            If TaskType <> UiText.ACTIVE_TASK_TYPE Then
                Dim isGrouped As Boolean = webViewComboBox.SelectedIndex = 1
                If isGrouped Then
                    If grid.Columns.Count > 0 Then
                        grid.Columns(UiText.COLUMN_PRIMARY_NAME).Visible = False
                        grid.Columns(UiText.COLUMN_SECONDARY_NAME).Visible = True
                        grid.Sort(grid.Columns(UiText.COLUMN_APPLICATION_NAME), ListSortDirection.Ascending)
                    End If
                ElseIf grid.Columns.Count > 0 Then
                    grid.Columns(UiText.COLUMN_PRIMARY_NAME).Visible = True
                    grid.Columns(UiText.COLUMN_SECONDARY_NAME).Visible = False
                    grid.Sort(grid.Columns(UiText.COLUMN_PRIMARY_NAME), ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.GRID_CATEGORY, UiText.ON_WEB_VIEW_CHANGED, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both toggle handlers pass identical arguments: the first value is the inverse of
    ''' includeAllCheckBox and the second is always True. Which of the two raised the event makes no
    ''' difference to SetOptionPair.
    ''' </summary>
    Private Sub ToggleFirstOption(ByVal sender As Object, ByVal e As EventArgs)
        SetOptionPair(Not includeAllCheckBox.Checked, True)
    End Sub

    ''' <summary>
    ''' Makes the same call as ToggleFirstOption, so this control's own checked state is not passed
    ''' on.
    ''' </summary>
    Private Sub ToggleSecondOption(ByVal sender As Object, ByVal e As EventArgs)
        SetOptionPair(Not includeAllCheckBox.Checked, True)
    End Sub

    ''' <summary>
    ''' Forwards the current states of the four option check boxes in fixed order, first to fourth,
    ''' on every event.
    ''' </summary>
    Private Sub ApplyCheckedOptions(ByVal sender As Object, ByVal e As EventArgs)
        SetCheckedOptions(firstOptionCheckBox.Checked, secondOptionCheckBox.Checked, thirdOptionCheckBox.Checked, fourthOptionCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Passes the two pair check boxes' states directly, unlike the toggle handlers, which derive
    ''' the first value from includeAllCheckBox.
    ''' </summary>
    Private Sub ApplyOptionPair(ByVal sender As Object, ByVal e As EventArgs)
        SetOptionPair(pairFirstCheckBox.Checked, pairSecondCheckBox.Checked)
    End Sub

    ''' <summary>
    ''' Rebuilds the sheet name ExportActivityLog would give a page and returns it only if
    ''' SheetExists finds the matching key in fileName; otherwise it returns an empty string. For
    ''' pageNumber 3 the name is LOG_SHEET_NAME followed by 3. The key wraps that name in
    ''' REPORT_FILE_PREFIX and the active or inactive log suffix chosen by TaskType.
    ''' </summary>
    Private Function BuildExportFileName(ByVal fileName As String, ByVal pageNumber As Integer) As String
        Dim sheetKey As String
        Dim sheetName As String
        Try
            sheetName = UiText.LOG_SHEET_NAME & IIf(pageNumber = 0, "", pageNumber)
            If TaskType = UiText.ACTIVE_TASK_TYPE Then
                sheetKey = UiText.REPORT_FILE_PREFIX & sheetName & UiText.ACTIVE_LOG_SUFFIX
            Else
                sheetKey = UiText.REPORT_FILE_PREFIX & sheetName & UiText.INACTIVE_LOG_SUFFIX
            End If
            If Not SheetExists(fileName, sheetKey) Then
                sheetName = ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.ON_BUILD_EXPORT_NAME, ex.Message)
        End Try
        ' If SheetExists throws, the Catch only logs, and the built name is returned instead of an
        ' empty string.
        Return sheetName
    End Function

    ''' <summary>
    ''' Counterpart of BuildExportFileName for the sheet names of ExportActivityLogChunked. It uses
    ''' ACTIVITY_SHEET_NAME as the base and the activity suffixes in the key, and returns an empty
    ''' string when no matching sheet is found.
    ''' </summary>
    Private Function BuildExportFileNameAlt(ByVal fileName As String, ByVal pageNumber As Integer) As String
        Dim sheetKey As String
        Dim sheetName As String
        Try
            sheetName = UiText.ACTIVITY_SHEET_NAME & IIf(pageNumber = 0, "", pageNumber)
            If TaskType = UiText.ACTIVE_TASK_TYPE Then
                sheetKey = UiText.REPORT_FILE_PREFIX & sheetName & UiText.ACTIVE_ACTIVITY_SUFFIX
            Else
                sheetKey = UiText.REPORT_FILE_PREFIX & sheetName & UiText.INACTIVE_ACTIVITY_SUFFIX
            End If
            ' As in BuildExportFileName, an exception from SheetExists is logged and the built
            ' name is returned without the check.
            If Not SheetExists(fileName, sheetKey) Then
                sheetName = ""
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY, UiText.ON_BUILD_EXPORT_NAME, ex.Message)
        End Try
        Return sheetName
    End Function

#End Region

End Class
End Namespace
