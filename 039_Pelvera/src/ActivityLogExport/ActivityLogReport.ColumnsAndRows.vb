' Builds an activity-log report from a database table and drives the Windows Forms grids that show
' and export it. FillReport opens an OleDb connection, counts the table's rows and then streams
' them in SNO, ID order into a ReportBuilder, either page by page or in one pass, updating a
' shared progress window and stopping on cancel. The event handlers toggle and sort columns on two
' grids: the user-property viewer and the header/footer viewer. The row helpers at the end build
' DataGridViewRow objects on the calling thread and hand the actual grid change to the grid's own
' thread through Invoke.
Imports System.Data.OleDb
Imports ExportWizard

Namespace ActivityLogExport
Partial Public Class ActivityLogReport
    Inherits AppHost.ExportTaskBase

#Region "DB Methods"
    ''' <summary>
    ''' Runs in two phases. Phase one opens the connection, reads the row count and opens a reader;
    ''' phase two feeds rows to xReport. The reader and connection are shared by both phases and are
    ''' released only in the last Finally, so they must stay open between them. xHeader and xFooter
    ''' are not read in this method.
    ''' </summary>
    Private Sub FillReport(ByVal xReport As ReportBuilder, Optional ByVal xHeader As Boolean = True, Optional ByVal xFooter As Boolean = True)
        Dim xConnection As OleDbConnection = Nothing
        Dim xReportData As OleDbDataReader = Nothing
        Dim xCmd As OleDbCommand = Nothing
        Dim xTotalCount As Long = 0
        Dim xCmdTot As OleDbCommand = Nothing
        Dim xTestResults As System.Text.StringBuilder
        Dim xPageRecords As Long
        Dim xRowCount As Long
        Dim xSql As String
        Dim xbContainsData As Boolean = False
        Dim xConnectionKey As String = Strings2.hha()
        Dim xIndex As Integer

        xSql = ""

        '1. Read data from database
        '-----------------------
        Try
            ' ActivityLogPath is joined with a suffix before the connection string is built, so
            ' the path alone is not the full file name.
            xTestResults = New System.Text.StringBuilder(AppHost.ConnectionBuilder.BuildConnectionString(ActivityLogPath & Strings2.µΦ(), xConnectionKey))
            xConnection = New OleDbConnection(xTestResults.ToString)
            xConnection.Open()

            ' The count is taken before the reader opens and caps how many rows the unpaged branch
            ' reads. For example, with 12 rows counted and 13 present when reading starts, only 12
            ' are written.
            xTotalCount = 0
            xCmdTot = New OleDbCommand()
            xCmdTot.Connection = xConnection
            xCmdTot.CommandText = "SELECT count(*) FROM [UserProperties_0001]"
            xTotalCount = Convert.ToInt64(xCmdTot.ExecuteScalar())

            xSql = "SELECT * FROM [UserProperties_0001] Order By SNO,ID"
            xCmd = New OleDbCommand(xSql, xConnection)
            xReportData = xCmd.ExecuteReader()
            ' Set only when both queries succeed, so any failure in phase one leads phase two to
            ' the placeholder row.
            xbContainsData = True
        Catch ex As Exception
            ' The error is logged and not rethrown, so phase two still runs and writes the no-data
            ' row.
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.µΩ(), XPERT_ERROR_READING_LOG, ex.Message)
        Finally
            ' Only the commands are disposed here; the reader opened from xCmd is still needed and
            ' is closed in the last Finally.
            If Not IsNothing(xCmdTot) Then
                xCmdTot.Dispose()
                xCmdTot = Nothing
            End If
            If Not IsNothing(xCmd) Then
                xCmd.Dispose()
                xCmd = Nothing
            End If
        End Try

        '2. Insert data into exported file
        '-----------------------------
        xRowCount = 0
        ' In the unpaged branch this stays the whole-table count. The paged branch replaces it
        ' with each page's size.
        xPageRecords = xTotalCount

        Try
            ' The builder receives the total before OnPrepare, so preparation can use it.
            xReport.TotalRowCount = xTotalCount
            xReport.OnPrepare()

            ProgressReporter.ShowProcessWindow(True)

            ' Data is written only when phase one succeeded, the table has at least one row and a
            ' reader exists. Otherwise, including an empty table, a single two-cell placeholder
            ' row is written instead.
            If xbContainsData And xPageRecords > 0 And xReportData IsNot Nothing Then

                If TypeOf xReport Is PagedReportBuilder Then
                    ' Each pass of this loop is one page. It ends when a row insert fails
                    ' (xbContainsData is cleared) or the user cancels. Running out of reader rows
                    ' only ends the inner loop.
                    Do While xReport.TotalRowCount > 0 And xbContainsData
                        Try
                            xReport.OnBeginPage()
                            xRowCount = 0
                            ' Row count and progress restart for each page. With a page size of
                            ' 50, the 10th row on a page reports (10 / 50) * 100 = 20 percent.
                            xPageRecords = xReport.PageRowCount
                            xIndex = 0

                            Do While xRowCount < xPageRecords AndAlso xReportData.Read
                                ' Builds the eight cells in a fixed order: SNO, Columns, UserName,
                                ' Format, ADValue, SharepointValue, UserValues, Exist. Database
                                ' nulls become an empty string, except Format, which becomes
                                ' "Text", and ADValue, which becomes NO_VALUE_TEXT.
                                xReport.AddRow(New Object() {IIf(xReportData.Item("SNO") Is DBNull.Value, "", xReportData.Item("SNO")), _
                                                       IIf(xReportData.Item("Columns") Is DBNull.Value, "", xReportData.Item("Columns")), _
                                                       IIf(xReportData.Item("UserName") Is DBNull.Value, "", xReportData.Item("UserName")), _
                                                       IIf(xReportData.Item("Format") Is DBNull.Value, "Text", xReportData.Item("Format")), _
                                                       IIf(xReportData.Item("ADValue") Is DBNull.Value, NO_VALUE_TEXT, xReportData.Item("ADValue")), _
                                                       IIf(xReportData.Item("SharepointValue") Is DBNull.Value, "", xReportData.Item("SharepointValue")), _
                                                       IIf(xReportData.Item("UserValues") Is DBNull.Value, "", xReportData.Item("UserValues")), _
                                                       IIf(xReportData.Item("Exist") Is DBNull.Value, "", xReportData.Item("Exist"))}, False, False, xIndex = -5, "")
                                xRowCount += 1

                                ' VB's / operator divides as floating point, so the percentage is
                                ' fractional. For example, 3 of 8 rows gives 37.5.
                                ProgressReporter.ShowProgressInProcessWindow(xReport.ProcessText, ((xRowCount / xPageRecords) * 100))

                                ' Cancel exits only the row loop. The check after OnEndPage then
                                ' exits the page loop, so the page is still closed.
                                If ProgressReporter.ReportGenCancelled() Then
                                    Exit Do
                                End If
                            Loop
                        Catch ex As Exception
                            ' Clearing the flag stops further pages after this one is closed, and
                            ' the error is shown to the user over the progress window.
                            xbContainsData = False
                            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hho(), XPERT_ERR_INSERTING_ROW, ex.Message)
                            MessageBox.Show(CType(ProgressReporter.GetProcessWindow(), IWin32Window), ex.Message, xReport.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' In Finally so every page that was begun is ended, whether the rows
                            ' finished, failed or were cancelled.
                            xReport.OnEndPage()
                        End Try
                        If ProgressReporter.ReportGenCancelled() Then
                            Exit Do
                        End If
                    Loop

                Else
                    Try
                    Do While xRowCount < xPageRecords AndAlso xReportData.Read
                        ' Same cell order and null defaults as the paged branch.
                        xReport.AddRow(New Object() {IIf(xReportData.Item("SNO") Is DBNull.Value, "", xReportData.Item("SNO")), _
                                               IIf(xReportData.Item("Columns") Is DBNull.Value, "", xReportData.Item("Columns")), _
                                               IIf(xReportData.Item("UserName") Is DBNull.Value, "", xReportData.Item("UserName")), _
                                               IIf(xReportData.Item("Format") Is DBNull.Value, "Text", xReportData.Item("Format")), _
                                               IIf(xReportData.Item("ADValue") Is DBNull.Value, NO_VALUE_TEXT, xReportData.Item("ADValue")), _
                                               IIf(xReportData.Item("SharepointValue") Is DBNull.Value, "", xReportData.Item("SharepointValue")), _
                                               IIf(xReportData.Item("UserValues") Is DBNull.Value, "", xReportData.Item("UserValues")), _
                                               IIf(xReportData.Item("Exist") Is DBNull.Value, "", xReportData.Item("Exist"))}, False, False, False, "")
                        xRowCount += 1

                        ' Here the denominator is the whole-table count, so progress climbs once
                        ' from 0 to 100 across all rows.
                        ProgressReporter.ShowProgressInProcessWindow(xReport.ProcessText, ((xRowCount / xPageRecords) * 100))

                        If ProgressReporter.ReportGenCancelled() Then
                            Exit Do
                        End If
                    Loop
                    Catch ex As Exception
                        ' A failed row is reported like in the paged branch, so OnEnd still runs.
                        Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hho(), XPERT_ERR_INSERTING_ROW, ex.Message)
                        MessageBox.Show(CType(ProgressReporter.GetProcessWindow(), IWin32Window), ex.Message, xReport.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End If
            Else
                ' The placeholder fills only two cells, with the message in the second.
                xReport.AddRow(New Object() {"", NO_DATA_TEXT}, False, False, False, "")
            End If

            ' Forces the bar to 100 percent even after a cancel or a failed row, before the
            ' builder is finished.
            ProgressReporter.ShowProgressInProcessWindow(xReport.ProcessText, 100)

            ' Reached after either branch or the placeholder. An exception from OnPrepare skips
            ' straight to the Catch below, so OnEnd does not run in that case.
            xReport.OnEnd()
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.µέ(), XPERT_ERROR_INSERTING_ROW, XPERT_NO_DATA, ex.Message)
        Finally
            ' Cleanup order: progress handle, then reader, then connection. The reader has to
            ' close before the connection that serves it.
            AppHost.GridHelper.ReleaseProgressHandle(IntPtr.Zero)
            If Not xReportData Is Nothing Then
                If xReportData.IsClosed = False Then
                    xReportData.Close()
                End If
                xReportData = Nothing
            End If
            If Not IsNothing(xConnection) Then
                If xConnection.State <> ConnectionState.Closed Then
                    xConnection.Close()
                End If
                xConnection.Dispose()
                xConnection = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Form Control Events"
    ''' <summary>
    ''' Shows grpConditions only while radCondition is selected. Any other choice hides it.
    ''' </summary>
    Private Sub UpdateDetailsVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If radCondition.Checked Then
            grpConditions.Visible = True
        Else
            grpConditions.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' All four optional columns on the user-property grid follow the single chkSNo check box
    ''' together.
    ''' </summary>
    Private Sub SetOptionalColumnsVisible(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbViewerUserProfileProp.ContentView, DataGridView)

            ' Uses the non-short-circuit And, so Columns.Count is evaluated even when the grid
            ' reference is Nothing. Any exception from that goes to the Catch and is logged.
            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                xextrDataGridView.Columns(Strings2.hfr()).Visible = Me.chkSNo.Checked
                xextrDataGridView.Columns(Strings2.hfs()).Visible = Me.chkSNo.Checked
                xextrDataGridView.Columns(Strings2.hft()).Visible = Me.chkSNo.Checked
                xextrDataGridView.Columns(Strings2.hfu()).Visible = Me.chkSNo.Checked
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfx(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Works on the user-property grid. Selecting index 0 in cbFNGr hides the four optional
    ''' columns; any other index, including no selection (-1), shows them.
    ''' </summary>
    Private Sub ApplyPrimaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbViewerUserProfileProp.ContentView, DataGridView)
            Dim xchecked As Boolean = cbFNGr.SelectedIndex = 0

            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                If xchecked Then
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = False
                    xextrDataGridView.Columns(Strings2.hft()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = False
                Else
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = True
                    xextrDataGridView.Columns(Strings2.hft()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfx(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as ApplyPrimaryColumnVisibility: index 0 of cbFNGr hides the four columns and any
    ''' other index shows them.
    ''' </summary>
    Private Sub ApplySecondaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbViewerUserProfileProp.ContentView, DataGridView)
            Dim xChecked As Boolean = cbFNGr.SelectedIndex = 0

            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                If xChecked Then
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = False
                    xextrDataGridView.Columns(Strings2.hft()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = False
                Else
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = True
                    xextrDataGridView.Columns(Strings2.hft()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfx(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Header Footer Context Menu icon Test Change "
    ''' <summary>
    ''' Header/footer counterpart of the user-property visibility handlers. It reads cbFNGrHdFt and
    ''' changes the grid shown in pbHeaderFooter.
    ''' </summary>
    Private Sub ApplyTertiaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbHeaderFooter.ContentView, DataGridView)
            Dim xchecked As Boolean = cbFNGrHdFt.SelectedIndex = 0

            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                If xchecked Then
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = False
                    xextrDataGridView.Columns(Strings2.hft()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = False
                Else
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = True
                    xextrDataGridView.Columns(Strings2.hft()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfx(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as ApplyTertiaryColumnVisibility: index 0 of cbFNGrHdFt hides the four columns,
    ''' anything else shows them.
    ''' </summary>
    Private Sub ApplyQuaternaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbHeaderFooter.ContentView, DataGridView)
            Dim xchecked As Boolean = cbFNGrHdFt.SelectedIndex = 0

            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                If xchecked Then
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = False
                    xextrDataGridView.Columns(Strings2.hft()).Visible = False
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = False
                Else
                    xextrDataGridView.Columns(Strings2.hfr()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfs()).Visible = True
                    xextrDataGridView.Columns(Strings2.hft()).Visible = True
                    xextrDataGridView.Columns(Strings2.hfu()).Visible = True
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfx(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Privilege Permission CHANGE"
    ''' <summary>
    ''' Combines column visibility with grouping on the user-property grid. Column visibility is the
    ''' reverse of the earlier handlers: here only index 1 of cbFNGr shows the four columns, and
    ''' index 0, 2 or -1 hides them.
    ''' </summary>
    Private Sub ApplyColumnSortAndVisibility(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim xDataGridViewUserProfile As DataGridView = CType(Me.pbViewerUserProfileProp.ContentView, DataGridView)

            Dim xChecked As Boolean
            ' Index 0 of cbGrpUsrProp means grouped view. Any other index, including none, means
            ' the ungrouped view.
            Dim xisGroupBy As Boolean = cbGrpUsrProp.SelectedIndex = 0
            xChecked = cbFNGr.SelectedIndex = 1

            If Not xDataGridViewUserProfile Is Nothing And xDataGridViewUserProfile.Columns.Count > 0 Then
                xDataGridViewUserProfile.Columns(Strings2.hfr()).Visible = xChecked
                xDataGridViewUserProfile.Columns(Strings2.hfs()).Visible = xChecked
                xDataGridViewUserProfile.Columns(Strings2.hft()).Visible = xChecked
                xDataGridViewUserProfile.Columns(Strings2.hfu()).Visible = xChecked

                ' Exactly one of the two user/group name columns is visible at a time. The grouped
                ' view sorts by SNO, and the ungrouped view sorts by the visible name column, both
                ' ascending.
                If xisGroupBy Then
                    xDataGridViewUserProfile.Columns(USERNAME_GROUPNAME_TEXT).Visible = False
                    xDataGridViewUserProfile.Columns(USERNAME_GROUPNAME_NEW).Visible = True
                    xDataGridViewUserProfile.Sort(xDataGridViewUserProfile.Columns("SNO"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    xDataGridViewUserProfile.Columns(USERNAME_GROUPNAME_TEXT).Visible = True
                    xDataGridViewUserProfile.Columns(USERNAME_GROUPNAME_NEW).Visible = False
                    xDataGridViewUserProfile.Sort(xDataGridViewUserProfile.Columns(USERNAME_GROUPNAME_TEXT), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfw(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same visibility and sort rules as ApplyColumnSortAndVisibility, but it tests ColumnCount and
    ''' logs under a different key.
    ''' </summary>
    Private Sub ApplyColumnSortByCount(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbViewerUserProfileProp.ContentView, DataGridView)

            Dim xChecked As Boolean
            Dim xIsGroupBy As Boolean = Me.cbGrpUsrProp.SelectedIndex = 0
            xChecked = Me.cbFNGr.SelectedIndex = 1

            If Not xextrDataGridView Is Nothing And xextrDataGridView.ColumnCount > 0 Then
                xextrDataGridView.Columns(Strings2.hfr()).Visible = xChecked
                xextrDataGridView.Columns(Strings2.hfs()).Visible = xChecked
                xextrDataGridView.Columns(Strings2.hft()).Visible = xChecked
                xextrDataGridView.Columns(Strings2.hfu()).Visible = xChecked

                If xIsGroupBy Then
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT).Visible = False
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_NEW).Visible = True
                    xextrDataGridView.Sort(xextrDataGridView.Columns("SNO"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT).Visible = True
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_NEW).Visible = False
                    xextrDataGridView.Sort(xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfv(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies only the grouping rule to the header/footer grid: index 0 of cbGrpHdFt shows the
    ''' alternate name column and sorts by SNO; otherwise the standard name column is shown and used
    ''' for sorting. The four optional columns are left as they are.
    ''' </summary>
    Private Sub ApplySortByGroupSelection(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim xextrDataGridView As DataGridView = CType(Me.pbHeaderFooter.ContentView, DataGridView)
            Dim xIsGroupBy As Boolean = Me.cbGrpHdFt.SelectedIndex = 0

            If Not xextrDataGridView Is Nothing And xextrDataGridView.Columns.Count > 0 Then
                If xIsGroupBy Then
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT).Visible = False
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_NEW).Visible = True
                    xextrDataGridView.Sort(xextrDataGridView.Columns("SNO"), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT).Visible = True
                    xextrDataGridView.Columns(USERNAME_GROUPNAME_NEW).Visible = False
                    xextrDataGridView.Sort(xextrDataGridView.Columns(USERNAME_GROUPNAME_TEXT), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(XPERTS_WRITE_TO_LOG, Strings2.hfq(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Export"
    ''' <summary>
    ''' Wraps the header/footer grid as an export target and passes the two header/footer check
    ''' boxes in header, footer order.
    ''' </summary>
    Private Sub RunPrimaryExport(ByVal sender As Object, ByVal e As EventArgs)
        Dim xTarget As New ExportGridTarget(Me, CType(Me.pbHeaderFooter.ContentView, DataGridView), Strings2.hfm())
        LoadActivityRows(xTarget, chkHdFtHeader.Checked, chkHdFtFooter.Checked)
    End Sub

    ''' <summary>
    ''' Wraps the user-property grid and passes its four check boxes in header, footer, summary,
    ''' details order.
    ''' </summary>
    Private Sub RunSecondaryExport(ByVal sender As Object, ByVal e As EventArgs)
        Dim xTarget As New ExportGridTarget(Me, CType(Me.pbViewerUserProfileProp.ContentView, DataGridView), Strings2.hfl())
        PopulateReport(xTarget, chkShowHeader.Checked, chkShowFooter.Checked, chkShowSummary.Checked, chkShowDetails.Checked)
    End Sub
#End Region

#Region "Multi Threading"
    ''' <summary>
    ''' Builds the row on the calling thread, then adds it through the grid's Invoke. Control.Invoke
    ''' runs the add on the grid's thread and waits for it, so this can be called from a worker
    ''' thread. xPos is stored in Tag and marks the cell to underline.
    ''' </summary>
    Private Sub AddHighlightedRow(ByVal xGrid As DataGridView, ByVal xRowValues() As Object, ByVal xSetAsLink As Boolean, ByVal xPos As Integer)
        Dim xRow As New DataGridViewRow

        xRow.CreateCells(xGrid, xRowValues)
        xRow.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        xRow.Tag = xPos

        'We Are Making A Conditions Here To Set Link To The Folder Name Or File Name
        If xSetAsLink = True Then
            ' The link look is only underline plus blue text. xPos must be a valid cell index
            ' within xRowValues' columns, or Cells(xPos) throws.
            xRow.Cells(xPos).Style.Font = New Font(xGrid.DefaultCellStyle.Font, FontStyle.Underline)
            xRow.Cells(xPos).Style.ForeColor = Color.Blue
        End If
        xGrid.Invoke(New RowAdder(AddressOf xGrid.Rows.Add), New Object() {xRow})
    End Sub

    ''' <summary>
    ''' The row default alignment is set first, and cell 0 then gets its own sNoAlignment, so the
    ''' first column can be aligned apart from the rest.
    ''' </summary>
    Private Sub AddFormattedRow(ByVal xGrid As DataGridView, ByVal xRowValues() As Object, Optional ByVal bold As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal sNoAlignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal xAvilProperty As String = "")
        Dim xRow As New DataGridViewRow
        xRow.CreateCells(xGrid, xRowValues)
        If bold Then
            xRow.DefaultCellStyle.Font = New Font(xGrid.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        xRow.DefaultCellStyle.Alignment = alignment
        xRow.Cells(0).Style.Alignment = sNoAlignment
        ' The property text is written only when the grid has an AVAIL_PROPERTY_TEXT column and
        ' xAvilProperty is non-empty. It then replaces whatever xRowValues put in that cell and is
        ' centered.
        If (Not xGrid.Columns.Contains(AVAIL_PROPERTY_TEXT)) OrElse (String.IsNullOrEmpty(xAvilProperty)) Then
        Else
            Dim xPropertyIndex As Object = xGrid.Columns(AVAIL_PROPERTY_TEXT).Index
            xRow.Cells(xPropertyIndex).Value = xAvilProperty
            xRow.Cells(xPropertyIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        End If

        xGrid.Invoke(New RowAdder(AddressOf xGrid.Rows.Add), New Object() {xRow})
    End Sub

    ''' <summary>
    ''' With a grid of 3 rows, xPos 1 inserts before the current second row, while xPos 3 or 5
    ''' appends at index 3. The default of 0 puts the row at the top whenever the grid already has
    ''' rows.
    ''' </summary>
    Private Sub InsertOrAddRow(ByVal xGrid As DataGridView, ByVal xRowValues() As Object, Optional ByVal xPos As Integer = 0, Optional ByVal bold As Boolean = False, Optional ByVal alignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim xRow As New DataGridViewRow
        xRow.CreateCells(xGrid, xRowValues)
        If bold Then
            xRow.DefaultCellStyle.Font = New Font(xGrid.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        xRow.DefaultCellStyle.Alignment = alignment

        ' Rows.Count is read on the calling thread, before the Invoke, so it is the count at that
        ' moment.
        If xPos < xGrid.Rows.Count Then
            xGrid.Invoke(New RowInserter(AddressOf xGrid.Rows.Insert), New Object() {xPos, xRow})
        Else
            xGrid.Invoke(New RowAdder(AddressOf xGrid.Rows.Add), New Object() {xRow})
        End If
    End Sub

    ''' <summary>
    ''' Clears through Invoke like the add helpers, so it can run off the grid's thread.
    ''' </summary>
    Private Sub ClearGridRows(ByVal xGrid As DataGridView)
        xGrid.Invoke(New RowClearer(AddressOf xGrid.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Switching to Fill stretches the columns to the grid width once. Switching back to None then
    ''' keeps those widths fixed and lets the user resize. Unlike the row helpers, this sets
    ''' properties directly without Invoke, so it has to run on the thread that owns the grid.
    ''' </summary>
    Private Sub ResetColumnSizing(ByVal xGrid As DataGridView)
        xGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        xGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppHost.GridHelper.ReDrawLinks(xGrid)
    End Sub
#End Region

End Class
End Namespace
