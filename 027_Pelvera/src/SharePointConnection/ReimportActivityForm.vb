' Loads a content source's activity rows, filtered by a status value, into a grid once the dialog
' is shown. It reports progress and lets the user cancel. The status updater is set to run its
' process on a background thread, so every grid change goes through Invoke with the private
' delegate types declared at the end of the class. The Shown handler starts the process, and the
' ProcessStart event routes it to DataListBinding. cancelFlag is shared between the cancel event
' and the loading loop. UpdateListStatuses and HasImportedItems read the grid back after sorting
' it by the first column, and UpdateListStatuses writes cell values into the source's activity
' table by primary key.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application

Imports Pelvera.Windows.Application.Logging
Imports System.ComponentModel
Imports TaskWizard

Namespace SharePointConnection
Class ReimportActivityForm

    ''' <summary>
    ''' Its ProcessStart and ProcessCancel events are handled below, so work started here raises
    ''' those handlers.
    ''' </summary>
    Private WithEvents processStatusUpdater As ProcessStatusUpdater = New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundThread)
    Private itemCount As Integer
    Private errorCount As Integer
    ''' <summary>
    ''' Set by ProcessCancel, polled once per row in DataListBinding and reset to False at every
    ''' ProcessStart.
    ''' </summary>
    Private cancelFlag As Boolean = False
    ''' <summary>
    ''' Holds the import mode, which is compared with UiText.dch() to choose between a
    ''' Destination-only row key and a SourceIndex plus Source key, and to hide or show the Source
    ''' column.
    ''' </summary>
    Private sourcelist As String = ""
    Private ReimportActivityFileName As String = ""
    Private isDataLoaded As Boolean = False
    Private jobschedulervalue As ImportModel.ContentSource = Nothing
    Private statusFilter As String = String.Empty
    Private sourceText As String = String.Empty
    Private destinationText As String = String.Empty
    Private jobFailedItems As String = String.Empty
    Private jobTotalItems As String = String.Empty
    Private itemsCaption As String = String.Empty

    ''' <summary>
    ''' js must not be Nothing, because its ReimportActivityFileName is read at once. The remaining
    ''' strings are only stored until the Shown handler and DataListBinding display them.
    ''' </summary>
    Public Sub New(ByVal importmode As String, ByVal js As ImportModel.ContentSource, ByVal filterValue As String, ByVal sourceTxt As String, _
                    ByVal destinationUrl As String, ByVal failedItems As String, ByVal totalItems As String, ByVal itemsText As String)
        InitializeComponent()

        Me.sourcelist = importmode
        Me.jobschedulervalue = js
        ReimportActivityFileName = Me.jobschedulervalue.ReimportActivityFileName

        Me.statusFilter = filterValue
        Me.sourceText = sourceTxt
        Me.destinationText = destinationUrl
        Me.jobFailedItems = failedItems
        Me.jobTotalItems = totalItems
        Me.itemsCaption = itemsText
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The text boxes are filled on the UI thread before the process starts. The process name
    ''' passed here must equal the one ProcessStart checks, or no data loads.
    ''' </summary>
    Private Sub ReimportResultsForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        txtSource.Text = sourceText
        txtDestination.Text = destinationText
        Me.processStatusUpdater.StartProcess(Me, UiText.dkg(), Nothing)
    End Sub

    Private Sub DataListBinding()
        Dim tbl As DataTable = Nothing
        Try
            Dim rows As DataRow()
            tbl = Me.jobschedulervalue.GetActivityDatas().GetTable()
            ' The status filter is spliced unchanged between two expression fragments, so any
            ' quote characters in it become part of the Select expression.
            rows = tbl.Select(UiText.dkl() & Me.statusFilter & UiText.dkm())

            If Not (rows Is Nothing) Then
                If rows.Length > 0 Then
                    ' Combines the matched row count with the job's failed and total counts. For
                    ' example, 3 matching rows, failed "5" and total "20" produce one caption
                    ' joined by the UiText pieces.
                    Me.ErrorItemsCountLabel.Text = rows.Length & UiText.dkn() & Me.jobFailedItems & UiText.dko() & Me.jobTotalItems & UiText.dkp() & Me.itemsCaption & UiText.dkq()
                Else
                    Me.ErrorItemsCountLabel.Text = UiText.dkr()
                End If
            End If

            ' The native update handle stays set while rows are added. The Finally block clears it
            ' even when loading throws.
            AppEnvironmentHost.GridNativeHelper.SetUpdateHandle(ContentGridView.Handle)
            ClearGridRows(ContentGridView)

            ' Column sizing touches the control, so it runs on the UI thread.
            Me.ContentGridView.Invoke(New ResizeColumnsDelegate(AddressOf InitColumns), New Object() {Me.ContentGridView})
            ' ProcessStart disables cancelling, and it is re-enabled only after the grid is
            ' cleared and sized.
            Me.processStatusUpdater.CanCancel = True
            Dim rowscount As Integer = 0
            Dim totrows As Integer = rows.Length
            Dim Version As String = String.Empty
            Dim sourceIndex As String = String.Empty
            Dim Source As String = String.Empty
            Dim DestinationURL As String = String.Empty
            Dim Remarks As String = String.Empty
            Dim Status As String = String.Empty

            If totrows > 0 Then
                Me.ContentGridView.Invoke(New NoArgAction(AddressOf SetSourceColumnVisibility))
                For Each row As DataRow In rows
                    ' DBNull values become empty strings, except Version, which falls back to
                    ' UiText.dks().
                    sourceIndex = CStr(IIf(row.Item(UiText.dcm()) Is DBNull.Value, "", row.Item(UiText.dcm())))
                    Source = CStr(IIf(row.Item(UiText.dda()) Is DBNull.Value, "", row.Item(UiText.dda())))
                    DestinationURL = CStr(IIf(row.Item("Destination") Is DBNull.Value, "", row.Item("Destination")))
                    Version = CStr(IIf(row.Item("Version") Is DBNull.Value, UiText.dks(), row.Item("Version")))
                    Remarks = CStr(IIf(row.Item("Remarks") Is DBNull.Value, "", row.Item("Remarks")))
                    Status = CStr(IIf(row.Item("Status") Is DBNull.Value, "", row.Item("Status")))

                    ' The values must follow the grid's column order: SourceIndex, Source,
                    ' Destination, Version, Remarks, Status.
                    Me.AddGridRow(Me.ContentGridView, New Object() {sourceIndex, Source, DestinationURL, Version, Remarks, Status})

                    rowscount += 1

                    ' "/" is floating-point division before CInt rounds. For example, row 2 of 3
                    ' gives 66.67, which reports 67, and row 3 of 3 gives 100.
                    Me.processStatusUpdater.OnProcessStatusUpdate(UiText.dku(), CInt(rowscount / totrows * 100))

                    ' The flag is checked after the row is added, so the row in progress is kept
                    ' when the user cancels.
                    If Me.cancelFlag Then
                        Exit For
                    End If
                Next row
            Else
                ' With no matching rows, a single three-value placeholder row is added in their
                ' place.
                Me.AddGridRow(Me.ContentGridView, New Object() {False, UiText.cup(), UiText.dde()})
            End If
            ' Reports 100 even when the loop was cancelled early.
            Me.processStatusUpdater.OnProcessStatusUpdate(UiText.dku(), 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportResultsForm", UiText.dkv(), ex.Message)
        Finally
            AppEnvironmentHost.GridNativeHelper.SetUpdateHandle(IntPtr.Zero)
            If tbl IsNot Nothing Then
                tbl.Dispose()
                tbl = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Copies each grid row back into the activity table. In UiText.dch() mode the row is found by
    ''' Destination alone, otherwise by SourceIndex plus Source, so the table's primary key must
    ''' have that shape. Grid rows without a match are skipped. A Nothing cell or an unparsable flag
    ''' throws, which ends the loop with earlier rows already written, and the error is logged.
    ''' </summary>
    Private Sub UpdateListStatuses()
        Dim filenameInExplorer As String = String.Empty
        Dim ParentGuidNew As String = String.Empty
        Dim sourcename As String = String.Empty

        Try

            ContentGridView.Sort(ContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            If Me.sourcelist = UiText.dch() Then

                For Each rows As DataGridViewRow In ContentGridView.Rows

                    ParentGuidNew = rows.Cells("Destination").Value.ToString

                    Dim foundRow As DataRow = Me.jobschedulervalue.GetActivityDatas().GetTable().Rows.Find(New Object() {ParentGuidNew})
                    If foundRow IsNot Nothing Then
                        foundRow.Item(UiText.dcc()) = Boolean.Parse(rows.Cells(UiText.dcc()).Value.ToString)
                        foundRow.Item("SourceIndex") = rows.Cells("SourceIndex").Value.ToString
                        foundRow.Item("Destination") = rows.Cells("Destination").Value.ToString
                        foundRow.Item("Version") = rows.Cells("Version").Value.ToString
                        foundRow.Item(UiText.dkj()) = rows.Cells(UiText.dkj()).Value.ToString

                        ' AcceptChanges keeps the copied values from leaving the row marked as
                        ' modified.
                        foundRow.AcceptChanges()
                    End If
                Next
            Else

                For Each rows As DataGridViewRow In ContentGridView.Rows

                    sourcename = rows.Cells("SourceIndex").Value.ToString
                    filenameInExplorer = rows.Cells("Source").Value.ToString
                    ParentGuidNew = rows.Cells("Destination").Value.ToString

                    Dim foundRow As DataRow = Me.jobschedulervalue.GetActivityDatas().GetTable().Rows.Find(New Object() {sourcename, filenameInExplorer})
                    If foundRow IsNot Nothing Then
                        foundRow.Item(UiText.dcc()) = Boolean.Parse(rows.Cells(UiText.dcc()).Value.ToString)
                        foundRow.Item("SourceIndex") = rows.Cells("SourceIndex").Value.ToString
                        foundRow.Item(UiText.dda()) = rows.Cells("Source").Value.ToString
                        foundRow.Item("Destination") = rows.Cells("Destination").Value.ToString
                        foundRow.Item("Version") = rows.Cells("Version").Value.ToString
                        foundRow.Item(UiText.dkj()) = rows.Cells(UiText.dkj()).Value.ToString

                        foundRow.AcceptChanges()
                    End If
                Next

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportResultsForm", UiText.dkk(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the first grid row after the sort has a UiText.dcc() cell that parses
    ''' as True. Both paths through the loop exit after one row, so at most one row is examined. An
    ''' empty grid or a parse failure returns False.
    ''' </summary>
    Private Function HasImportedItems() As Boolean
        Dim importedStatus As Boolean = False
        Dim importedItemsCount As Integer = 0

        Try
            ' A descending sort puts the highest column-0 values first, and the check below reads
            ' only that top row.
            ContentGridView.Sort(ContentGridView.Columns(0), System.ComponentModel.ListSortDirection.Descending)

            For Each rows As DataGridViewRow In ContentGridView.Rows
                If Not Boolean.Parse(rows.Cells(UiText.dcc()).Value.ToString) Then Exit For
                importedItemsCount += 1
                Exit For
            Next rows

            importedStatus = importedItemsCount > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ReImportResultsForm", UiText.dcl(), ex.Message)
        End Try

        Return importedStatus
    End Function

    ''' <summary>
    ''' Only the process named UiText.dkg() loads data. Any other name just resets the flags.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        cancelFlag = False
        processStatusUpdater.CanCancel = False
        Dim processName As String = e.ProcessName

        If processName = UiText.dkg() Then
            DataListBinding()

        End If

    End Sub
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        cancelFlag = True
        ' Leaving e.Cancel False lets the cancellation go ahead, and the loading loop stops at its
        ' next flag check.
        e.Cancel = False

    End Sub
    ''' <summary>
    ''' The row and its cells are built on the calling thread. Only Rows.Add is marshaled to the
    ''' grid's thread. A bold row gets a new bold Font derived from the grid's default cell font.
    ''' </summary>
    Private Sub AddGridRow(ByVal gridView As DataGridView, ByVal values As Object(), Optional ByVal bold As Boolean = False, Optional ByVal alignment As System.Windows.Forms.DataGridViewContentAlignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft)

        Dim row As DataGridViewRow = New DataGridViewRow
        row.CreateCells(gridView, values)

        If bold Then
            row.DefaultCellStyle.Font = New Font(gridView.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        row.DefaultCellStyle.Alignment = alignment

        gridView.Invoke(New AddRowDelegate(AddressOf gridView.Rows.Add), New Object() {row})
    End Sub

    Private Sub ClearGridRows(ByVal gridView As DataGridView)

        gridView.Invoke(New ClearRowsDelegate(AddressOf gridView.Rows.Clear))

    End Sub

    ''' <summary>
    ''' Switching to Fill and then to None keeps the widths that Fill computed. Column 0 is widened
    ''' to 101 while the helper auto-sizes the other columns, then narrowed to 20.
    ''' </summary>
    Private Sub InitColumns(ByVal contentGridView As DataGridView)

        contentGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        contentGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None
        contentGridView.Columns(0).Width = 101
        AppEnvironmentHost.GridNativeHelper.AutoSizeColumns(contentGridView)

        contentGridView.Columns(0).Width = 20
    End Sub

    Private Sub AddUnboundColumn(ByVal contentGridView As DataGridView, ByVal name As String, ByVal caption As String, ByVal columnType As Type)
        ' Columns.Add returns the new column's index, which is used to set its value type.
        Dim i As Integer = CInt(contentGridView.Invoke(New AddColumnDelegate(AddressOf contentGridView.Columns.Add), New Object() {name, caption}))
        contentGridView.Columns(i).ValueType = columnType
    End Sub

    Private Sub SetRows(Optional ByVal imported As Boolean = True)
        For Each row As DataGridViewRow In ContentGridView.Rows
            ' SetValues with a single argument fills only the first cell of each row.
            row.SetValues(imported)
        Next
    End Sub

    ''' <summary>
    ''' Hidden in UiText.dch() mode, where rows are matched by Destination rather than by Source.
    ''' </summary>
    Private Sub SetSourceColumnVisibility()
        If Me.sourcelist = UiText.dch() Then
            ContentGridView.Columns("Source").Visible = False
        Else
            ContentGridView.Columns("Source").Visible = True
        End If
    End Sub

    ''' <summary>
    ''' These signatures match Columns.Add(name, text), Rows.Add(row) and the parameterless methods,
    ''' so they can be passed to Invoke.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal name As String, ByVal caption As String) As Integer
    Private Delegate Sub NoArgAction()
    Private Delegate Sub ResizeColumnsDelegate(ByVal contentGridView As DataGridView)
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer
End Class
End Namespace
