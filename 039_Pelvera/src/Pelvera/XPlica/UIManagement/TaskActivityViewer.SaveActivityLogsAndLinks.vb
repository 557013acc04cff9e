' Exports activity logs from an OLE DB log database into spreadsheet sheets through
' OpenXmlManager.Write, and opens files and folders named in the viewer's grids.
' SaveErrorsActivityLog and SaveActivityLog follow the same path: count the rows, open a reader,
' build a header row of captions, then read rows into a DataTable in pages of at most 65535 data
' rows, writing each page as its own sheet. Both report progress through processStatusUpdater and
' stop when _cancelLoad is set. The nested handlers implement IActivityHandler: one sends rows to
' a DataGridView and the other to a statistics table. The grid event handlers open a linked file
' or folder, and the mouse handlers act only while IsLeftButtonUsed, set on mouse-up, says the
' left button was used.
#Region " Imports "

Imports Pelvera.Windows.Application.Data
Imports Pelvera.XPlica.Exporting

Imports System
Imports System.Linq
Imports System.Text
Imports System.Windows.Forms
Imports System.Data

Imports System.Data.OleDb
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports System.Diagnostics

#End Region

Namespace Pelvera.XPlica.UIManagement

#Region " Task Activity Viewer "

    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase


#Region " Properties "

#End Region

