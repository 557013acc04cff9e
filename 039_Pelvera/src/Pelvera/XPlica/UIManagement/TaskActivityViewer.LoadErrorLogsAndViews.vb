' Reads three kinds of activity-log records from OleDb databases under ActivityLogPath and streams
' them row by row into an IActivityHandler. It also handles toolbar events that show or hide parts
' of the detailed result grid. Each loader runs in two phases. The first opens the connection,
' runs a count query and a list query, and leaves an open reader. The second hands the count to
' the loader, calls OnPrepare, pushes rows through AddRow, reports progress to
' processStatusUpdater and finishes with OnEnd. When the first phase fails, the second still runs
' and only adds a placeholder row.
#Region " Imports "

Imports System
Imports System.Text
Imports System.Windows.Forms
Imports System.Data
Imports Pelvera.XPlica.Generic
Imports System.Drawing
Imports Pelvera.XPlica.Controls
Imports Pelvera.Windows.Application.Logging
Imports System.Data.OleDb
Imports System.Xml.XPath

#End Region

Namespace Pelvera.XPlica.UIManagement

    Partial Public Class TaskActivityViewer
        Inherits TaskActivityViewerBase


#Region " Load page contents "

        ''' <summary>
        ''' Fills the loader from the errors log. The two flags choose among four list queries, but
        ''' the toolbar buttons always show the full error and warning counts, not the filtered
        ''' ones. A TaskErrorSaveHandler loader gets rows page by page. Any other loader gets one
        ''' unpaged pass of at most the counted total.
        ''' </summary>
        Private Sub LoadErrorsActivityLog(ByVal loader As IActivityHandler, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showErrorItems As Boolean = True)
            Dim ActivitylogConnection As OleDbConnection, CountCommand As OleDbCommand, NoOfRows As Long = 0, ListCommand As OleDbCommand = Nothing, ListReader As OleDbDataReader = Nothing, ReadSuccess As Boolean = False
            Dim strBuilder As StringBuilder, errorCount As Long, warningCount As Long, warningCommand As String = ""
            ' Resolved once and passed with the log file path to GenerateConnectionString; the
            ' other two loaders build their connection the same way.
            Dim password As String = ResolveString("str016")
            Try
                ' The StringBuilder only wraps the generated connection string, whose ToString
                ' goes straight to the OleDbConnection constructor.
                strBuilder = New StringBuilder(Pelvera.XPlica.FileInfoFetcher.GenerateConnectionString(ActivityLogPath & ResolveString("str001"), password))
                ActivitylogConnection = New OleDbConnection(strBuilder.ToString)
                ActivitylogConnection.Open()
                NoOfRows = 0
                CountCommand = New OleDbCommand
                CountCommand.Connection = ActivitylogConnection
                CountCommand.CommandText = ResolveString("str002")
                ' All three scalar queries run on one command by swapping CommandText. The first
                ' gives the total that drives paging and progress; the next two give the error and
                ' warning counts for the button labels. A failure at any point skips the rest of
                ' this Try and leaves ReadSuccess False.
                NoOfRows = Convert.ToInt64(CountCommand.ExecuteScalar())
                CountCommand.CommandText = ResolveString("str003")
                errorCount = Convert.ToInt64(CountCommand.ExecuteScalar())
                CountCommand.CommandText = ResolveString("str004")
                warningCount = Convert.ToInt64(CountCommand.ExecuteScalar())
                ' Each label is the count followed by a resolved suffix, so 7 errors give "7"
                ' followed by that suffix.
                _erroredActivityFilterToolStripButton.Text = errorCount & ResolveString("str005")
                _erroredWarningActivityToolStripButton.Text = warningCount & ResolveString("str006")
                ' The four branches cover every combination of the two flags, so warningCommand is
                ' always replaced before the list command is built.
                If (showWarningItems And showErrorItems) Then
                    warningCommand = ResolveString("str007")
                ElseIf (showWarningItems And Not showErrorItems) Then
                    warningCommand = ResolveString("str008")
                ElseIf (Not showWarningItems And showErrorItems) Then
                    warningCommand = ResolveString("str009")
                ElseIf (Not showWarningItems And Not showErrorItems) Then
                    warningCommand = ResolveString("str010")
                End If
                ' ListReader, created from this command, is not closed until the second phase's
                ' Finally, after this command has been disposed below.
                ListCommand = New OleDbCommand(warningCommand, ActivitylogConnection)
                ListReader = ListCommand.ExecuteReader()
                ' Set only after the reader exists, so any exception above leaves it False and the
                ' second phase adds the placeholder row instead of reading.
                ReadSuccess = True
            Catch ex As Exception
                ' Errors in opening or querying are logged, not rethrown; the second phase still
                ' prepares and ends the loader.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str488"), {ResolveString("str200"), ex.Message})
            Finally
                ' Both commands are checked for Nothing because Open or the connection string can
                ' throw before either is created.
                If (CountCommand IsNot Nothing) Then
                    CountCommand.Dispose()
                    CountCommand = Nothing
                End If
                If (ListCommand IsNot Nothing) Then
                    ListCommand.Dispose()
                    ListCommand = Nothing
                End If
            End Try
            ' NoOfRows stays the total given to the loader, while _NoOfRows becomes the per-pass
            ' limit: the page size in the paged loops and the total in the unpaged one.
            Dim IterationCount As Long = 0, _NoOfRows As Long = NoOfRows
            Try
                ' Set before OnPrepare, and the paged loop below reads it back; after a failed
                ' first phase it is 0.
                loader.TotalRowCount = NoOfRows
                loader.OnPrepare()
                Me.processStatusUpdater.CanCancel = True
                ' Reading needs a successful first phase, at least one counted row and a reader;
                ' otherwise the Else adds a single placeholder row.
                If (ReadSuccess And _NoOfRows > 0 And ListReader IsNot Nothing) Then
                    ' Only a TaskErrorSaveHandler goes through OnBeginPage and OnEndPage. The row
                    ' arrays in the two branches have different orders, so a change to one column
                    ' list does not carry over to the other.
                    If TypeOf loader Is TaskErrorSaveHandler Then
                        ' This method sets TotalRowCount only once, before OnPrepare, so the
                        ' loader must lower it as pages are consumed or this loop never ends. It
                        ' also ends when a page throws, because the Catch clears ReadSuccess. A
                        ' cancel also clears ReadSuccess, so the outer loop ends as well.
                        While (loader.TotalRowCount > 0 And ReadSuccess)
                            Try
                                loader.OnBeginPage()
                                IterationCount = 0
                                ' Each page reads up to the loader's PageRowCount rows, and the
                                ' counter restarts so progress is reported per page.
                                _NoOfRows = loader.PageRowCount
                                Dim time As Double
                                Dim counter As Double
                                ' The count test comes first with AndAlso, so Read is not called
                                ' once the page is full; otherwise that call would consume a row
                                ' the next page never sees.
                                While (IterationCount < _NoOfRows AndAlso ListReader.Read())

                                    time = 0.0
                                    counter = 0.0

                                    ' DBNull is checked before CStr because CStr of DBNull throws;
                                    ' TryParse leaves the value at 0 when the text is not numeric.
                                    If ListReader(ResolveString("str079")) IsNot DBNull.Value Then
                                        Double.TryParse(CStr(ListReader(ResolveString("str079"))), time)
                                    End If

                                    If ListReader(ResolveString("str084")) IsNot DBNull.Value Then
                                        Double.TryParse(CStr(ListReader(ResolveString("str084"))), counter)
                                    End If

                                    ' Twelve cells. IIf evaluates both arguments, so every column
                                    ' is read even when it holds DBNull. DBNull becomes "", except
                                    ' in two columns: str079 gets the resolved str154 text, and
                                    ' str046 gives _icon when present and Nothing when not. The
                                    ' raw str046 value also becomes the trailing string argument,
                                    ' or "" when it is DBNull.
                                    loader.AddRow({IIf(ListReader(ResolveString("str288")) Is DBNull.Value, "", ListReader(ResolveString("str288"))), IIf(ListReader(ResolveString("str413")) Is DBNull.Value, "", ListReader(ResolveString("str413"))), IIf(ListReader(ResolveString("str414")) Is DBNull.Value, "", ListReader(ResolveString("str414"))), _
                                    IIf(ListReader(ResolveString("str289")) Is DBNull.Value, "", ListReader(ResolveString("str289"))), IIf(ListReader(ResolveString("str415")) Is DBNull.Value, "", ListReader(ResolveString("str415"))), IIf(ListReader(ResolveString("str416")) Is DBNull.Value, "", ListReader(ResolveString("str416"))), _
                                    IIf(ListReader(ResolveString("str079")) Is DBNull.Value, ResolveString("str154"), ListReader(ResolveString("str079"))), _
                                    IIf(ListReader(ResolveString("str084")) Is DBNull.Value, "", ListReader(ResolveString("str084"))), _
                                    IIf(ListReader(ResolveString("str092")) Is DBNull.Value, "", ListReader(ResolveString("str092"))), _
                                    IIf(ListReader(ResolveString("str091")) Is DBNull.Value, "", ListReader(ResolveString("str091"))), _
                                    IIf(ListReader(ResolveString("str046")) Is DBNull.Value, Nothing, _icon), _
                                    IIf(ListReader(ResolveString("str110")) Is DBNull.Value, "", ListReader(ResolveString("str110")))},
                                    False, False, False, CStr(IIf(ListReader(ResolveString("str046")) Is DBNull.Value, "", ListReader(ResolveString("str046")))))
                                    IterationCount = IterationCount + 1
                                    ' Long divided by Long with / gives a Double, and CInt rounds
                                    ' half to even: 3 of 8 rows is 37.5 and reports 38, while 1 of
                                    ' 8 is 12.5 and reports 12.
                                    Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt(IterationCount / _NoOfRows * 100))

                                    ' Cancel is polled after each row, so the row just added stays
                                    ' in the loader.
                                    If (Me.processStatusUpdater.IsCancelRequested) Then
                                        ReadSuccess = False
                                        Exit While
                                    End If
                                End While


                            Catch ex As Exception
                                ' The error is written to the log and also shown in a message box
                                ' owned by the updater's UI, titled with the loader's ProcessText.
                                ReadSuccess = False
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str488"), {ResolveString("str184"), ex.Message})
                                MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                            Finally
                                ' OnEndPage runs for every page that was begun, including one that
                                ' threw or was cancelled.
                                loader.OnEndPage()
                            End Try
                        End While
                    Else

                        ' One pass bounded by the counted total; if the list query returns fewer
                        ' rows, Read returning False ends the loop first.
                        While _NoOfRows > IterationCount AndAlso ListReader.Read()


                            Dim time As Double
                            Dim counter As Double

                            time = 0.0
                            counter = 0.0

                            If ListReader(ResolveString("str079")) IsNot DBNull.Value Then
                                Double.TryParse(CStr(ListReader(ResolveString("str079"))), time)
                            End If

                            If ListReader(ResolveString("str084")) IsNot DBNull.Value Then
                                Double.TryParse(CStr(ListReader(ResolveString("str084"))), counter)
                            End If

                            ' Thirteen cells, starting with the str289 column, which appears again
                            ' in fifth place. Otherwise the cells get the same DBNull
                            ' substitutions as the paged branch.
                            loader.AddRow({IIf(ListReader(ResolveString("str289")) Is DBNull.Value, "", ListReader(ResolveString("str289"))), IIf(ListReader(ResolveString("str288")) Is DBNull.Value, "", ListReader(ResolveString("str288"))), IIf(ListReader(ResolveString("str413")) Is DBNull.Value, "", ListReader(ResolveString("str413"))), _
                                    IIf(ListReader(ResolveString("str414")) Is DBNull.Value, "", ListReader(ResolveString("str414"))), IIf(ListReader(ResolveString("str289")) Is DBNull.Value, "", ListReader(ResolveString("str289"))), IIf(ListReader(ResolveString("str415")) Is DBNull.Value, "", ListReader(ResolveString("str415"))), IIf(ListReader(ResolveString("str416")) Is DBNull.Value, "", ListReader(ResolveString("str416"))), _
                                    IIf(ListReader(ResolveString("str079")) Is DBNull.Value, ResolveString("str154"), ListReader(ResolveString("str079"))), _
                                    IIf(ListReader(ResolveString("str084")) Is DBNull.Value, "", ListReader(ResolveString("str084"))), _
                                    IIf(ListReader(ResolveString("str092")) Is DBNull.Value, "", ListReader(ResolveString("str092"))), _
                                    IIf(ListReader(ResolveString("str091")) Is DBNull.Value, "", ListReader(ResolveString("str091"))), IIf(ListReader(ResolveString("str046")) Is DBNull.Value, Nothing, _icon), IIf(ListReader(ResolveString("str110")) Is DBNull.Value, "", ListReader(ResolveString("str110")))},
                                    False, False, False, CStr(IIf(ListReader(ResolveString("str046")) Is DBNull.Value, "", ListReader(ResolveString("str046")))))
                            IterationCount = IterationCount + 1
                            Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt(IterationCount / _NoOfRows * 100))
                            ' A cancel here only leaves this loop; ReadSuccess is left as it is
                            ' because there is no outer page loop to stop.
                            If (Me.processStatusUpdater.IsCancelRequested) Then
                                Exit While
                            End If
                        End While

                    End If
                Else
                    ' Two cells with the message in the second, unlike the single-cell
                    ' placeholders of the other two loaders.
                    loader.AddRow({"", ResolveString("str251")}, False, False, False, "")
                End If
                ' Progress is set to 100 even after a cancel or a caught page error; only an
                ' exception reaching the outer Catch skips it.
                Me.processStatusUpdater.OnProcessStatusUpdate(ResolveString("str455"), 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str488"), {ResolveString("str184"), ex.Message})
            Finally
                ' OnEnd runs whether or not anything above threw, and before the reader and
                ' connection are closed.
                loader.OnEnd()
                ' The reader is closed before the connection it reads from.
                If (ListReader IsNot Nothing) Then
                    If Not ListReader.IsClosed Then
                        ListReader.Close()
                    End If
                    ListReader = Nothing
                End If
                ' The connection is still Nothing if building the connection string or
                ' constructing it threw, so it is checked before closing and disposing.
                If (ActivitylogConnection IsNot Nothing) Then
                    If (ActivitylogConnection.State <> ConnectionState.Closed) Then
                        ActivitylogConnection.Close()
                    End If
                    ActivitylogConnection.Dispose()
                    ActivitylogConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Fills the loader from the ignored-files records, page by page for any loader type. It
        ''' has the same two-phase shape as LoadErrorsActivityLog, but no filter flags, no toolbar
        ''' counts and its own log key.
        ''' </summary>
        Private Sub LoadIgnoredFilesActivityLog(ByVal loader As IActivityHandler)
            Dim ActivitylogConnection As OleDbConnection, CountCommand As OleDbCommand, NoOfRows As Long = 0, ListCommand As OleDbCommand = Nothing, ListReader As OleDbDataReader = Nothing, ReadSuccess As Boolean = False
            Dim strBuilder As StringBuilder
            Dim password As String = ResolveString("str016")
            Try
                ' Opens the log file formed with str011; LoadOverwrittenFilesActivityLog opens the
                ' same file and differs in its queries and messages.
                strBuilder = New StringBuilder(Pelvera.XPlica.FileInfoFetcher.GenerateConnectionString(ActivityLogPath & ResolveString("str011"), password))
                ActivitylogConnection = New OleDbConnection(strBuilder.ToString)
                ActivitylogConnection.Open()
                NoOfRows = 0
                CountCommand = New OleDbCommand
                CountCommand.Connection = ActivitylogConnection
                CountCommand.CommandText = ResolveString("str012")
                NoOfRows = Convert.ToInt64(CountCommand.ExecuteScalar())
                ' The list query is separate from the count query, so the loader's TotalRowCount
                ' reflects the count, not the number of rows the reader returns.
                ListCommand = New OleDbCommand(ResolveString("str013"), ActivitylogConnection)
                ListReader = ListCommand.ExecuteReader()
                ' As in the errors loader, this becomes True only once the reader exists.
                ReadSuccess = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str489"), {ResolveString("str200"), ex.Message})
            Finally
                If (CountCommand IsNot Nothing) Then
                    CountCommand.Dispose()
                    CountCommand = Nothing
                End If
                If (ListCommand IsNot Nothing) Then
                    ListCommand.Dispose()
                    ListCommand = Nothing
                End If
            End Try
            ' _NoOfRows starts as the total only for the guard below; inside each page it is
            ' replaced by PageRowCount.
            Dim IterationCount As Long = 0, _NoOfRows As Long = NoOfRows
            Try
                loader.TotalRowCount = NoOfRows
                loader.OnPrepare()
                Me.processStatusUpdater.CanCancel = True
                ' This tests the total, not the page size, so a zero total skips paging entirely
                ' and adds the placeholder row.
                If (ReadSuccess And _NoOfRows > 0 And ListReader IsNot Nothing) Then
                    ' The loader must lower TotalRowCount per page for this loop to end. A page
                    ' error or a cancel also ends it by clearing ReadSuccess.
                    While (loader.TotalRowCount > 0 And ReadSuccess)
                        Try
                            loader.OnBeginPage()
                            IterationCount = 0
                            ' If PageRowCount is 0, the inner loop adds nothing and the progress
                            ' division never runs for that page.
                            _NoOfRows = loader.PageRowCount
                            While (IterationCount < _NoOfRows AndAlso ListReader.Read())
                                Dim time As Double = 0.0
                                Dim counter As Double = 0.0
                                If ListReader(ResolveString("str079")) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(ListReader(ResolveString("str079"))), time)
                                End If

                                If ListReader(ResolveString("str084")) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(ListReader(ResolveString("str084"))), counter)
                                End If
                                ' Eleven cells, with no icon cell and "" as the trailing argument;
                                ' DBNull is handled as in the errors loader.
                                loader.AddRow({IIf(ListReader(ResolveString("str288")) Is DBNull.Value, "", ListReader(ResolveString("str288"))), IIf(ListReader(ResolveString("str413")) Is DBNull.Value, "", ListReader(ResolveString("str413"))), IIf(ListReader(ResolveString("str414")) Is DBNull.Value, "", ListReader(ResolveString("str414"))), _
                                    IIf(ListReader(ResolveString("str289")) Is DBNull.Value, "", ListReader(ResolveString("str289"))), IIf(ListReader(ResolveString("str415")) Is DBNull.Value, "", ListReader(ResolveString("str415"))), IIf(ListReader(ResolveString("str416")) Is DBNull.Value, "", ListReader(ResolveString("str416"))), _
                                    IIf(ListReader(ResolveString("str079")) Is DBNull.Value, ResolveString("str154"), ListReader(ResolveString("str079"))), _
                                    IIf(ListReader(ResolveString("str084")) Is DBNull.Value, "", ListReader(ResolveString("str084"))), _
                                    IIf(ListReader(ResolveString("str092")) Is DBNull.Value, "", ListReader(ResolveString("str092"))), _
                                    IIf(ListReader(ResolveString("str091")) Is DBNull.Value, "", ListReader(ResolveString("str091"))), IIf(ListReader(ResolveString("str110")) Is DBNull.Value, "", ListReader(ResolveString("str110")))},
                                    False, False, False, "")
                                IterationCount = IterationCount + 1
                                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt(IterationCount / _NoOfRows * 100))
                                If (Me.processStatusUpdater.IsCancelRequested) Then
                                    ' A cancel still lets the Finally call OnEndPage for the page
                                    ' in progress.
                                    ReadSuccess = False
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ' Any exception in AddRow, Read or the status update lands here, after
                            ' the rows added so far on this page have been kept.
                            ReadSuccess = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str489"), {ResolveString("str184"), ex.Message})
                            MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                        Finally
                            loader.OnEndPage()
                        End Try
                    End While
                Else
                    ' A single-cell placeholder, followed by the completion status below.
                    loader.AddRow({ResolveString("str303")}, False, False, False, "")
                End If
                Me.processStatusUpdater.OnProcessStatusUpdate(ResolveString("str304"), 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str489"), {ResolveString("str184"), ex.Message})
            Finally
                ' As in the errors loader, OnEnd runs before the reader and connection are closed.
                loader.OnEnd()
                If (ListReader IsNot Nothing) Then
                    If Not ListReader.IsClosed Then
                        ListReader.Close()
                    End If
                    ListReader = Nothing
                End If
                If (ActivitylogConnection IsNot Nothing) Then
                    If (ActivitylogConnection.State <> ConnectionState.Closed) Then
                        ActivitylogConnection.Close()
                    End If
                    ActivitylogConnection.Dispose()
                    ActivitylogConnection = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Fills the loader from the overwritten-files records in the same file as the
        ''' ignored-files loader, paging the same way. Only the count and list queries, the
        ''' placeholder and status texts, and the log key differ.
        ''' </summary>
        Private Sub LoadOverwrittenFilesActivityLog(ByVal loader As IActivityHandler)
            Dim ActivitylogConnection As OleDbConnection, CountCommand As OleDbCommand, NoOfRows As Long = 0, ListCommand As OleDbCommand = Nothing, ListReader As OleDbDataReader = Nothing, ReadSuccess As Boolean = False
            Dim strBuilder As StringBuilder
            Dim password As String = ResolveString("str016")
            Try
                strBuilder = New StringBuilder(Pelvera.XPlica.FileInfoFetcher.GenerateConnectionString(ActivityLogPath & ResolveString("str011"), password))
                ActivitylogConnection = New OleDbConnection(strBuilder.ToString)
                ActivitylogConnection.Open()
                NoOfRows = 0
                CountCommand = New OleDbCommand
                CountCommand.Connection = ActivitylogConnection
                ' The count and list queries here are str014 and str015, versus str012 and str013
                ' for ignored files.
                CountCommand.CommandText = ResolveString("str014")
                NoOfRows = Convert.ToInt64(CountCommand.ExecuteScalar())
                ListCommand = New OleDbCommand(ResolveString("str015"), ActivitylogConnection)
                ListReader = ListCommand.ExecuteReader()
                ' Set only when both queries succeeded, so a failed count query also leads to the
                ' placeholder row.
                ReadSuccess = True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str491"), {ResolveString("str200"), ex.Message})
            Finally
                If (CountCommand IsNot Nothing) Then
                    CountCommand.Dispose()
                    CountCommand = Nothing
                End If
                If (ListCommand IsNot Nothing) Then
                    ListCommand.Dispose()
                    ListCommand = Nothing
                End If
            End Try
            Dim IterationCount As Long = 0, _NoOfRows As Long = NoOfRows
            Try
                loader.TotalRowCount = NoOfRows
                loader.OnPrepare()
                Me.processStatusUpdater.CanCancel = True
                If (ReadSuccess And _NoOfRows > 0 And ListReader IsNot Nothing) Then
                    ' The loop ends when the loader lowers TotalRowCount to zero, a page throws
                    ' or the user cancels.
                    While (loader.TotalRowCount > 0 And ReadSuccess)
                        Try
                            loader.OnBeginPage()
                            IterationCount = 0
                            ' The page size is read from the loader each time a page begins, so
                            ' the loader can change it between pages.
                            _NoOfRows = loader.PageRowCount
                            While (IterationCount < _NoOfRows AndAlso ListReader.Read())
                                Dim time As Double = 0.0
                                Dim counter As Double = 0.0

                                If ListReader(ResolveString("str079")) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(ListReader(ResolveString("str079"))), time)
                                End If

                                If ListReader(ResolveString("str084")) IsNot DBNull.Value Then
                                    Double.TryParse(CStr(ListReader(ResolveString("str084"))), counter)
                                End If

                                ' Same eleven-cell order and DBNull handling as the ignored-files
                                ' loader.
                                loader.AddRow({IIf(ListReader(ResolveString("str288")) Is DBNull.Value, "", ListReader(ResolveString("str288"))), IIf(ListReader(ResolveString("str413")) Is DBNull.Value, "", ListReader(ResolveString("str413"))), IIf(ListReader(ResolveString("str414")) Is DBNull.Value, "", ListReader(ResolveString("str414"))), _
                                    IIf(ListReader(ResolveString("str289")) Is DBNull.Value, "", ListReader(ResolveString("str289"))), IIf(ListReader(ResolveString("str415")) Is DBNull.Value, "", ListReader(ResolveString("str415"))), IIf(ListReader(ResolveString("str416")) Is DBNull.Value, "", ListReader(ResolveString("str416"))), _
                                    IIf(ListReader(ResolveString("str079")) Is DBNull.Value, ResolveString("str154"), ListReader(ResolveString("str079"))), _
                                    IIf(ListReader(ResolveString("str084")) Is DBNull.Value, "", ListReader(ResolveString("str084"))), IIf(ListReader(ResolveString("str092")) Is DBNull.Value, "", ListReader(ResolveString("str092"))), _
                                    IIf(ListReader(ResolveString("str091")) Is DBNull.Value, "", ListReader(ResolveString("str091"))), IIf(ListReader(ResolveString("str110")) Is DBNull.Value, "", ListReader(ResolveString("str110")))},
                                    False, False, False, "")
                                IterationCount = IterationCount + 1
                                Me.processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt(IterationCount / _NoOfRows * 100))
                                If (Me.processStatusUpdater.IsCancelRequested) Then
                                    ReadSuccess = False
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ReadSuccess = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str491"), {ResolveString("str184"), ex.Message})
                            MessageBox.Show(Me.processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                        Finally
                            loader.OnEndPage()
                        End Try
                    End While
                Else
                    ' The placeholder row used when the first phase failed or the count was 0.
                    loader.AddRow({ResolveString("str305")}, False, False, False, "")
                End If
                Me.processStatusUpdater.OnProcessStatusUpdate(ResolveString("str306"), 100)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str491"), {ResolveString("str184"), ex.Message})
            Finally
                ' OnEnd and the cleanup run in the same order as in the other two loaders.
                loader.OnEnd()
                If (ListReader IsNot Nothing) Then
                    If Not ListReader.IsClosed Then
                        ListReader.Close()
                    End If
                    ListReader = Nothing
                End If
                If (ActivitylogConnection IsNot Nothing) Then
                    If (ActivitylogConnection.State <> ConnectionState.Closed) Then
                        ActivitylogConnection.Close()
                    End If
                    ActivitylogConnection.Dispose()
                    ActivitylogConnection = Nothing
                End If
            End Try
        End Sub

#End Region

#Region " Fields "

#End Region

#Region " Events "

        ''' <summary>
        ''' Makes the resolution-tip browser visible exactly when the tip toolbar button is checked.
        ''' </summary>
        Private Sub ShowResolutionTip_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If _detailedResolutionTipActivityFilterToolStripButton.Checked Then
                _detailedActivityResolutionTipBrowser.Visible = True
            Else
                _detailedActivityResolutionTipBrowser.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Shows or hides the columns str413, str414, str415 and str416 to match the advanced-view
        ''' button. ViewFilter_SelectedIndexChanged sets the same four columns, so whichever handler
        ''' ran last decides their visibility.
        ''' </summary>
        Private Sub ResultView_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' CType throws if ContentView holds some other kind of control, and the Catch logs
                ' it; a Nothing content view passes through and is skipped by the test below.
                Dim activityView As DataGridView = CType(_detailedActivityView.ContentView, DataGridView)
                ' The columns are looked up by name only when the grid has any columns; with none,
                ' the handler changes nothing.
                If activityView IsNot Nothing AndAlso activityView.Columns.Count > 0 Then
                    activityView.Columns(ResolveString("str413")).Visible = _detailedAdvancedViewActivityFilterToolStripButton.Checked
                    activityView.Columns(ResolveString("str414")).Visible = _detailedAdvancedViewActivityFilterToolStripButton.Checked
                    activityView.Columns(ResolveString("str415")).Visible = _detailedAdvancedViewActivityFilterToolStripButton.Checked
                    activityView.Columns(ResolveString("str416")).Visible = _detailedAdvancedViewActivityFilterToolStripButton.Checked
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str496"), ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Index 0 hides the four detail columns; any other index, including -1 when nothing is
        ''' selected, shows them.
        ''' </summary>
        Private Sub ViewFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim activityView As DataGridView = CType(_detailedActivityView.ContentView, DataGridView)
                ' Evaluated before the grid check, so the selection is read even when there is no
                ' grid to change.
                Dim isBasicView As Boolean = _detailedActivityViewFilterToolStripCombo.SelectedIndex = 0
                If activityView IsNot Nothing AndAlso activityView.Columns.Count > 0 Then
                    If isBasicView Then
                        activityView.Columns(ResolveString("str413")).Visible = False
                        activityView.Columns(ResolveString("str414")).Visible = False
                        activityView.Columns(ResolveString("str415")).Visible = False
                        activityView.Columns(ResolveString("str416")).Visible = False
                    Else
                        activityView.Columns(ResolveString("str413")).Visible = True
                        activityView.Columns(ResolveString("str414")).Visible = True
                        activityView.Columns(ResolveString("str415")).Visible = True
                        activityView.Columns(ResolveString("str416")).Visible = True
                    End If
                End If
            Catch ex As Exception
                ' Failures in either grid handler are logged under the same key and otherwise
                ' ignored; columns set before the failing one keep their new visibility.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResolveString("str234"), ResolveString("str496"), ex.Message)
            End Try
        End Sub


#End Region

    End Class

End Namespace
