' Reads activity log entries from an Access database over OleDb and writes them into a
' ReportWriter. It also handles the grid events that show or hide detail columns and change the
' sort order on the two result grids. LoadReportRows first runs a count query, then opens a data
' reader, and only when both succeed does it stream rows to the writer. It writes page by page for
' a PagedReportWriter2 and in one pass otherwise, reporting progress and honouring cancellation
' through ReportHost. The column handlers each read a check box or combo box and set the same four
' detail columns, and the row helpers build a DataGridViewRow locally, then hand it to the grid
' through Invoke so the grid is changed on its own thread.
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports Contracts
Imports Logging

Namespace ActivityLogReports
Partial Public Class ActivityLogReport
    Inherits ReportBase

#Region "GetActivity"

    ''' <summary>
    ''' Streams the rows of the end-user query into the writer. The writer is prepared and ended
    ''' even when the database cannot be read, and in that case a single placeholder row saying no
    ''' activity was found is written instead.
    ''' </summary>
    Private Sub LoadReportRows(ByVal e As ReportWriter, Optional ByVal PageData As Boolean = True, Optional ByVal OtherData As Boolean = True)

        Dim cmOleDbCommand As OleDb.OleDbCommand = Nothing
        Dim odreader As OleDb.OleDbDataReader = Nothing
        Dim cnOleDbConn As OleDb.OleDbConnection = Nothing
        Dim sSQL As String = ""
        Dim shasrows As Boolean = False
        Dim ostringbuild As StringBuilder
        Dim iStart As Int64 = 0
        Dim iloopend As Int64
        Dim itot As Int64
        Dim lOleDbCountCommand As System.Data.OleDb.OleDbCommand = Nothing

        Dim sConnString_Valid As String = cLocforFile

        Try
            ' The database file is always OfficeExcel.mdb under ActivityLogPath. A missing or
            ' locked file throws here, is logged below, and leaves shasrows False, so the report
            ' falls through to the no-activity row.
            ostringbuild = New StringBuilder(ConnectionStringBuilder.GetAccessConnectionString(ActivityLogPath & "\OfficeExcel.mdb", sConnString_Valid))
            cnOleDbConn = New OleDb.OleDbConnection(ostringbuild.ToString)
            cnOleDbConn.Open()

            itot = 0
            lOleDbCountCommand = New System.Data.OleDb.OleDbCommand

            lOleDbCountCommand.Connection = cnOleDbConn
            lOleDbCountCommand.CommandText = clinecountsql
            ' The total comes from a separate scalar count query run before the reader opens. It
            ' sets TotalRowCount and the unpaged loop limit, so a count of 0 yields the
            ' no-activity row even if the data query would return rows.
            itot = Convert.ToInt64(lOleDbCountCommand.ExecuteScalar())

            sSQL = cEndUserData

            cmOleDbCommand = New OleDb.OleDbCommand(sSQL, cnOleDbConn)
            odreader = cmOleDbCommand.ExecuteReader
            ' Set only after both the count and the reader have succeeded; the second block checks
            ' it before reading.
            shasrows = True
        Catch ex As Exception
            ' Errors from opening, counting or querying are logged and swallowed, and the method
            ' carries on with whatever state was reached, for example a count of 120 but no
            ' reader.
            LogService.GetLogWriter().WriteToLog(cLogName, cErrTitle, cErrStrReadActivity1, ex.Message)
        Finally
            ' Only the commands are disposed here. The reader and connection stay open because the
            ' second block still reads from them, and the later Finally closes them.
            If lOleDbCountCommand IsNot Nothing Then
                lOleDbCountCommand.Dispose()
                lOleDbCountCommand = Nothing
            End If

            If cmOleDbCommand IsNot Nothing Then
                cmOleDbCommand.Dispose()
                cmOleDbCommand = Nothing
            End If
        End Try

        iStart = 0
        ' In unpaged mode the loop stops after itot rows or when the reader runs out, whichever
        ' comes first.
        iloopend = itot

        Try
            e.TotalRowCount = itot
            ' OnPrepare runs after TotalRowCount is set, and it runs even when no rows will
            ' follow.
            e.OnPrepare()
            ReportHost.SetBusy(True)

            ' All three conditions must hold: the data query opened, the count is positive and a
            ' reader exists. Otherwise the else branch writes a single placeholder row.
            If (shasrows = True) And (iloopend > 0) And Not (odreader Is Nothing) Then
                If TypeOf e Is PagedReportWriter2 Then
                    ' Each pass of the outer loop is one page, bracketed by OnBeginPage and
                    ' OnEndPage. It stops on cancellation or when a page throws and clears
                    ' shasrows.
                    While (e.TotalRowCount > 0) And (shasrows = True)
                        Try
                            e.OnBeginPage()

                            iStart = 0
                            ' Each page reads at most PageRowCount rows, so with a page size of 50
                            ' and 120 rows the pages hold 50, 50 and 20.
                            iloopend = e.PageRowCount
                            Dim i As Integer = 0
                            While (iStart < iloopend) AndAlso (odreader.Read)
                                ' Each of the eight fields becomes an empty string when null,
                                ' except IP address and machine name, which get their own
                                ' not-available texts. IIf evaluates both branches, so each field
                                ' is fetched from the reader twice. The trailing argument is the
                                ' comparison i = -5, which is False because i stays 0.
                                e.AddRow(New Object() {IIf(odreader.Item(cAppDate) Is DBNull.Value, "", odreader.Item(cAppDate)), IIf(odreader.Item(cUserNames) Is DBNull.Value, "", odreader.Item(cUserNames)), IIf(odreader.Item(cApplictn) Is DBNull.Value, "", odreader.Item(cApplictn)), IIf(odreader.Item(cIPAddress) Is DBNull.Value, cnotAvailable, odreader.Item(cIPAddress)), IIf(odreader.Item(cMachineName) Is DBNull.Value, cMachineNotAvailable, odreader.Item(cMachineName)), IIf(odreader.Item(cDocName) Is DBNull.Value, "", odreader.Item(cDocName)), IIf(odreader.Item(ccurVersion) Is DBNull.Value, "", odreader.Item(ccurVersion)), IIf(odreader.Item(cudType) Is DBNull.Value, "", odreader.Item(cudType))}, , , i = -5)
                                iStart += 1
                                ' Progress here is the share of the current page, not of the whole
                                ' report. With PageRowCount 200 and 25 rows read, 25 / 200 * 100 =
                                ' 12.5, which CInt rounds to 12.
                                ReportHost.UpdateProgress(e.ProcessText, CInt(iStart / iloopend * 100))
                                If ReportHost.IsCancelRequested() Then Exit While
                            End While
                        Catch ex As Exception
                            ' Clearing shasrows ends the outer page loop once the error is logged
                            ' and shown, so a failing page stops the whole report rather than
                            ' being retried.
                            shasrows = False
                            LogService.GetLogWriter().WriteToLog(cLogName, cErrTitlePaging, cErrStrReadPage, ex.Message)
                            MessageBox.Show(ReportHost.GetOwnerWindow(), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                        Finally
                            ' OnEndPage runs even after an exception, so each OnBeginPage is
                            ' matched by one OnEndPage.
                            e.OnEndPage()
                        End Try
                        ' Checked again here because the Exit While inside the row loop only
                        ' leaves that inner loop.
                        If ReportHost.IsCancelRequested() Then Exit While
                    End While
                Else
                    ' Unpaged writers get the same eight-field row in a single loop bounded by
                    ' itot.
                    While (iStart < iloopend) AndAlso (odreader.Read)
                        e.AddRow(New Object() {IIf(odreader.Item(cAppDate) Is DBNull.Value, "", odreader.Item(cAppDate)), IIf(odreader.Item(cUserNames) Is DBNull.Value, "", odreader.Item(cUserNames)), IIf(odreader.Item(cApplictn) Is DBNull.Value, "", odreader.Item(cApplictn)), IIf(odreader.Item(cIPAddress) Is DBNull.Value, cnotAvailable, odreader.Item(cIPAddress)), IIf(odreader.Item(cMachineName) Is DBNull.Value, cMachineNotAvailable, odreader.Item(cMachineName)), IIf(odreader.Item(cDocName) Is DBNull.Value, "", odreader.Item(cDocName)), IIf(odreader.Item(ccurVersion) Is DBNull.Value, "", odreader.Item(ccurVersion)), IIf(odreader.Item(cudType) Is DBNull.Value, "", odreader.Item(cudType))})
                        iStart += 1
                        ' Progress here is over the whole count: with itot 400 and 100 rows read,
                        ' CInt(25.0) gives 25.
                        ReportHost.UpdateProgress(e.ProcessText, CInt(iStart / iloopend * 100))
                        If ReportHost.IsCancelRequested() Then Exit While
                    End While
                End If
            Else
                ' Placeholder row: an empty first column and the not-found text in the second.
                e.AddRow(New Object() {"", cNoActivityFound})
            End If

            ' Progress is forced to 100 even when the loop was cancelled or stopped early, and
            ' OnEnd is then called on the writer.
            ReportHost.UpdateProgress(e.ProcessText, 100)
            e.OnEnd()
        Catch ex As Exception
            ' Failures while writing rows are only logged here. In unpaged mode the user sees no
            ' message, unlike with the per-page handler above.
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrProcessing, cProcessingError1, clogtabname, ex.Message)
        Finally

            ComInterop.ReleaseResources(IntPtr.Zero)

            ' The reader is closed before the connection because an open reader keeps the
            ' connection busy.
            If Not (odreader Is Nothing) Then
                If odreader.IsClosed = False Then
                    odreader.Close()
                End If

                odreader = Nothing
            End If

            If Not (cnOleDbConn Is Nothing) Then
                ' Close is skipped when the open failed and the connection never left the Closed
                ' state; Dispose runs in both cases.
                If Not (cnOleDbConn.State = System.Data.ConnectionState.Closed) Then
                    cnOleDbConn.Close()
                End If

                cnOleDbConn.Dispose()
                cnOleDbConn = Nothing
            End If

        End Try

    End Sub


#End Region

#Region "SearchClick"

    ''' <summary>
    ''' The visibility of the range group box follows the check box exactly.
    ''' </summary>
    Private Sub ToggleDetailsPanel(ByVal sender As Object, ByVal e As EventArgs)

        If cbReportRange.Checked Then
            grbReportRange.Visible = True
        Else
            grbReportRange.Visible = False
        End If

    End Sub

