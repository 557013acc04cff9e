' Shows the contents of a DataTable in a grid, filling it row by row while a progress display runs
' that the user can cancel. When the form is shown it starts the "DisplayMetaData" process on
' processStatusUpdater. The ProcessStart handler rebuilds the grid columns from the table, copies
' each row's values in column order into new grid rows, and reports progress. The ProcessCancel
' handler sets _stopLoading, which the row loop checks before each row. Grid changes go through
' AddColumn, AddRow and ClearRows, which use Control.Invoke to reach the grid's thread when
' needed.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class BulkDataFileViewerDialog

    ''' <summary>
    ''' Only the starting value of totalRowCount in ProcessStart; a non-empty table replaces it with
    ''' its real row count before any row is loaded.
    ''' </summary>
    Private Const PAGE_ROW_COUNT As Integer = 1000
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True)

    ''' <summary>
    ''' spaceDetails is kept and shown in lblSize only when the loaded table has a "Container size"
    ''' column.
    ''' </summary>
    Public Sub New(ByVal spaceDetails As String)

        InitializeComponent()
        spaceStatus = spaceDetails

    End Sub

    ''' <summary>
    ''' Delegate types matching Rows.Clear, Rows.Add(row) and Columns.Add(name, caption), so those
    ''' methods can be passed to Control.Invoke.
    ''' </summary>
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Sub GeneralMethodCallBack()
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
    Private _dataTable As DataTable
    Private _connectionDataTable As DataTable
    Private spaceStatus As String
    Public Property DataTable() As DataTable
        Get
            Return _dataTable
        End Get
        Set(ByVal value As DataTable)
            _dataTable = value
        End Set
    End Property

    ''' <summary>
    ''' Overwritten with the DataTable reference when loading starts, so after a load both
    ''' properties point to the same table.
    ''' </summary>
    Public Property ConnectionTable() As DataTable
        Get
            Return _connectionDataTable
        End Get
        Set(ByVal value As DataTable)
            _connectionDataTable = value
        End Set
    End Property

    ''' <summary>
    ''' Only raises the flag; the load loop sees it before its next row and stops, and rows already
    ''' added stay in the grid.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _stopLoading = True
    End Sub

    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart


        Dim rowIndex As Integer = 0
        Dim totalRowCount As Double = PAGE_ROW_COUNT
        Dim l_iColumnIndex As Integer
        Dim rows As DataRow

        Try

            processStatusUpdater.MarqueeStyle = True

            GridView.BeginUpdate(MetadataDataGridView)

            _connectionDataTable = _dataTable

            ' A null or empty table skips all loading, but the Finally block still reports 100 and
            ' releases the window lock.
            If _dataTable IsNot Nothing AndAlso _dataTable.Rows.Count > 0 Then

                _columnCount = _dataTable.Columns.Count
                totalRowCount = _dataTable.Rows.Count

                ' The "Container size" column decides the mode: with it the space details go to
                ' lblSize, without it the label is cleared and the title becomes "Metadata
                ' Analysis".
                If _dataTable.Columns.Contains("Container size") Then
                    lblSize.Text = spaceStatus
                Else
                    Me.lblSize.Text = ""
                    Me.Text = "Metadata Analysis"
                End If
                processStatusUpdater.CanCancel = True
                ' Reset so a cancel from an earlier load does not stop this one at its first row.
                _stopLoading = False

                ClearRows(MetadataDataGridView)

                ' Columns are rebuilt from the table in its own order, so grid column i matches
                ' table column i, which the values array in the row loop relies on.
                MetadataDataGridView.Columns.Clear()

                If MetadataDataGridView.ColumnCount = 0 Then
                    For Each dc As DataColumn In _dataTable.Columns
                        AddColumn(MetadataDataGridView, dc.ColumnName, dc.Caption)
                    Next dc
                End If

                ' Sizes the columns once, on the grid's thread, after the columns exist and before
                ' any row is added.
                MetadataDataGridView.Invoke(New GeneralMethodCallBack(AddressOf ResizeGridview))

                ' The lock is released and the grid refreshed so the new empty columns paint, then
                ' it is relocked on the grid's handle for the row loop; the Finally block releases
                ' it.
                GridView.LockWindowUpdate(IntPtr.Zero)

                MetadataDataGridView.Refresh()

                GridView.LockWindowUpdate(MetadataDataGridView.Handle)

                processStatusUpdater.MarqueeStyle = False

                processStatusUpdater.UpdaterUI.Refresh()

                ' Example: with 250 rows the last pass (rowIndex 249) reports 249 / 250 * 100 =
                ' 99.6, and the Finally block then sends 100.
                For rowIndex = 0 To ((totalRowCount) - 1)

                    If _stopLoading Then
                        Exit For
                    End If

                    rows = _dataTable.Rows.Item(rowIndex)

                    Dim values(_columnCount - 1) As Object

                    For l_iColumnIndex = 0 To _columnCount - 1
                        values(l_iColumnIndex) = rows.Item(l_iColumnIndex)
                    Next

                    AddRow(MetadataDataGridView, values)
                    Erase values

                    processStatusUpdater.OnProcessStatusUpdate("Loading ...", ((CInt(rowIndex) / totalRowCount) * 100))
                Next

            End If

        Catch ex As Exception
            ' Only the message is logged; an exception here ends the load at the failing row.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("115", "ProcessStart@Ribbon", ex.Message)
        Finally
            ' Runs after completion, cancel, error or an empty table alike, so the display ends at
            ' 100 and the grid is unlocked.
            processStatusUpdater.OnProcessStatusUpdate("Loading ...", 100)

            GridView.LockWindowUpdate(IntPtr.Zero)
        End Try

    End Sub

    ''' <summary>
    ''' CreateCells makes one cell per grid column, filled from values in order; a failure is logged
    ''' and only that row is skipped, because the caller's loop goes on.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object)

        Try

            Dim row As New DataGridViewRow

            row.CreateCells(contentGridView, values)

            If contentGridView.InvokeRequired Then
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), row)
            Else
                contentGridView.Rows.Add(row)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("109", "AddRow@FolderDisplayDialog", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Columns.Add returns the new column's index, which is then used to turn off sorting so the
    ''' grid keeps the table's row order; through Invoke the index comes back as Object and is
    ''' converted to Integer.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)

        Try
            Dim columnIndex As Integer

            If contentGridView.InvokeRequired Then
                columnIndex = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), columnName, caption)
            Else
                columnIndex = contentGridView.Columns.Add(columnName, caption)
            End If

            contentGridView.Columns.Item(columnIndex).SortMode = DataGridViewColumnSortMode.NotSortable

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("109", "AddColumn@FolderDisplayDialog", ex.Message, columnName, caption)
        End Try

    End Sub

    ''' <summary>
    ''' Always goes through Invoke, which needs the grid's window handle to exist; it is called from
    ''' the load that starts once the form is shown.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)

        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))

    End Sub

    ''' <summary>
    ''' Automatic column sizing is switched off first so it does not override the widths
    ''' GridView.ResizeGridView sets.
    ''' </summary>
    Private Sub ResizeGridview()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        GridView.ResizeGridView(MetadataDataGridView)
    End Sub

    Private Sub btnDiskSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        processStatusUpdater.StartProcess(Me, "GetDiskSpace", Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Shared state: the cancel handler sets it, and the row loop in ProcessStart reads it before
    ''' each row.
    ''' </summary>
    Private _stopLoading As Boolean = False
    Private _columnCount As Integer = 0
    Private Sub BulkDataFileViewerDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblSize.Text = ""
    End Sub
    ''' <summary>
    ''' Refreshes first so the form is painted before the load process starts.
    ''' </summary>
    Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown


        Me.Refresh()

        processStatusUpdater.StartProcess(Me, "DisplayMetaData", Nothing)

    End Sub

End Class
End Namespace
