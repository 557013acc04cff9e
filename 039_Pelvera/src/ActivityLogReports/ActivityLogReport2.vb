' Builds an activity-log report from an OLE DB database located under ActivityLogPath and streams
' its rows into a ReportBuilder. FillReport opens a connection, reads a total row count and four
' category counts into labels, and composes a filtered query from the show flags. It then feeds
' each record to the builder, page by page for a DetailReportBuilder or in one pass otherwise,
' reporting percentage progress and honouring cancellation. The reader and connection opened in
' the first Try stay open across both Try blocks and are released only in the final Finally.
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms
Imports ResourceStrings

Namespace ActivityLogReports
Partial Public Class ActivityLogReport2

    Inherits Contracts.ReportBase
    ''' <summary>
    ''' Each show flag that is True adds one filter clause to the base query, so all four True
    ''' returns every category and all False runs the base query unfiltered. If any step of the
    ''' setup fails, isOK stays False and the report is still ended, with a single placeholder row.
    ''' </summary>
    Private Sub FillReport(ByVal progress As ReportBuilder, Optional ByVal showsuccess As Boolean = True, Optional ByVal showfail As Boolean = True, Optional ByVal showsuspend As Boolean = True, Optional ByVal showwarning As Boolean = True)
        Dim _Con As OleDbConnection
        Dim _Reader As OleDbDataReader
        Dim _Command As OleDbCommand
        Dim _RowCount As Long
        Dim _CountCmd As OleDbCommand
        Dim activitylogquery As StringBuilder
        Dim _Count As Long
        Dim isOK As Boolean = False
        Dim counter As Integer = 0
        ' Provider text passed to the connection-string generator together with the database path
        ' built from ActivityLogPath.
        Dim providerText As String = ReportStrings.gsy()
        Dim _query As String = ""
        Dim redValue As Double
        Dim greenValue As Double
        Dim blueValue As Double
        Try
            ' Create the connection object
            activitylogquery = New StringBuilder(Contracts.ConnectionStringBuilder.GenerateConnectionString(String.Concat(ActivityLogPath, ReportStrings.grx()), providerText))
            _Con = New OleDbConnection(activitylogquery.ToString)
            ' open the connection
            _Con.Open()

            ' get the row count
            _RowCount = 0
            ' One command object is reused for all five scalar queries by swapping CommandText, so
            ' only one command needs disposing.
            _CountCmd = New OleDbCommand
            _CountCmd.Connection = _Con

            _CountCmd.CommandText = ReportStrings.gsz()
            ' The total row count later bounds the non-paged loop and becomes
            ' progress.TotalRowCount; zero here skips straight to the placeholder row.
            _RowCount = Convert.ToInt64(_CountCmd.ExecuteScalar)
            ' Get the installed, skipped, upgrade and repair count
            _CountCmd.CommandText = ReportStrings.gta()
            _Count = Convert.ToInt64(_CountCmd.ExecuteScalar)

            _CountCmd.CommandText = ReportStrings.gtb()
            Dim skip As Long = Convert.ToInt64(_CountCmd.ExecuteScalar)
            _CountCmd.CommandText = ReportStrings.gtc()
            Dim upgrade As Long = Convert.ToInt64(_CountCmd.ExecuteScalar)
            _CountCmd.CommandText = ReportStrings.gtd()
            Dim repair As Long = Convert.ToInt64(_CountCmd.ExecuteScalar)
            ' Each label shows its count followed by a fixed resource suffix.
            brp.Text = _Count & ReportStrings.gsq()
            mcRrlZ.Text = upgrade & ReportStrings.gte()
            lblSkippedCount.Text = skip & ReportStrings.gsr()
            brq.Text = repair & ReportStrings.gtf()
            Dim faile_update As String = String.Empty
            Dim sucess_update As String = String.Empty
            Dim suspand_update As String = String.Empty
            Dim warningupdate As String = String.Empty
            ' A cleared flag leaves its clause empty, and the IsNullOrEmpty checks below then skip
            ' it.
            If showfail Then
                faile_update = ReportStrings.gtg()
            Else
                faile_update = ""
            End If
            If showsuccess Then
                sucess_update = ReportStrings.gth()
            Else
                sucess_update = ""
            End If
            If showsuspend Then
                suspand_update = ReportStrings.gti()
            Else
                suspand_update = ""
            End If
            If showwarning Then
                warningupdate = ReportStrings.gtj()
            Else
                warningupdate = ""
            End If

            ' Clauses are appended in the fixed order fail, success, suspend, warning, each
            ' preceded by the same separator. For example, with only showfail and showwarning set
            ' the query is gtk & gtl & gtg & gtl & gtj.
            _query = ReportStrings.gtk()
            If Not String.IsNullOrEmpty(faile_update) Then
                _query = _query & ReportStrings.gtl() & faile_update
            End If
            If Not String.IsNullOrEmpty(sucess_update) Then
                _query = _query & ReportStrings.gtl() & sucess_update
            End If
            If Not String.IsNullOrEmpty(suspand_update) Then
                _query = _query & ReportStrings.gtl() & suspand_update
            End If
            If Not String.IsNullOrEmpty(warningupdate) Then
                _query = _query & ReportStrings.gtl() & warningupdate
            End If

            _Command = New OleDbCommand(_query, _Con)

            ' execute the query to get the data
            _Reader = _Command.ExecuteReader()

            ' Set only after the reader opens, so any exception above leaves isOK False and the
            ' data loops are skipped.
            isOK = True
        Catch ex As Exception
            Logging.LogService.GetErrorLogWriter().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), ReportStrings.gsb(), ex.Message)
        Finally
            ' Only the commands are disposed here; the reader and connection must stay open for
            ' the row loops that follow.
            If _CountCmd IsNot Nothing Then
                _CountCmd.Dispose()
                _CountCmd = Nothing
            End If
            If _Command IsNot Nothing Then
                _Command.Dispose()
                _Command = Nothing
            End If
        End Try
        If Dlrqs.Checked Then
            reportBrowser.Visible = True
        End If
        Dim i As Long, j As Long
        i = 0
        ' j starts as the total row count; in the non-paged branch it caps how many rows are read.
        j = _RowCount
        Try
            ' The builder is told the total before OnPrepare so it can size its output.
            progress.TotalRowCount = _RowCount

            progress.OnPrepare()
            ReportHost.__nf0af8cc65dc0498c2851cd99(True)
            ' Rows are read only when setup succeeded, the count was positive and a reader exists;
            ' otherwise the Else branch adds one placeholder row.
            If isOK And j > 0 And Not _Reader Is Nothing Then
                Dim translationflag As Integer = 0
                If TypeOf progress Is DetailReportBuilder Then
                    ' Paged mode repeats page by page until progress.TotalRowCount drops to zero,
                    ' an error clears isOK, or cancellation is requested.
                    While (progress.TotalRowCount > 0 And isOK)
                        Try
                            progress.OnBeginPage()
                            i = 0
                            ' Within a page j becomes the page size, so the percentage shown below
                            ' is progress through the current page rather than the whole report.
                            j = progress.PageRowCount
                            While (i < j AndAlso _Reader.Read())
                                ' Colour values are reset per row so a null or unparsable column
                                ' yields 0 instead of the previous row's value.
                                redValue = 0
                                greenValue = 0
                                blueValue = 0
                                If _Reader.Item(ReportStrings.gsc()) IsNot System.DBNull.Value Then
                                    Double.TryParse(_Reader.Item(ReportStrings.gsc()), redValue)
                                End If
                                If _Reader.Item(ReportStrings.gsd()) IsNot System.DBNull.Value Then
                                    Double.TryParse(_Reader.Item(ReportStrings.gsd()), greenValue)
                                End If
                                If _Reader.Item(ReportStrings.fbb()) IsNot System.DBNull.Value Then
                                    Double.TryParse(_Reader.Item(ReportStrings.fbb()), blueValue)
                                End If
                                ' Twelve values are passed with nulls mapped to empty strings,
                                ' except the gsc column, which falls back to ReportStrings.fhx().
                                ' Only blueValue is passed as a parsed number.
                                progress.AddRow(New Object() {IIf(_Reader.Item(ReportStrings.Е()) Is DBNull.Value, "", _Reader.Item(ReportStrings.Е())), IIf(_Reader.Item(ReportStrings.grp()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grp())), IIf(_Reader.Item(ReportStrings.grq()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grq())), IIf(_Reader.Item(ReportStrings.ы()) Is DBNull.Value, "", _Reader.Item(ReportStrings.ы())), IIf(_Reader.Item(ReportStrings.grr()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grr())), IIf(_Reader.Item(ReportStrings.grs()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grs())), IIf(_Reader.Item(ReportStrings.gsc()) Is DBNull.Value, ReportStrings.fhx(), _Reader.Item(ReportStrings.gsc())), IIf(_Reader.Item(ReportStrings.gsd()) Is DBNull.Value, "", _Reader.Item(ReportStrings.gsd())), blueValue, IIf(_Reader.Item(ReportStrings.fap()) Is DBNull.Value, "", _Reader.Item(ReportStrings.fap())), IIf(_Reader.Item(ReportStrings.fat()) Is DBNull.Value, "", _Reader.Item(ReportStrings.fat())), IIf(_Reader.Item(ReportStrings.gpi()) Is DBNull.Value, "", _Reader.Item(ReportStrings.gpi()))}, False, False, False)
                                i = i + 1
                                ' Percent = CInt(i / j * 100); with i = 25 and j = 200 this is
                                ' CInt(12.5), which rounds to even and gives 12.
                                ReportHost.ShowStatusText(progress.ProcessText, CInt(i / j * 100))
                                If ReportHost.CancelRequested() Then
                                    Exit While
                                End If
                            End While
                        Catch ex As Exception
                            ' An error stops the outer loop after this page, and the Finally still
                            ' closes the page with OnEndPage.
                            isOK = False
                            Logging.LogService.GetErrorLogWriter().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), ReportStrings.gtn(), ex.Message)
                            MessageBox.Show(ReportHost.StatusWindow(), ex.Message, progress.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                        Finally
                            progress.OnEndPage()
                        End Try
                        ' Checked again here so a cancel inside the page also ends the outer page
                        ' loop.
                        If ReportHost.CancelRequested() Then
                            Exit While
                        End If
                    End While

                Else

                    ' Single pass: reads until the reader is exhausted, j rows have been added, or
                    ' cancellation is requested.
                    Do While (i < j AndAlso _Reader.Read())
                        redValue = 0
                        greenValue = 0
                        blueValue = 0
                        If _Reader.Item(ReportStrings.gsc()) IsNot System.DBNull.Value Then
                            Double.TryParse(_Reader.Item(ReportStrings.gsc()), redValue)
                        End If
                        If _Reader.Item(ReportStrings.gsd()) IsNot System.DBNull.Value Then
                            Double.TryParse(_Reader.Item(ReportStrings.gsd()), greenValue)
                        End If
                        If _Reader.Item(ReportStrings.fbb()) IsNot System.DBNull.Value Then
                            Double.TryParse(_Reader.Item(ReportStrings.fbb()), blueValue)
                        End If
                        ' Reset per row; a null or unparsable translation column leaves 0, so the
                        ' last AddRow flag is True only when the column parses to -5.
                        translationflag = 0
                        If _Reader.Item(ReportStrings.gto()) IsNot System.DBNull.Value Then
                            Integer.TryParse(_Reader.Item(ReportStrings.gto()), translationflag)
                        End If
                        ' Unlike the paged branch, this array has thirteen values, with the ы()
                        ' column both first and fifth, and it passes the translation flag as its
                        ' last argument.
                        progress.AddRow(New Object() {IIf(_Reader.Item(ReportStrings.ы()) Is DBNull.Value, "", _Reader.Item(ReportStrings.ы())), IIf(_Reader.Item(ReportStrings.Е()) Is DBNull.Value, "", _Reader.Item(ReportStrings.Е())), IIf(_Reader.Item(ReportStrings.grp()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grp())), IIf(_Reader.Item(ReportStrings.grq()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grq())), IIf(_Reader.Item(ReportStrings.ы()) Is DBNull.Value, "", _Reader.Item(ReportStrings.ы())), IIf(_Reader.Item(ReportStrings.grr()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grr())), IIf(_Reader.Item(ReportStrings.grs()) Is DBNull.Value, "", _Reader.Item(ReportStrings.grs())), IIf(_Reader.Item(ReportStrings.gsc()) Is DBNull.Value, ReportStrings.fhx(), _Reader.Item(ReportStrings.gsc())), IIf(_Reader.Item(ReportStrings.gsd()) Is DBNull.Value, "", _Reader.Item(ReportStrings.gsd())), blueValue, IIf(_Reader.Item(ReportStrings.fap()) Is DBNull.Value, "", _Reader.Item(ReportStrings.fap())), IIf(_Reader.Item(ReportStrings.fat()) Is DBNull.Value, "", _Reader.Item(ReportStrings.fat())), IIf(_Reader.Item(ReportStrings.gpi()) Is DBNull.Value, "", _Reader.Item(ReportStrings.gpi()))}, False, False, translationflag = -5)
                        i = i + 1
                        ReportHost.ShowStatusText(progress.ProcessText, CInt(i / j * 100))
                        If ReportHost.CancelRequested() Then
                            Exit Do
                        End If
                    Loop
                End If
            Else
                ' Placeholder row with an empty first cell and a resource message, used when setup
                ' failed or no rows were counted.
                progress.AddRow(New Object() {"", ReportStrings.gtp()}, False, False, False)
            End If
            ' Progress is forced to 100 whether the loops finished or were cancelled.
            ReportHost.ShowStatusText(progress.ProcessText, 100)
            progress.OnEnd()

        Catch ex As Exception
            ' Exceptions here are only logged, so OnEnd may be skipped when the failure came from
            ' the builder itself.
            Logging.LogService.GetErrorLogWriter().WriteToLog(ReportStrings.grn(), ReportStrings.gtm(), ReportStrings.gtq(), ReportStrings.gse(), ex.Message)

        Finally
            ' Runs in Finally, so this call happens whether the row loops completed, were
            ' cancelled or threw.
            Contracts.ComInterop.LockWindowPainting(IntPtr.Zero)
            ' close the data reader
            If (Not _Reader Is Nothing) Then
                ' The reader is closed before the connection, because an open reader holds the
                ' connection busy.
                If (Not _Reader.IsClosed) Then
                    _Reader.Close()
                End If
                _Reader = Nothing
            End If

            ' close the connection
            If (Not _Con Is Nothing) Then
                ' Close is skipped when the connection never opened, but Dispose still runs on
                ' every non-null connection.
                If (_Con.State <> ConnectionState.Closed) Then
                    _Con.Close()
                End If
                _Con.Dispose()
                _Con = Nothing
            End If
        End Try
    End Sub
End Class
End Namespace