#End Region

#Region "Display Columns Changed"
    ''' <summary>
    ''' Shows the version, IP address, machine name and application columns of the results grid when
    ''' the details check box is ticked, and hides them otherwise. A missing column name throws on
    ''' lookup, and the error is logged under cErrStrList.
    ''' </summary>
    Private Sub ApplyColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim dgGridView As System.Windows.Forms.DataGridView = CType(CType(oActResults, HostGridControl).ContentView, System.Windows.Forms.DataGridView)

            If Not (dgGridView Is Nothing) And dgGridView.Columns.Count > 0 Then
                With dgGridView
                    .Columns(cVersion).Visible = chkShowDetails.Checked
                    .Columns(cColIPAddress).Visible = chkShowDetails.Checked
                    .Columns(cColMachineName).Visible = chkShowDetails.Checked
                    .Columns(cColApplication).Visible = chkShowDetails.Checked
                End With
            End If

        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrList, ex.Message)
        End Try

    End Sub
#End Region

#Region "UseDateUserTypeSelected"

    ''' <summary>
    ''' Hides the four detail columns of the results grid when the first output type is selected and
    ''' shows them for any other index.
    ''' </summary>
    Private Sub UpdateSourceColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim dgGridView As System.Windows.Forms.DataGridView = CType(CType(oActResults, HostGridControl).ContentView, System.Windows.Forms.DataGridView)

            ' SelectedIndex is -1 when nothing is selected, which is not 0, so the columns are
            ' shown.
            Dim bUseDate As Boolean = (cbOutputType.SelectedIndex = 0)

            If Not (dgGridView Is Nothing) And dgGridView.Columns.Count > 0 Then
                With dgGridView
                    If bUseDate Then
                        .Columns(cVersion).Visible = False
                        .Columns(cColIPAddress).Visible = False
                        .Columns(cColMachineName).Visible = False
                        .Columns(cColApplication).Visible = False
                    Else
                        .Columns(cVersion).Visible = True
                        .Columns(cColIPAddress).Visible = True
                        .Columns(cColMachineName).Visible = True
                        .Columns(cColApplication).Visible = True
                    End If
                End With

            End If

        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrList, ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Applies the same rule as UpdateSourceColumnVisibility to the same grid, from another event.
    ''' </summary>
    Private Sub ResetColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim dgGridView As System.Windows.Forms.DataGridView = CType(CType(oActResults, HostGridControl).ContentView, System.Windows.Forms.DataGridView)

            Dim bUseDate As Boolean = (cbOutputType.SelectedIndex = 0)

            If Not (dgGridView Is Nothing) And dgGridView.Columns.Count > 0 Then
                With dgGridView
                    If bUseDate Then
                        .Columns(cVersion).Visible = False
                        .Columns(cColIPAddress).Visible = False
                        .Columns(cColMachineName).Visible = False
                        .Columns(cColApplication).Visible = False
                    Else
                        .Columns(cVersion).Visible = True
                        .Columns(cColIPAddress).Visible = True
                        .Columns(cColMachineName).Visible = True
                        .Columns(cColApplication).Visible = True
                    End If
                End With
            End If

        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrList, ex.Message)
        End Try

    End Sub

