' Fills a ReportBuilder with activity log rows read over OLE DB from a password-protected database
' under ActivityLogPath. Each method works in two phases. The first Try opens the connection, runs
' scalar count queries and opens a data reader. The second Try streams the reader's rows into the
' builder between OnPrepare and OnEnd. The first phase only logs its errors and leaves bRunning
' False, so the second phase writes a single placeholder row instead. The reader and connection
' opened in phase one are closed only in phase two's Finally, so the two blocks must stay in this
' order.
Imports System.Data.OleDb
Imports System.Text
Imports Pelvera.Windows.Application
Imports Pelvera.Exporting.Client
Imports Pelvera.Exporting
Imports ExportTemplateWizard.ReportStrings
Imports Contracts
Imports Logging

Namespace ActivityLogReports
Partial Public Class ActivityLogReport2
    Inherits ReportBase

    ''' <summary>
    ''' Writes the filtered activity rows. The two flags pick which of four query texts runs. Three
    ''' separate scalar queries supply the row total used for paging and the two counts shown in the
    ''' summary text boxes.
    ''' </summary>
    Private Sub FillFilteredReport(ByVal e As ReportBuilder, Optional ByVal bActivation As Boolean = True, Optional ByVal bDeActivation As Boolean = True)
        Dim Connection As OleDbConnection
        Dim Reader As OleDbDataReader
        Dim Command As OleDbCommand
        Dim lnRecordCount As Long
        Dim Command1 As OleDbCommand
        Dim Builder As StringBuilder
        Dim lnStartIndex As Long
        Dim lnPageSize As Long
        Dim lnTotalRecordCount As Long
        Dim strWhereClause As String
        Dim bRunning As Boolean = False
        strWhereClause = String.Empty
        Dim password As String = grw()
        Dim lnTotalDistictCount As Long
        Dim dValue As Double
        Dim dValueNoOfItems As Double
        Try
            ' The connection string joins the log path with gsm() and uses the password from
            ' grw(). A failure anywhere in this block jumps to the Catch with Connection or Reader
            ' possibly still Nothing.
            Builder = New StringBuilder(ConnectionStringBuilder.GenerateConnectionString(ActivityLogPath & gsm(), password))
            Connection = New OleDbConnection(Builder.ToString())
            Connection.Open()

            lnRecordCount = 0
            Command1 = New OleDbCommand
            Command1.Connection = Connection

            Command1.CommandText = gsn()
            ' lnRecordCount becomes the builder's TotalRowCount and the first page size below.
            lnRecordCount = Convert.ToInt64(Command1.ExecuteScalar())

            Command1.CommandText = gso()
            lnTotalRecordCount = Convert.ToInt64(Command1.ExecuteScalar())

            Command1.CommandText = gsp()
            lnTotalDistictCount = Convert.ToInt64(Command1.ExecuteScalar())
            ' The summary boxes show the two counts with gsq() and gsr() appended. These counts
            ' are only displayed and take no part in paging.
            txtTotalUsersCount.Text = lnTotalRecordCount & gsq()
            txtTotalComputersCount.Text = lnTotalDistictCount & gsr()
            ' The four branches cover every flag combination, so exactly one query text is chosen.
            ' For example, bActivation True with bDeActivation False selects gst().
            If bActivation And bDeActivation Then
                strWhereClause = gss()
            ElseIf bActivation And Not bDeActivation Then
                strWhereClause = gst()
            ElseIf Not bActivation And bDeActivation Then
                strWhereClause = gsu()
            ElseIf Not bActivation And Not bDeActivation Then
                strWhereClause = gsv()
            End If
            Command = New OleDbCommand(strWhereClause, Connection)
            Reader = Command.ExecuteReader
            ' Set last, so it is True only when the connection, all three counts and the reader
            ' all succeeded.
            bRunning = True
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(grn(), gsw(), New Object() {gsb(), ex.Message})
        Finally
            ' Only the commands are released here. Reader and Connection stay open for the row
            ' loop and are closed in the second block's Finally.
            If Not Command1 Is Nothing Then
                Command1.Dispose()
                Command1 = Nothing
            End If
            If Not Command Is Nothing Then
                Command.Dispose()
                Command = Nothing
            End If

        End Try
        lnStartIndex = 0
        ' Page size starts as the full record count. The paged branch replaces it with
        ' e.PageRowCount for each page, while the unpaged branch reads at most lnRecordCount rows.
        lnPageSize = lnRecordCount
        Try
            e.TotalRowCount = lnRecordCount
            e.OnPrepare()
            ReportHost.__nf0af8cc65dc0498c2851cd99(True)
            ' With And rather than AndAlso, all three tests are evaluated. A failed open leaves
            ' bRunning False and takes the placeholder branch, so the builder still gets
            ' OnPrepare, one row and OnEnd.
            If bRunning And lnPageSize > 0 And Not Reader Is Nothing Then ' if bRunning And Page Size is >0 And Record found then proceed
                If TypeOf e Is PagedReportDataWriter Then
                    ' The loop never changes TotalRowCount itself. It ends when bRunning is
                    ' cleared by a cancel or a page error, or when TotalRowCount reaches zero.
                    While e.TotalRowCount > 0 And bRunning
                        Try
                            e.OnBeginPage()
                            lnStartIndex = 0
                            lnPageSize = e.PageRowCount
                            ' AndAlso stops Reader.Read from consuming a row once the page is
                            ' full, so that row opens the next page instead of being skipped.
                            While (lnStartIndex < lnPageSize) AndAlso Reader.Read
                                dValue = 0
                                dValueNoOfItems = 0
                                If Not Reader(gsc()) Is DBNull.Value Then
                                    Double.TryParse(Reader(gsc()), dValue)
                                End If
                                If Not Reader(gsd()) Is DBNull.Value Then
                                    Double.TryParse(Reader(gsd()), dValueNoOfItems)
                                End If
                                ' Each DBNull cell becomes an empty string, except the gsc()
                                ' column, which falls back to fhx(). The eleven cells are passed
                                ' in this fixed column order.
                                e.AddRow(New Object() {IIf(Reader(Е()) Is DBNull.Value, "", Reader(Е())), IIf(Reader(grp()) Is DBNull.Value, "", Reader(grp())), IIf(Reader(grq()) Is DBNull.Value, "", Reader(grq())), IIf(Reader(ы()) Is DBNull.Value, "", Reader(ы())), IIf(Reader(grr()) Is DBNull.Value, "", Reader(grr())), IIf(Reader(grs()) Is DBNull.Value, "", Reader(grs())), IIf(Reader(gsc()) Is DBNull.Value, fhx(), Reader(gsc())), IIf(Reader(gsd()) Is DBNull.Value, "", Reader(gsd())), IIf(Reader(fap()) Is DBNull.Value, "", Reader(fap())), IIf(Reader(fat()) Is DBNull.Value, "", Reader(fat())), IIf(Reader(gpi()) Is DBNull.Value, "", Reader(gpi()))}, False, False, False)
                                lnStartIndex = lnStartIndex + 1
                                ' VB's / divides as Double, so progress is the percentage of the
                                ' current page. For example, row 25 of a 100-row page reports
                                ' 25.0.
                                ReportHost.ShowStatusText(e.ProcessText, lnStartIndex / lnPageSize * 100)
                                ' Cancelling leaves this page's row loop and clears bRunning, so
                                ' the outer loop starts no further page.
                                If ReportHost.CancelRequested() Then
                                    bRunning = False
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ' An error inside a page clears bRunning so no further page starts.
                            ' The Finally still closes the page with OnEndPage.
                            bRunning = False
                            LogService.GetErrorLogWriter().WriteToLog(grn(), gsw(), New Object() {gse(), ex.Message})
                            MessageBox.Show(ReportHost.StatusWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            e.OnEndPage()
                        End Try
                    End While
                Else
                    ' Non-paged writers get a single pass bounded by lnRecordCount, with no
                    ' OnBeginPage or OnEndPage calls. A cancel simply leaves this loop.
                    While (lnStartIndex < lnPageSize) AndAlso Reader.Read
                        dValue = 0
                        dValueNoOfItems = 0
                        If Not Reader(gsc()) Is DBNull.Value Then
                            Double.TryParse(Reader(gsc()), dValue)
                        End If
                        If Not Reader(gsd()) Is DBNull.Value Then
                            Double.TryParse(Reader(gsd()), dValueNoOfItems)
                        End If
                        ' This row begins with an extra ы() cell ahead of the column order used by
                        ' the paged branch, giving twelve cells.
                        e.AddRow(New Object() {IIf(Reader(ы()) Is DBNull.Value, "", Reader(ы())), IIf(Reader(Е()) Is DBNull.Value, "", Reader(Е())), IIf(Reader(grp()) Is DBNull.Value, "", Reader(grp())), IIf(Reader(grq()) Is DBNull.Value, "", Reader(grq())), IIf(Reader(ы()) Is DBNull.Value, "", Reader(ы())), IIf(Reader(grr()) Is DBNull.Value, "", Reader(grr())), IIf(Reader(grs()) Is DBNull.Value, "", Reader(grs())), IIf(Reader(gsc()) Is DBNull.Value, fhx(), Reader(gsc())), IIf(Reader(gsd()) Is DBNull.Value, "", Reader(gsd())), IIf(Reader(fap()) Is DBNull.Value, "", Reader(fap())), IIf(Reader(fat()) Is DBNull.Value, "", Reader(fat())), IIf(Reader(gpi()) Is DBNull.Value, "", Reader(gpi()))}, False, False, False)
                        lnStartIndex = lnStartIndex + 1
                        ReportHost.ShowStatusText(e.ProcessText, lnStartIndex / lnPageSize * 100)
                        If ReportHost.CancelRequested() Then
                            Exit While
                        End If
                    End While
                End If
            Else
                e.AddRow(New Object() {"", gsx()}, False, False, False) ' if no record found set default text in Name and Value
            End If
            ' Reached after normal completion and after a cancel or a caught page error, since
            ' none of these throw out of the loop.
            ReportHost.ShowStatusText(grk(), 100)
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(grn(), gsw(), New Object() {gse(), ex.Message})
        Finally
            ' OnEnd runs on every path, including after a logged error, so the builder is finished
            ' before the reader and connection are closed.
            e.OnEnd()
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then
                    Reader.Close()
                End If
                Reader = Nothing
            End If
            If Not Connection Is Nothing Then
                ' The state check avoids closing a connection that never opened. Dispose follows
                ' either way.
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                End If
                Connection.Dispose()
                Connection = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same two-phase flow as FillFilteredReport but without filter flags. gsh() gives
    ''' the row total and gsi() the rows. The paged loop is used whatever the builder type, so
    ''' OnBeginPage and PageRowCount are called on any writer passed in.
    ''' </summary>
    Private Sub FillAllActivityRows(ByVal e As ReportBuilder)
        Dim Connection As OleDbConnection
        Dim Command As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim Command1 As OleDbCommand
        Dim lnTotalCount As Long
        Dim Builder As StringBuilder
        Dim lnStartIndex As Long
        Dim lnPageSize As Long
        Dim bRunning As Boolean = False
        Dim password As String = grw()
        Dim dValue As Double
        Dim dValueNoOfItems As Double

        Try
            Builder = New StringBuilder(ConnectionStringBuilder.GenerateConnectionString(ActivityLogPath & grx(), password))
            Connection = New OleDbConnection(Builder.ToString())
            Connection.Open()
            lnTotalCount = 0
            Command1 = New OleDbCommand
            Command1.Connection = Connection
            ' Only one count is needed here, and no summary text boxes are updated.
            Command1.CommandText = gsh()
            lnTotalCount = Convert.ToInt64(Command1.ExecuteScalar())
            Command = New OleDbCommand(gsi(), Connection)
            Reader = Command.ExecuteReader
            ' As in the filtered method, bRunning stays False unless the count and the reader both
            ' succeed, which routes any failure to the placeholder row below.
            bRunning = True
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(grn(), gsj(), New Object() {gsb(), ex.Message})
        Finally
            If Not Command1 Is Nothing Then
                Command1.Dispose()
                Command1 = Nothing
            End If
            If Not Command Is Nothing Then
                Command.Dispose()
                Command = Nothing
            End If

        End Try
        lnStartIndex = 0
        ' The total count doubles as the initial page size, so a zero total skips straight to the
        ' placeholder row.
        lnPageSize = lnTotalCount
        Try
            e.TotalRowCount = lnTotalCount
            e.OnPrepare()
            ReportHost.__nf0af8cc65dc0498c2851cd99(True)
            If bRunning And lnPageSize > 0 And Not Reader Is Nothing Then ' if bRunning And Page Size is >0 And Record found then proceed
                ' Only a cancel, a page error or TotalRowCount reaching zero ends this loop,
                ' because running out of reader rows only ends the inner loop.
                While e.TotalRowCount > 0 And bRunning
                    Try
                        e.OnBeginPage()
                        lnStartIndex = 0
                        lnPageSize = e.PageRowCount
                        ' The page limit is tested before Reader.Read, so a full page leaves the
                        ' next row unread for the following page.
                        While (lnStartIndex < lnPageSize) AndAlso Reader.Read
                            dValue = 0
                            dValueNoOfItems = 0
                            If Not Reader(gsc()) Is DBNull.Value Then
                                Double.TryParse(Reader(gsc()), dValue)
                            End If
                            If Not Reader(gsd()) Is DBNull.Value Then
                                Double.TryParse(Reader(gsd()), dValueNoOfItems)
                            End If
                            e.AddRow(New Object() {IIf(Reader(Е()) Is DBNull.Value, "", Reader(Е())), IIf(Reader(grp()) Is DBNull.Value, "", Reader(grp())), IIf(Reader(grq()) Is DBNull.Value, "", Reader(grq())), IIf(Reader(ы()) Is DBNull.Value, "", Reader(ы())), IIf(Reader(grr()) Is DBNull.Value, "", Reader(grr())), IIf(Reader(grs()) Is DBNull.Value, "", Reader(grs())), IIf(Reader(gsc()) Is DBNull.Value, fhx(), Reader(gsc())), IIf(Reader(gsd()) Is DBNull.Value, "", Reader(gsd())), IIf(Reader(fap()) Is DBNull.Value, "", Reader(fap())), IIf(Reader(fat()) Is DBNull.Value, "", Reader(fat())), IIf(Reader(gpi()) Is DBNull.Value, "", Reader(gpi()))}, False, False, False)
                            lnStartIndex = lnStartIndex + 1
                            ' Progress is the share of the current page; a 50-row page at row 10
                            ' reports 20.0.
                            ReportHost.ShowStatusText(e.ProcessText, lnStartIndex / lnPageSize * 100)
                            If ReportHost.CancelRequested() Then
                                bRunning = False
                                Exit While
                            End If
                        End While
                    Catch ex As Exception
                        ' Clearing bRunning here stops further pages after the error is logged and
                        ' shown against the status window.
                        bRunning = False
                        LogService.GetErrorLogWriter().WriteToLog(grn(), gsj(), New Object() {gse(), ex.Message})
                        MessageBox.Show(ReportHost.StatusWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        e.OnEndPage()
                    End Try
                End While
            Else
                ' This placeholder row has a single cell, unlike the two-cell row of the filtered
                ' report.
                e.AddRow(New Object() {gsk()}, False, False, False) ' if no record found set default text in values
            End If
            ReportHost.ShowStatusText(gsl(), 100)
        Catch ex As Exception
            LogService.GetErrorLogWriter().WriteToLog(grn(), gsj(), New Object() {gse(), ex.Message})
        Finally
            ' Runs even when the connection never opened, so OnEnd and the cleanup below cannot be
            ' skipped.
            e.OnEnd()
            If Not Reader Is Nothing Then
                If Not Reader.IsClosed Then
                    Reader.Close()
                End If
                Reader = Nothing
            End If
            If Not Connection Is Nothing Then
                ' Closed only if open, then disposed in every case, mirroring the filtered
                ' method's cleanup.
                If Connection.State <> ConnectionState.Closed Then
                    Connection.Close()
                End If
                Connection.Dispose()
                Connection = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