#Region " Private Methods "

        ''' <summary>
        ''' Opens the error activity log database under ActivityLogPath and puts its error and
        ''' warning counts on the two toolbar buttons. It then reads the error query into a
        ''' DataTable and writes it to FileName, one sheet per page. If opening, counting or
        ''' querying fails, the failure is logged, transferErrors stays False, and no sheet is
        ''' written.
        ''' </summary>
        Private Sub SaveErrorsActivityLog(ByVal FileName As String)

            Dim taskLogConnection As OleDb.OleDbConnection
            Dim countCommand As OleDb.OleDbCommand
            Dim totalCount As Long
            Dim readerCommand As OleDb.OleDbCommand
            Dim activityReader As OleDb.OleDbDataReader
            Dim transferErrors As Boolean = False
            Dim dbConnectionString As System.Text.StringBuilder
            Dim errorCount, warningCount As Long
            Dim pageCount = 0
            Dim query As String = ""
            ' This starts as the database password for GenerateConnectionString and is then reused
            ' as the sheet name. Write never gets the password: the first Write runs on the second
            ' pass or after the loop, and by then the first pass has reassigned this variable.
            Dim connectionPassword As String = LanguageResource.ErrorLog_Log_DataBasePasswordText

            Dim table As New DataTable()

            Try
                ' The database file is ActivityLogPath with the error log file name resource
                ' appended, so ActivityLogPath must already end in whatever separator the resource
                ' expects.
                dbConnectionString = New StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & LanguageResource.ErrorLog_Log_ErrorActivityLogFileText, connectionPassword))
                taskLogConnection = New OleDb.OleDbConnection(dbConnectionString.ToString())
                taskLogConnection.Open()

                ' If Open or a count throws, totalCount stays 0, so recordCount is 0 and the whole
                ' export block below is skipped.
                totalCount = 0

                countCommand = New OleDb.OleDbCommand
                countCommand.Connection = taskLogConnection

                ' One command runs three scalar queries. Only the total drives paging and
                ' progress; the error and warning counts feed nothing but the toolbar texts.
                countCommand.CommandText = LanguageResource.SQL_Count
                totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

                countCommand.CommandText = LanguageResource.TaskActivityViewer_TaskLogErrorWarningCount
                errorCount = Convert.ToInt64(countCommand.ExecuteScalar())

                countCommand.CommandText = LanguageResource.TaskActivityViewer_TaskLogQueryWarning
                warningCount = Convert.ToInt64(countCommand.ExecuteScalar())

                ' The button text is the count followed by a caption resource. Example: 12 errors
                ' gives "12" with the error header text appended.
                _erroredActivityFilterToolStripButton.Text = errorCount.ToString & LanguageResource.TaskActivityViewer_ErrorToolbarHeader
                _erroredWarningActivityToolStripButton.Text = warningCount.ToString & LanguageResource.TaskActivityViewer_WarningToolbarHeader

                query = LanguageResource.TaskActivityViewer_TaskErrorLogQuery
                readerCommand = New OleDb.OleDbCommand(query, taskLogConnection)
                ' The reader must outlive this Try. The Finally below disposes only the commands,
                ' and the reader and connection are closed in the outer Finally at the end of the
                ' method.
                activityReader = readerCommand.ExecuteReader()
                ' Set only after every step above succeeded. It is the gate the export block
                ' checks.
                transferErrors = True

            Catch ex As Exception
                ' Failures here are logged but not shown to the user. The method then carries on,
                ' and with transferErrors False it writes nothing and only posts the final status.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_SharePoint, LanguageResource.ErrorLog_DataMigrationAssistant_LogCategory, LanguageResource.ErrorLog_ActivityLogPath, ex.Message)
            Finally
                ' Either command may still be Nothing if the failure came before it was created,
                ' so each is checked before Dispose.
                If countCommand IsNot Nothing Then
                    countCommand.Dispose()
                    countCommand = Nothing
                End If
                If readerCommand IsNot Nothing Then
                    readerCommand.Dispose()
                    readerCommand = Nothing
                End If
            End Try

            ' processedCount counts rows added over all pages. recordCount keeps the original
            ' total, while totalCount is used up by the paging loop.
            Dim processedCount As Long = 0
            Dim recordCount As Long = totalCount

            Try
                ' Lets the progress UI offer cancelling. The loops below end once _cancelLoad is
                ' set.
                processStatusUpdater.CanCancel = True
                ' An empty log, or one whose query failed, skips table building and writing
                ' entirely. In that case no file is written to FileName.
                If transferErrors And recordCount > 0 And activityReader IsNot Nothing Then

                    ' The column names here are also used to read fields from the reader below.
                    ' Each name must therefore match a field of the error query's result, or
                    ' reading throws.
                    table.Columns.Add(LanguageResource.ErrorLog_HostType)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskTypeText)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskNameText)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskStartText)
                    table.Columns.Add(LanguageResource.ErrorLog_ActivityTypeText)
                    table.Columns.Add(LanguageResource.ErrorLog_NameText)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_Act_Size)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_TransferredSize)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_ResultBelowLabelText)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_DetailLabelText)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_TimeColumn)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone)

                    Dim row As DataRow
                    ' The first table row holds display captions, not data, so each written sheet
                    ' starts with a header line. Several captions differ from their column names:
                    ' the size column shows the source caption and the transferred-size column
                    ' shows the target caption.
                    row = table.NewRow()
                    row(LanguageResource.ErrorLog_HostType) = LanguageResource.ErrorLog_HostType
                    row(LanguageResource.ErrorLog_TaskTypeText) = LanguageResource.ErrorLog_TaskTypeHeaderText
                    row(LanguageResource.ErrorLog_TaskNameText) = LanguageResource.ErrorLog_TaskNameHeaderText
                    row(LanguageResource.ErrorLog_TaskStartText) = LanguageResource.ErrorLog_TaskStartText
                    row(LanguageResource.ErrorLog_ActivityTypeText) = LanguageResource.ErrorLog_ActivityTypeHeaderText
                    row(LanguageResource.ErrorLog_NameText) = LanguageResource.ErrorLog_NameHeaderText
                    row(TaskInstanceColumns.COLUMN_NAME_Act_Size) = LanguageResource.ErrorLog_SourceText
                    row(TaskInstanceColumns.COLUMN_NAME_TransferredSize) = LanguageResource.ErrorLog_TargetText
                    row(LanguageResource.TaskActivityViewer_ResultBelowLabelText) = LanguageResource.TaskActivityViewer_ResultBelowLabelText
                    row(LanguageResource.TaskActivityViewer_DetailLabelText) = LanguageResource.TaskActivityViewer_DetailLabelText
                    row(LanguageResource.TaskActivityViewer_TimeColumn) = LanguageResource.TaskActivityViewer_TimeColumn
                    row(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone) = LanguageResource.TaskActivityViewer_TimeZoneHeaderText
                    table.Rows.Add(row)
                    ' This Try covers every Write call. A failed write ends all paging, while a
                    ' failure while reading one page is caught further in and lets the loop go on.
                    Try

                        ' totalCount holds the rows left after this pass's page. Example: 70000
                        ' counted rows runs the loop twice. The first pass leaves 4465 and reads
                        ' 65535 rows, and the second pass sets it to 0 and reads the rest. From the
                        ' second pass on, the previous page is written first and the table is
                        ' cleared back to the header row. A cancel ends the loop, and the rows of
                        ' the page read so far are written below.
                        While totalCount > 0 AndAlso Not _cancelLoad
                            If totalCount >= 65535 Then
                                totalCount -= 65535
                                pageCount = pageCount + 1
                            Else
                                totalCount = 0
                                ' pageCount stays 0 only when the whole log fits in one pass.
                                ' Example: exactly 65535 rows takes the first branch, leaves
                                ' totalCount 0 and pageCount 1, so the one sheet gets the suffix
                                ' "1". With 65534 rows, pageCount stays 0 and the name has no
                                ' suffix.
                                If pageCount > 0 Then pageCount = pageCount + 1
                            End If
                            ' At this point connectionPassword still holds the previous pass's
                            ' sheet name, because the reassignment comes after this block. That is
                            ' why each finished page lands on its own sheet.
                            If pageCount > 1 Then
                                ' The caption values are taken from the header row before
                                ' Rows.Clear, which also removes the header. They are then added
                                ' back as the new page's first row.
                                Dim captions As Object() = table.Rows(0).ItemArray
                                OpenXmlManager.Write(FileName, connectionPassword, table)
                                table.Rows.Clear()
                                table.Rows.Add(captions)
                            End If


                            ' A log below 65535 rows gets the unsuffixed name. A longer log's
                            ' sheet names get the page number as a suffix, from 1. Example: 70000
                            ' rows gives names ending in "1" and "2". From here on this variable
                            ' holds the sheet name passed to Write.
                            connectionPassword = LanguageResource.ErrorLog_NewSheet & IIf(pageCount = 0, "", pageCount)

                            Try
                                ' Set again on each pass, so every page can still be cancelled.
                                processStatusUpdater.CanCancel = True
                                If recordCount > 0 And activityReader IsNot Nothing Then
                                    ' The limit is the end of this pass's page, recordCount less
                                    ' the rows left after it. Read runs before the cancel flag is
                                    ' checked, so a cancel uses up one more row without adding it.
                                    While processedCount < recordCount - totalCount AndAlso activityReader.Read() AndAlso Not _cancelLoad

                                        ' Each reader record becomes one row of the current page.
                                        ' Its two size fields are converted to Double, and the
                                        ' other ten fields are copied as they come.
                                        row = table.NewRow()
                                        Dim sizeValue As Double = 0
                                        Dim transferredSize As Double = 0

                                        ' A null size stays 0. Text that does not parse also gives
                                        ' 0, since TryParse writes 0 to its result on failure.
                                        If activityReader(TaskInstanceColumns.COLUMN_NAME_Act_Size) IsNot DBNull.Value Then
                                            Double.TryParse(CStr(activityReader(TaskInstanceColumns.COLUMN_NAME_Act_Size)), sizeValue)
                                        End If

                                        If activityReader(TaskInstanceColumns.COLUMN_NAME_TransferredSize) IsNot DBNull.Value Then
                                            Double.TryParse(CStr(activityReader(TaskInstanceColumns.COLUMN_NAME_TransferredSize)), transferredSize)
                                        End If

                                        ' These fields are copied as raw objects, so any DBNull
                                        ' values are carried into the table unchanged.
                                        row(LanguageResource.ErrorLog_HostType) = activityReader(LanguageResource.ErrorLog_HostType)
                                        row(LanguageResource.ErrorLog_TaskTypeText) = activityReader(LanguageResource.ErrorLog_TaskTypeText)
                                        row(LanguageResource.ErrorLog_TaskNameText) = activityReader(LanguageResource.ErrorLog_TaskNameText)
                                        row(LanguageResource.ErrorLog_TaskStartText) = activityReader(LanguageResource.ErrorLog_TaskStartText)
                                        row(LanguageResource.ErrorLog_ActivityTypeText) = activityReader(LanguageResource.ErrorLog_ActivityTypeText)
                                        row(LanguageResource.ErrorLog_NameText) = activityReader(LanguageResource.ErrorLog_NameText)
                                        row(TaskInstanceColumns.COLUMN_NAME_Act_Size) = sizeValue
                                        row(TaskInstanceColumns.COLUMN_NAME_TransferredSize) = transferredSize
                                        row(LanguageResource.TaskActivityViewer_ResultBelowLabelText) = activityReader(LanguageResource.TaskActivityViewer_ResultBelowLabelText)
                                        row(LanguageResource.TaskActivityViewer_DetailLabelText) = activityReader(LanguageResource.TaskActivityViewer_DetailLabelText)
                                        row(LanguageResource.TaskActivityViewer_TimeColumn) = activityReader(LanguageResource.TaskActivityViewer_TimeColumn)
                                        row(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone) = activityReader(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone)
                                        table.Rows.Add(row)
                                        processedCount += 1
                                        ' The percentage is of the whole log because
                                        ' processedCount does not reset per page. CInt rounds, so
                                        ' several rows in a row can hit the same multiple of 5.
                                        ' Example: with 1000 rows, rows 46 to 54 all round to 5
                                        ' and each one posts an update.
                                        If (CInt((processedCount / recordCount) * 100) Mod 5 = 0) Then
                                            processStatusUpdater.OnProcessStatusUpdate(LanguageResource.UIManagement_InsertingResultInDataBase, CInt((processedCount / recordCount) * 100))
                                        End If

                                    End While

                                    ' Runs after each page's rows are read, even when the page
                                    ' ended early on cancel or at the end of the reader.
                                    processStatusUpdater.OnProcessStatusUpdate(LanguageResource.SharePoint_CommitData, 100)
                                    processStatusUpdater.MarqueeStyle = True

                                End If

                                ' Runs on every pass, whether or not the read block above ran.
                                ' Marquee mode is left off before the next page starts.
                                processStatusUpdater.MarqueeStyle = False
                                processStatusUpdater.OnProcessStatusUpdate(LanguageResource.TaskActivityViewer_SavingActivities, 100)

                            Catch ex As Exception
                                ' A failure inside one page is logged and shown, and the paging
                                ' loop then goes on. totalCount was already reduced for this pass,
                                ' so the loop still reaches its end.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_UIManagement, LanguageResource.ErrorLog_TaskActivityViewer_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_WriteActivitiesToXlsMessage, ex.Message)
                                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, LanguageResource.TaskActivityViewer_ErrorInDBOperationLabel, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try

                        End While
                        ' A row count above 1 means at least one data row beyond the header. This
                        ' writes the last page, or the rows read before a cancel, under the
                        ' current pass's sheet name.
                        If (table.Rows.Count > 1) Then
                            OpenXmlManager.Write(FileName, connectionPassword, table)
                        End If
                    Catch ex As Exception
                        ' A write failure ends the export. It is logged and shown under the error
                        ' header caption instead of the database-error caption used for read
                        ' failures.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_UIManagement, LanguageResource.ErrorLog_TaskActivityViewer_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_WriteXlsFileMessage, ex.Message)
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, LanguageResource.ProgressBar_ErrorLog_ErrorLabelHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        ' The table is disposed whether the pages were written or a write failed.
                        If table IsNot Nothing Then
                            table.Dispose()
                            table = Nothing
                        End If
                    End Try
                End If

                ' Posted whether or not anything was exported, so the progress UI always ends at
                ' 100.
                processStatusUpdater.OnProcessStatusUpdate(LanguageResource.ProgressBar_WriteResultsDataBase_Text, 100)

            Catch ex As Exception
                ' Catches failures outside the inner handlers, such as table or status calls
                ' before paging starts. These are logged only.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_SharePoint, LanguageResource.ErrorLog_DataMigrationAssistant_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_GenerateActivityLogXlsOperationName, ex.Message)
            Finally
                ' The reader is closed before the connection it was opened on. Each object is
                ' checked for Nothing, since opening may have failed before it was assigned.
                If activityReader IsNot Nothing Then
                    If Not activityReader.IsClosed Then
                        activityReader.Close()
                    End If
                    activityReader = Nothing
                End If
                If taskLogConnection IsNot Nothing Then
                    If Not taskLogConnection.State = ConnectionState.Closed Then
                        taskLogConnection.Close()
                    End If
                    taskLogConnection.Dispose()
                    taskLogConnection = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Exports the instance activity log to FileName with the same paging, header row and
        ''' progress steps as SaveErrorsActivityLog. It reads a different log file, runs only the
        ''' instance count query, leaves the toolbar alone, and takes its sheet names from the
        ''' ErrorLogger_NewSheet resource.
        ''' </summary>
        Private Sub SaveActivityLog(ByVal FileName As String)


            Dim taskLogConnection As OleDb.OleDbConnection
            Dim countCommand As OleDb.OleDbCommand
            Dim totalCount As Long
            Dim readerCommand As OleDb.OleDbCommand

            Dim activityReader As OleDb.OleDbDataReader
            Dim transferErrors As Boolean = False
            Dim dbConnectionString As System.Text.StringBuilder
            Dim pageCount = 0
            ' As in the error export, this is first the database password and then, from the first
            ' pass on, the sheet name handed to Write.
            Dim connectionPassword As String = LanguageResource.ErrorLog_Log_DataBasePasswordText
            Dim table As New DataTable()

            Try
                ' The database file is ActivityLogPath joined with the activity log file name
                ' resource, not the error log file.
                dbConnectionString = New StringBuilder(FileInfoFetcher.GenerateConnectionString(Me.ActivityLogPath & LanguageResource.ErrorLog_Log_ActivityLogFileText, connectionPassword))
                taskLogConnection = New OleDb.OleDbConnection(dbConnectionString.ToString())
                taskLogConnection.Open()

                totalCount = 0

                countCommand = New OleDb.OleDbCommand
                countCommand.Connection = taskLogConnection

                ' This single count sets both the number of pages and the progress denominator. A
                ' count of 0 skips the export.
                countCommand.CommandText = LanguageResource.SQL_InstanceCount
                totalCount = Convert.ToInt64(countCommand.ExecuteScalar())

                readerCommand = New OleDb.OleDbCommand(LanguageResource.TaskActivityViewer_InstanceQuery, taskLogConnection)

                activityReader = readerCommand.ExecuteReader()
                transferErrors = True

            Catch ex As Exception
                ' Open and query failures are logged under the instance log label and not shown to
                ' the user. transferErrors stays False.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_SharePoint, LanguageResource.TaskActivityViewer_InstanceLogLabel, LanguageResource.ErrorLog_ActivityLogPath, ex.Message)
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

            Dim processedCount As Long = 0
            Dim recordCount As Long = totalCount

            Try
                processStatusUpdater.CanCancel = True
                ' Both the query flag and a positive count are needed. Otherwise no table is built
                ' and only the final status is posted.
                If transferErrors And recordCount > 0 And activityReader IsNot Nothing Then

                    table.Columns.Add(LanguageResource.ErrorLog_HostType)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskTypeText)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskNameText)
                    table.Columns.Add(LanguageResource.ErrorLog_TaskStartText)
                    table.Columns.Add(LanguageResource.ErrorLog_ActivityTypeText)
                    table.Columns.Add(LanguageResource.ErrorLog_NameText)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_Act_Size)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_TransferredSize)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_ResultBelowLabelText)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_DetailLabelText)
                    table.Columns.Add(LanguageResource.TaskActivityViewer_TimeColumn)
                    table.Columns.Add(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone)

                    ' The header row of captions is built as in the error export and copied
                    ' forward to each later page.
                    Dim row As DataRow
                    row = table.NewRow()
                    row(LanguageResource.ErrorLog_HostType) = LanguageResource.ErrorLog_HostType
                    row(LanguageResource.ErrorLog_TaskTypeText) = LanguageResource.ErrorLog_TaskTypeHeaderText
                    row(LanguageResource.ErrorLog_TaskNameText) = LanguageResource.ErrorLog_TaskNameHeaderText
                    row(LanguageResource.ErrorLog_TaskStartText) = LanguageResource.ErrorLog_TaskStartText
                    row(LanguageResource.ErrorLog_ActivityTypeText) = LanguageResource.ErrorLog_ActivityTypeHeaderText
                    row(LanguageResource.ErrorLog_NameText) = LanguageResource.ErrorLog_NameHeaderText
                    row(TaskInstanceColumns.COLUMN_NAME_Act_Size) = LanguageResource.ErrorLog_SourceText
                    row(TaskInstanceColumns.COLUMN_NAME_TransferredSize) = LanguageResource.ErrorLog_TargetText
                    row(LanguageResource.TaskActivityViewer_ResultBelowLabelText) = LanguageResource.TaskActivityViewer_ResultBelowLabelText
                    row(LanguageResource.TaskActivityViewer_DetailLabelText) = LanguageResource.TaskActivityViewer_DetailLabelText
                    row(LanguageResource.TaskActivityViewer_TimeColumn) = LanguageResource.TaskActivityViewer_TimeColumn
                    row(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone) = LanguageResource.TaskActivityViewer_TimeZoneHeaderText
                    table.Rows.Add(row)

                    Try


                        ' Each pass takes up to 65535 rows off totalCount. Example: 131070 rows
                        ' gives two full passes, with pageCount 1 and then 2. The second pass
                        ' first writes page 1 under the name from the first pass.
                        While totalCount > 0 AndAlso Not _cancelLoad
                            If totalCount >= 65535 Then
                                totalCount -= 65535
                                pageCount = pageCount + 1
                            Else
                                totalCount = 0
                                If pageCount > 0 Then pageCount = pageCount + 1
                            End If
                            If pageCount > 1 Then
                                Dim captions As Object() = table.Rows(0).ItemArray
                                OpenXmlManager.Write(FileName, connectionPassword, table)
                                table.Rows.Clear()
                                table.Rows.Add(captions)
                            End If

                            ' Only the resource name differs from the error export. The suffix
                            ' rule is the same: no suffix while pageCount is 0, otherwise the page
                            ' number.
                            connectionPassword = LanguageResource.ErrorLogger_NewSheet & IIf(pageCount = 0, "", pageCount)

                            Try
                                processStatusUpdater.CanCancel = True

                                If recordCount > 0 And activityReader IsNot Nothing Then

                                    ' Stops at the end of this pass's page, at the end of the
                                    ' reader, or on cancel. Read runs before _cancelLoad is checked.
                                    While processedCount < recordCount - totalCount AndAlso activityReader.Read AndAlso Not _cancelLoad
                                        ' Builds one data row per record. The size fields are
                                        ' parsed to Double and the rest are copied as objects.
                                        row = table.NewRow()
                                        Dim sizeValue As Double = 0
                                        Dim transferredSize As Double = 0

                                        ' A DBNull or unparseable size leaves 0 in the row.
                                        If activityReader(TaskInstanceColumns.COLUMN_NAME_Act_Size) IsNot DBNull.Value Then
                                            Double.TryParse(CStr(activityReader(TaskInstanceColumns.COLUMN_NAME_Act_Size)), sizeValue)
                                        End If

                                        If activityReader(TaskInstanceColumns.COLUMN_NAME_TransferredSize) IsNot DBNull.Value Then
                                            Double.TryParse(CStr(activityReader(TaskInstanceColumns.COLUMN_NAME_TransferredSize)), transferredSize)
                                        End If

                                        row(LanguageResource.ErrorLog_HostType) = activityReader(LanguageResource.ErrorLog_HostType)
                                        row(LanguageResource.ErrorLog_TaskTypeText) = activityReader(LanguageResource.ErrorLog_TaskTypeText)
                                        row(LanguageResource.ErrorLog_TaskNameText) = activityReader(LanguageResource.ErrorLog_TaskNameText)
                                        row(LanguageResource.ErrorLog_TaskStartText) = activityReader(LanguageResource.ErrorLog_TaskStartText)
                                        row(LanguageResource.ErrorLog_ActivityTypeText) = activityReader(LanguageResource.ErrorLog_ActivityTypeText)
                                        row(LanguageResource.ErrorLog_NameText) = activityReader(LanguageResource.ErrorLog_NameText)
                                        row(TaskInstanceColumns.COLUMN_NAME_Act_Size) = sizeValue
                                        row(TaskInstanceColumns.COLUMN_NAME_TransferredSize) = transferredSize
                                        row(LanguageResource.TaskActivityViewer_ResultBelowLabelText) = activityReader(LanguageResource.TaskActivityViewer_ResultBelowLabelText)
                                        row(LanguageResource.TaskActivityViewer_DetailLabelText) = activityReader(LanguageResource.TaskActivityViewer_DetailLabelText)
                                        row(LanguageResource.TaskActivityViewer_TimeColumn) = activityReader(LanguageResource.TaskActivityViewer_TimeColumn)
                                        row(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone) = activityReader(TaskInstanceColumns.COLUMN_NAME_Instance_TimeZone)
                                        table.Rows.Add(row)
                                        processedCount += 1
                                        ' The percentage is taken against the whole log, and an
                                        ' update is sent whenever the rounded value is a multiple
                                        ' of 5.
                                        If (CInt((processedCount / recordCount) * 100) Mod 5 = 0) Then
                                            processStatusUpdater.OnProcessStatusUpdate(LanguageResource.UIManagement_InsertingResultInDataBase, CInt((processedCount / recordCount) * 100))
                                        End If

                                    End While

                                    processStatusUpdater.OnProcessStatusUpdate(LanguageResource.SharePoint_CommitData, 100)
                                    processStatusUpdater.MarqueeStyle = True

                                End If

                                processStatusUpdater.MarqueeStyle = False
                                ' This status text is the only progress step that differs from the
                                ' error export.
                                processStatusUpdater.OnProcessStatusUpdate(LanguageResource.TaskActivityViewer_SavingInstances, 100)

                            Catch ex As Exception
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_UIManagement, LanguageResource.ErrorLog_TaskActivityViewer_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_WriteActivitiesToXlsMessage, ex.Message)
                                ' A read failure on one page is shown but does not stop the later
                                ' passes.
                                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, LanguageResource.TaskActivityViewer_ErrorInDBOperationLabel, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try

                        End While
                        ' Writes the final or partial page if it holds any data rows beyond the
                        ' header.
                        If (table.Rows.Count > 1) Then
                            OpenXmlManager.Write(FileName, connectionPassword, table)
                        End If
                    Catch ex As Exception
                        ' A write failure stops all remaining pages, and the table is disposed in
                        ' the Finally.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_UIManagement, LanguageResource.ErrorLog_TaskActivityViewer_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_WriteXlsFileMessage, ex.Message)
                        MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, LanguageResource.ProgressBar_ErrorLog_ErrorLabelHeader, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        If table IsNot Nothing Then
                            table.Dispose()
                            table = Nothing
                        End If
                    End Try
                End If

                processStatusUpdater.OnProcessStatusUpdate(LanguageResource.ProgressBar_WriteResultsDataBase_Text, 100)

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_SharePoint, LanguageResource.ErrorLog_DataMigrationAssistant_LogCategory, LanguageResource.ErrorLog_DataMigrationAssistant_GenerateActivityLogXlsOperationName, ex.Message)
            Finally
                ' Closes the reader before its connection, skipping either one if it was never
                ' opened.
                If activityReader IsNot Nothing Then
                    If Not activityReader.IsClosed Then
                        activityReader.Close()
                    End If
                    activityReader = Nothing
                End If
                If taskLogConnection IsNot Nothing Then
                    If Not taskLogConnection.State = ConnectionState.Closed Then
                        taskLogConnection.Close()
                    End If
                    taskLogConnection.Dispose()
                    taskLogConnection = Nothing
                End If
            End Try

        End Sub

        ''' <summary>
        ''' Opens a connection with the given string, runs query as a non-query command, and returns
        ''' whether it succeeded. Each call opens and closes its own connection. On failure it logs
        ''' the query text with the error, shows a message box, and returns False.
        ''' </summary>
        Private Function CreateSheet(ByVal xlsConnectionString As String, ByVal query As String) As Boolean

            Dim xlsConnection As OleDb.OleDbConnection
            Dim sheetCommand As OleDb.OleDbCommand
            ' Starts True. Only the Catch sets it to False.
            Dim sheetCreated As Boolean = True

            Try
                processStatusUpdater.OnProcessStatusUpdate(LanguageResource.ProgressBar_CreatingSheet, 0)
                xlsConnection = New OleDb.OleDbConnection(xlsConnectionString)
                xlsConnection.Open()

                sheetCommand = New OleDb.OleDbCommand
                sheetCommand.Connection = xlsConnection

                ' Both branches of the TaskType test set the same text and run it the same way.
                If Me.TaskType = LanguageResource.TaskActivityViewer_SheetTaskType Then
                    sheetCommand.CommandText = query
                    sheetCommand.ExecuteNonQuery()
                Else
                    sheetCommand.CommandText = query
                    sheetCommand.ExecuteNonQuery()
                End If

                sheetCreated = True

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ErrorLog_ObjectsGroup_UIManagement, LanguageResource.TaskActivityViewer_CreateSheetOperationName, query, ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, LanguageResource.TaskActivityViewer_CreateSheetErrorLabel, MessageBoxButtons.OK, MessageBoxIcon.Error)
                sheetCreated = False
            Finally
                If sheetCommand IsNot Nothing Then
                    sheetCommand.Dispose()
                    sheetCommand = Nothing
                End If
                ' The command is disposed before the connection is closed. Either may be Nothing
                ' if Open failed.
                If xlsConnection IsNot Nothing Then
                    If Not xlsConnection.State = ConnectionState.Closed Then
                        xlsConnection.Close()
                    End If
                    xlsConnection.Dispose()
                    xlsConnection = Nothing
                End If
            End Try

            Return sheetCreated

        End Function

        ''' <summary>
        ''' ItemArray assignment fills the columns by position. The values array must be in the
        ''' table's column order, and it may not be longer than the column count.
        ''' </summary>
        Private Sub AddRow(ByVal table As DataTable, ByVal values() As Object)
            Dim row As DataRow = table.NewRow()
            row.ItemArray = values
            table.Rows.Add(row)
        End Sub