#End Region

#Region "ClickEvents"

    ''' <summary>
    ''' Applies the output-type rule to the end-user grid, reading cbEUOutputType instead of
    ''' cbOutputType.
    ''' </summary>
    Private Sub UpdateSecondaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim oActEndUserResults As DataGridView = CType(CType(oActEndUser, HostGridControl).ContentView, System.Windows.Forms.DataGridView)

            Dim bUseDate As Boolean = (cbEUOutputType.SelectedIndex = 0)

            If Not (oActEndUserResults Is Nothing) And oActEndUserResults.Columns.Count > 0 Then
                With oActEndUserResults
                    If bUseDate Then
                        .Columns(cVersion).Visible = False
                        .Columns(cColIPAddress).Visible = False
                        .Columns(cColMachineName).Visible = False
                        .Columns(cColApplication).Visible = False
                    Else
                        .Columns(cVersion).Visible = True
                        .Columns(cColIPAddress).Visible = True
                        .Columns(cColMachineName).Visible = True
                        .Columns(cColApplication).Visible = True
                    End If
                End With
            End If

        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrList, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same rule and grid as UpdateSecondaryColumnVisibility.
    ''' </summary>
    Private Sub RefreshSecondaryColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)

        Try

            Dim oActEndUserResults As DataGridView = CType(CType(oActEndUser, HostGridControl).ContentView, System.Windows.Forms.DataGridView)

            Dim bUseDate As Boolean = (cbEUOutputType.SelectedIndex = 0)

            If Not (oActEndUserResults Is Nothing) And oActEndUserResults.Columns.Count > 0 Then
                With oActEndUserResults
                    If bUseDate Then
                        .Columns(cVersion).Visible = False
                        .Columns(cColIPAddress).Visible = False
                        .Columns(cColMachineName).Visible = False
                        .Columns(cColApplication).Visible = False
                    Else
                        .Columns(cVersion).Visible = True
                        .Columns(cColIPAddress).Visible = True
                        .Columns(cColMachineName).Visible = True
                        .Columns(cColApplication).Visible = True
                    End If
                End With
            End If

        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrList, ex.Message)
        End Try

    End Sub

#End Region

#Region "Events for Style"

    ''' <summary>
    ''' Sets both the detail columns and the sort order of the results grid from two combo boxes.
    ''' </summary>
    Private Sub ApplySortAndColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try

            Dim oRes As DataGridView = CType(CType(oActResults, HostGridControl).ContentView, DataGridView)
            Dim bUseApp As Boolean
            Dim bUseDate As Boolean

            bUseApp = (cbActionType.SelectedIndex = 0)
            ' Here the columns show only at index 1, whereas the handlers above show them for
            ' every index except 0. The two rules agree for indices 0 and 1 but differ at 2 or -1.
            bUseDate = (cbOutputType.SelectedIndex = 1)

            If Not (oRes Is Nothing) And oRes.Columns.Count > 0 Then

                oRes.Columns(cVersion).Visible = bUseDate
                oRes.Columns(cColIPAddress).Visible = bUseDate
                oRes.Columns(cColMachineName).Visible = bUseDate
                oRes.Columns(cColApplication).Visible = bUseDate

                ' Action type 0 shows the cAllUsersAll column and sorts by date. Any other index
                ' shows cAllUsersAllApps instead and sorts by that column.
                If bUseApp Then
                    oRes.Columns(cAllUsersAllApps).Visible = False
                    oRes.Columns(cAllUsersAll).Visible = True
                    oRes.Sort(oRes.Columns(cAppDate), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    oRes.Columns(cAllUsersAllApps).Visible = True
                    oRes.Columns(cAllUsersAll).Visible = False
                    oRes.Sort(oRes.Columns(cAllUsersAllApps), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrSortApply, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same visibility and sort rules as ApplySortAndColumnVisibility, testing
    ''' ColumnCount, which equals Columns.Count, and logs failures under cErrStrSortCount.
    ''' </summary>
    Private Sub ApplySortByColumnCount(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oRes As DataGridView = CType(CType(oActResults, HostGridControl).ContentView, DataGridView)
            Dim bUseApp As Boolean
            Dim bUseDate As Boolean

            bUseApp = (cbActionType.SelectedIndex = 0)
            bUseDate = (cbOutputType.SelectedIndex = 1)

            If Not (oRes Is Nothing) And oRes.ColumnCount > 0 Then

                oRes.Columns(cVersion).Visible = bUseDate
                oRes.Columns(cColIPAddress).Visible = bUseDate
                oRes.Columns(cColMachineName).Visible = bUseDate
                oRes.Columns(cColApplication).Visible = bUseDate

                If bUseApp Then
                    oRes.Columns(cAllUsersAllApps).Visible = False
                    oRes.Columns(cAllUsersAll).Visible = True
                    oRes.Sort(oRes.Columns(cAppDate), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    oRes.Columns(cAllUsersAllApps).Visible = True
                    oRes.Columns(cAllUsersAll).Visible = False
                    oRes.Sort(oRes.Columns(cAllUsersAllApps), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrSortCount, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' On the end-user grid only the pair of sort columns is switched; the detail columns are left
    ''' as they are.
    ''' </summary>
    Private Sub ToggleSortColumnVisibility(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim oRes As DataGridView = CType(CType(oActEndUser, HostGridControl).ContentView, DataGridView)
            Dim bUseApp As Boolean = (cbEUActionType.SelectedIndex = 0)

            If Not (oRes Is Nothing) And oRes.Columns.Count > 0 Then

                If bUseApp Then
                    oRes.Columns(cAllUsersAllApps).Visible = False
                    oRes.Columns(cAllUsersAll).Visible = True
                    oRes.Sort(oRes.Columns(cAppDate), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    oRes.Columns(cAllUsersAllApps).Visible = True
                    oRes.Columns(cAllUsersAll).Visible = False
                    oRes.Sort(oRes.Columns(cAllUsersAllApps), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            LogService.GetLogWriter().WriteToLog(cLogName, cErrStrSortToggle, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the end-user grid and cEndUserLoopRows in a GridBinding and passes the colour and
    ''' range check box states to LoadFilteredRows.
    ''' </summary>
    Private Sub ApplyGroupFilters(ByVal sender As Object, ByVal e As EventArgs)
        Dim oGridLoopInfo As GridBinding = New GridBinding(Me, CType(CType(oActEndUser, HostGridControl).ContentView, DataGridView), cEndUserLoopRows)
        LoadFilteredRows(oGridLoopInfo, chkColorOnColumn.Checked, cbEUReportRange.Checked)
    End Sub

    ''' <summary>
    ''' Wraps the results grid and cLoopRows in a GridBinding and passes the four include check
    ''' boxes to PopulateReport in user, application, date, document order.
    ''' </summary>
    Private Sub ApplyExtendedFilters(ByVal sender As Object, ByVal e As EventArgs)
        Dim oGridLoopInfo As GridBinding = New GridBinding(Me, CType(CType(oActResults, HostGridControl).ContentView, DataGridView), cLoopRows)
        PopulateReport(oGridLoopInfo, chkIncludeUsers.Checked, chkIncludeApplications.Checked, chkIncludeDates.Checked, chkIncludeDocuments.Checked)
    End Sub

#End Region

#Region "AddRow Delegates"

    ''' <summary>
    ''' Builds a row off the grid and adds it through Invoke, so a caller on another thread never
    ''' touches the grid directly. The column index is stored in the row Tag whether or not the cell
    ''' is styled.
    ''' </summary>
    Private Sub AddFormattedRow(ByVal obj As DataGridView, ByVal row() As Object, ByVal blink As Boolean, ByVal col As Integer)
        Dim oRow As DataGridViewRow = New DataGridViewRow
        oRow.CreateCells(obj, row)
        oRow.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        oRow.Tag = col
        ' When blink is set, the cell at col is drawn underlined and blue. col must be a valid
        ' cell index, or the code throws before the row is added.
        If (blink = True) Then
            oRow.Cells(col).Style.Font = New Font(obj.DefaultCellStyle.Font, FontStyle.Underline)
            oRow.Cells(col).Style.ForeColor = Color.Blue
        End If
        ' Invoke blocks until the grid's thread has run Rows.Add, so the row is in the grid when
        ' this returns.
        obj.Invoke(New RowAddDelegate(AddressOf obj.Rows.Add), New Object() {oRow})
    End Sub

    ''' <summary>
    ''' hAlign becomes the default alignment for every cell, and vAlign overrides it only for the
    ''' first cell, whatever the parameter names suggest.
    ''' </summary>
    Private Sub AddRowWithAlignment(ByVal obj As DataGridView, ByVal row() As Object, Optional ByVal bold As Boolean = False, Optional ByVal hAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal vAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal sValue As String = "")
        Dim oRow As DataGridViewRow = New DataGridViewRow()
        oRow.CreateCells(obj, row)
        If (bold = True) Then
            oRow.DefaultCellStyle.Font = New Font(obj.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        oRow.DefaultCellStyle.Alignment = hAlign
        oRow.Cells(0).Style.Alignment = vAlign
        ' The imported/exported cell is filled only when the grid has that column and a non-empty
        ' value is given, and its text is then centred.
        If obj.Columns.Contains(cImportedExported) = True AndAlso Not String.IsNullOrEmpty(sValue) Then
            Dim iColIndex As Object = obj.Columns(cImportedExported).Index
            oRow.Cells(iColIndex).Value = sValue
            oRow.Cells(iColIndex).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        End If
        obj.Invoke(New RowAddDelegate(AddressOf obj.Rows.Add), New Object() {oRow})
    End Sub

    ''' <summary>
    ''' Inserts at iPos when that index lies inside the current rows, otherwise appends. With 3
    ''' rows, iPos 1 inserts as the second row, while iPos 3 or 5 both append at index 3. The
    ''' default iPos 0 puts the row at the top of a non-empty grid.
    ''' </summary>
    Private Sub InsertOrAddRow(ByVal obj As DataGridView, ByVal row() As Object, Optional ByVal iPos As Integer = 0, Optional ByVal bold As Boolean = False, Optional ByVal hAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim orow As DataGridViewRow = New DataGridViewRow()
        orow.CreateCells(obj, row)
        If (bold = True) Then
            orow.DefaultCellStyle.Font = New Font(obj.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        orow.DefaultCellStyle.Alignment = hAlign
        If iPos < obj.Rows.Count Then
            obj.Invoke(New RowInsertDelegate(AddressOf obj.Rows.Insert), New Object() {iPos, orow})
        Else
            obj.Invoke(New RowAddDelegate(AddressOf obj.Rows.Add), New Object() {orow})
        End If
    End Sub

#End Region

#Region "ClearResults"
    Private Sub ClearRowsAsync(ByVal oReults As DataGridView)
        ' The clear is marshalled to the grid's thread, like the adds above.
        oReults.Invoke(New RowClearDelegate(AddressOf oReults.Rows.Clear))
    End Sub

#End Region

#Region "Fix Grid Column Width"
    Private Sub ResetColumnAutoSize(ByVal oresults As DataGridView)

        ' Switching to Fill stretches the columns to the grid width, and switching back to None
        ' keeps those widths as fixed column sizes.
        oresults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        oresults.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None

        ComInterop.RedrawGrid(oresults)

    End Sub
#End Region

#Region "Add Link Column"
    Private Sub AddLinkColumn(ByVal dgView As DataGridView, ByVal sLinkName As String, ByVal sHeaderText As String, ByVal sValueType As Type)
        Dim clnkColumn As DataGridViewLinkColumn = New DataGridViewLinkColumn
        clnkColumn.Name = sLinkName
        clnkColumn.HeaderText = sHeaderText
        ' Columns.Add returns the new column's index, which is used to set the value type on the
        ' column just added.
        Dim i As Integer = dgView.Columns.Add(clnkColumn)
        dgView.Columns(i).ValueType = sValueType
    End Sub

#End Region

End Class
End Namespace