#End Region

        ''' <summary>
        ''' Routes rows from the activity loader into a DataGridView. OnPrepare locks the grid's
        ''' redraw, clears its rows and resizes it. AddRow then adds plain or link rows, and OnEnd
        ''' releases the lock. OnPrepare must come first and OnEnd last, or the grid either stays
        ''' locked or is never cleared.
        ''' </summary>
        Private Class GridViewLoadHandler
            Implements TaskActivityViewer.IActivityHandler
            Private _viewer As TaskActivityViewer
            ''' <summary>
            ''' One counter backs both TotalRowCount and PageRowCount. OnEndPage resets it to 0, so
            ''' after a page both read 0 until TotalRowCount is set again.
            ''' </summary>
            Private _rowCount As Long
            Private _processText As String
            Private _contentGridView As DataGridView = Nothing

            Public Sub New(ByVal viewer As TaskActivityViewer, ByVal contentGridView As DataGridView, ByVal processText As String)
                _viewer = viewer
                _contentGridView = contentGridView
                _processText = processText
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements [TaskActivityViewer].IActivityHandler.AddRow

                ' Link rows go to AddLinkRow. All other rows use AddRow with top-left alignment
                ' for both alignment arguments and pass the message along. Only isHeader,
                ' isLinkRow and message affect the result.
                If (isLinkRow) Then
                    _viewer.AddLinkRow(_contentGridView, values, True, 2)
                Else
                    _viewer.AddRow(_contentGridView, values, isHeader, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, System.Windows.Forms.DataGridViewContentAlignment.TopLeft, message)
                End If
            End Sub

            Public Sub OnBeginPage() Implements [TaskActivityViewer].IActivityHandler.OnBeginPage

            End Sub

            Public Sub OnEnd() Implements [TaskActivityViewer].IActivityHandler.OnEnd
                ' Passing a zero handle releases the redraw lock that OnPrepare took on the grid.
                GridView.LockWindowUpdate(IntPtr.Zero)
            End Sub

            Public Sub OnEndPage() Implements [TaskActivityViewer].IActivityHandler.OnEndPage
                _rowCount = 0
            End Sub

            Public Sub OnPrepare() Implements [TaskActivityViewer].IActivityHandler.OnPrepare
                ' Drawing is locked before the rows are cleared, so the clear and the reload that
                ' follows do not repaint the grid row by row.
                GridView.LockWindowUpdate(_contentGridView.Handle)
                _viewer.ClearRows(_contentGridView)
                ' Control.Invoke runs ResizeGridView on the thread that owns the grid, so
                ' OnPrepare can be called from another thread.
                _contentGridView.Invoke(New GridViewMethodCallBack(AddressOf _viewer.ResizeGridView), New Object() {_contentGridView})
            End Sub

            Public ReadOnly Property ProcessText() As String Implements [TaskActivityViewer].IActivityHandler.ProcessText
                Get
                    Return _processText
                End Get
            End Property

            Public Property TotalRowCount() As Long Implements [TaskActivityViewer].IActivityHandler.TotalRowCount
                Get
                    Return _rowCount
                End Get
                Set(ByVal value As Long)
                    _rowCount = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long Implements [TaskActivityViewer].IActivityHandler.PageRowCount
                Get
                    Return _rowCount
                End Get
            End Property

        End Class

        Partial Private Class TaskStatisticsSaveHandler
            Implements TaskActivityViewer.IActivityHandler, IDisposable

            ''' <summary>
            ''' The viewer whose AddRow and processStatusUpdater this handler uses.
            ''' </summary>
            Private _viewer As TaskActivityViewer

            Private xlsConnectionString As String

            Private xlsConnection As System.Data.OleDb.OleDbConnection
            ''' <summary>
            ''' The adapter, data set and table work together: rows are added to
            ''' taskStatisticsTable, and OnEndPage pushes the data set's changes back through the
            ''' adapter.
            ''' </summary>
            Private taskStatisticsAdapter As System.Data.OleDb.OleDbDataAdapter
            Private taskStatisticsSet As System.Data.DataSet
            Private taskStatisticsTable As System.Data.DataTable
            Private disposedValue As Boolean = False

            Public Sub New(ByVal viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
                _viewer = viewer
                Me.xlsConnectionString = xlsConnectionString
            End Sub


            ''' <summary>
            ''' Rows are dropped while taskStatisticsTable is Nothing. Only values is used, and the
            ''' header, link, error and message arguments have no effect here.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements [TaskActivityViewer].IActivityHandler.AddRow
                If Not taskStatisticsTable Is Nothing Then
                    _viewer.AddRow(taskStatisticsTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Turns marquee mode off so that a page's rows show determinate progress. OnEndPage
            ''' turns it back on.
            ''' </summary>
            Public Sub OnBeginPage() Implements [TaskActivityViewer].IActivityHandler.OnBeginPage
                _viewer.processStatusUpdater.MarqueeStyle = False
            End Sub

            Public Sub OnEnd() Implements [TaskActivityViewer].IActivityHandler.OnEnd

            End Sub

            Public Sub OnEndPage() Implements [TaskActivityViewer].IActivityHandler.OnEndPage
                ' The commit status and marquee are shown before Update so that the UI reflects
                ' the commit while Update runs.
                _viewer.processStatusUpdater.OnProcessStatusUpdate(LanguageResource.SharePoint_CommitData, 100)
                _viewer.processStatusUpdater.MarqueeStyle = True
                ' DataAdapter.Update sends the rows added since the last update through the
                ' adapter, using the table named by the resource. Each OnEndPage therefore commits
                ' one page of statistics.
                taskStatisticsAdapter.Update(taskStatisticsSet, LanguageResource.FilesToSharePoint_TaskStatisticsAdapter)
            End Sub

        End Class

        ''' <summary>
        ''' Opens the row's linked file only when the last mouse-up was the left button.
        ''' </summary>
        Private Sub GridView_LinkRow_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
            If IsLeftButtonUsed Then
                LoadLinkRowFile(CType(sender, DataGridView))
            End If
        End Sub
        ''' <summary>
        ''' Opens the linked folder or file of the clicked cell, with the same left-button check.
        ''' </summary>
        Private Sub GridView_CellContent_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            If IsLeftButtonUsed Then
                LoadLinkColumnFile(CType(sender, DataGridView))
            End If
        End Sub

        ''' <summary>
        ''' Same as the cell click handler above, but for the error log grid.
        ''' </summary>
        Private Sub GridView_CellContent_ClickErrorLog(ByVal sender As Object, ByVal e As System.EventArgs)
            If IsLeftButtonUsed Then
                LoadLinkColumnFileInErrorLog(CType(sender, DataGridView))
            End If
        End Sub

        ''' <summary>
        ''' The keyboard path does not check IsLeftButtonUsed.
        ''' </summary>
        Private Sub GridView_LinkRow_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

            ' Only a bare Enter opens the file. Enter with Alt, Ctrl or Shift falls through
            ' unhandled.
            If e.KeyCode = Keys.Enter And (Not e.Alt And Not e.Control And Not e.Shift) Then
                LoadLinkRowFile(CType(sender, DataGridView))
                e.Handled = True
            End If
        End Sub

        Private Sub GridView_LinkRow_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
            ' The click and double-click handlers read this flag, so a right- or middle-button
            ' release blocks the next open.
            IsLeftButtonUsed = (e.Button = System.Windows.Forms.MouseButtons.Left)
        End Sub

        ''' <summary>
        ''' Cells whose value is an Icon get the cell's Tag as their tooltip. All other cells are
        ''' left unchanged.
        ''' </summary>
        Private Sub GridView_Icon_ToolTip(sender As Object, e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
            Dim grid = CType(sender, DataGridView)
            If e.Value IsNot Nothing AndAlso e.Value.GetType Is GetType(System.Drawing.Icon) Then
                grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = grid.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag
            End If
        End Sub


        ''' <summary>
        ''' Opens the file named in the current row. The row's Tag gives the index of the cell
        ''' holding the path. Rows without a Tag do nothing, a missing file shows an information
        ''' message, and any exception is logged only.
        ''' </summary>
        Private Sub LoadLinkRowFile(ByVal contentGridView As DataGridView)

            Dim rowItem As DataGridViewRow = Nothing

            Try
                rowItem = contentGridView.CurrentRow

                If Not rowItem Is Nothing AndAlso Not rowItem.Tag Is Nothing Then

                    ' CInt converts the Tag, so it must be numeric. Example: a Tag of 3 reads the
                    ' path from the fourth cell.
                    Dim path = CStr(rowItem.Cells(CInt(rowItem.Tag)).Value)

                    If File.Exists(path) Then
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(path)
                        ' The started process is not kept or waited on.
                        Dim projProcess As Process = Process.Start(startInfo)

                    Else
                        MessageBox.Show(LanguageResource.ActivityViewer_SpecifiedFileNotFound & path & LanguageResource.ActivityViewer_LinkDeleted, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ActivityViewer_UIManagementLogCategory, LanguageResource.ActivityViewer_LoadingLinkFile, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Acts on the current cell by column: column 2 holds a folder path, and columns 3 and 4
        ''' hold file paths. Clicks in any other column do nothing. A missing target shows a
        ''' message, and any exception, such as there being no current cell, is logged.
        ''' </summary>
        Private Sub LoadLinkColumnFile(ByVal contentGridView As DataGridView)

            Try
                Dim col_Value As String = CType(contentGridView.CurrentCell.Value, String)

                If contentGridView.CurrentCell.ColumnIndex = 2 Then
                    If Directory.Exists(col_Value) Then
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(col_Value)
                        Dim projProcess As Process = Process.Start(startInfo)
                    Else
                        MessageBox.Show(LanguageResource.ActivityViewer_SpecifiedFolderNotFound & col_Value & LanguageResource.ActivityViewer_LinkDeleted, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                ElseIf contentGridView.CurrentCell.ColumnIndex = 3 Or contentGridView.CurrentCell.ColumnIndex = 4 Then
                    If File.Exists(col_Value) Then
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(col_Value)
                        Dim projProcess As Process = Process.Start(startInfo)

                    Else
                        ' Text that starts with the email subject resource is shown as it is,
                        ' without the not-found wording.
                        If col_Value.StartsWith(LanguageResource.Email_Subject_Begin) Then
                            MessageBox.Show(col_Value, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        Else
                            MessageBox.Show(LanguageResource.ActivityViewer_SpecifiedFileNotFound & col_Value & LanguageResource.ActivityViewer_LinkDeleted, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If

                    End If

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ActivityViewer_UIManagementLogCategory, LanguageResource.ActivityViewer_LoadingLinkFile, ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Applies the same column rules as LoadLinkColumnFile and is reached from
        ''' GridView_CellContent_ClickErrorLog.
        ''' </summary>
        Private Sub LoadLinkColumnFileInErrorLog(ByVal contentGridView As DataGridView)

            Try
                Dim col_Value As String = CType(contentGridView.CurrentCell.Value, String)

                ' Column 2 holds a folder path and is checked with Directory.Exists.
                If contentGridView.CurrentCell.ColumnIndex = 2 Then
                    If Directory.Exists(col_Value) Then
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(col_Value)
                        Dim projProcess As Process = Process.Start(startInfo)
                    Else
                        MessageBox.Show(LanguageResource.ActivityViewer_SpecifiedFolderNotFound & col_Value & LanguageResource.ActivityViewer_LinkDeleted, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                ElseIf contentGridView.CurrentCell.ColumnIndex = 3 Or contentGridView.CurrentCell.ColumnIndex = 4 Then
                    If File.Exists(col_Value) Then
                        Dim startInfo As ProcessStartInfo = New ProcessStartInfo(col_Value)
                        Dim projProcess As Process = Process.Start(startInfo)

                    Else
                        ' Text starting with the email subject resource is shown as it is, and any
                        ' other missing path gets the not-found message.
                        If col_Value.StartsWith(LanguageResource.Email_Subject_Begin) Then
                            MessageBox.Show(col_Value, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

                        Else
                            MessageBox.Show(LanguageResource.ActivityViewer_SpecifiedFileNotFound & col_Value & LanguageResource.ActivityViewer_LinkDeleted, LanguageResource.ActivityViewer_CannotOpenFileLabel, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        End If

                    End If

                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LanguageResource.ActivityViewer_UIManagementLogCategory, LanguageResource.ActivityViewer_LoadingLinkFile, ex.Message)
            End Try

        End Sub


    End Class

#End Region


End Namespace
