' Shows a DataTable in a read-only grid while a progress reporter runs the fill. When the form is
' shown, it passes the reporter a filling message. FillGrid then handles the reporter's AsyncFunc
' event off the UI thread. It rebuilds the grid's columns from SourceTable, then adds the rows one
' at a time through Invoke, reporting a percentage after each row. The reporter's Cancel event
' sets IsCanceled, which the row loop checks before each row. SourceTable must be assigned before
' the form is shown.
Namespace MetadataViewer
Public Class MetadataViewForm

#Region " Variables "
    Private Const batchCount As Integer = 1000

    ' Class properties
    Private mDatatable As DataTable
    Private EntityDataTable As DataTable
    ''' <summary>
    ''' Holds the constructor's argument; it appears in SizeLabel only when the table has the
    ''' file-size column.
    ''' </summary>
    Dim sizeformat As String
    ''' <summary>
    ''' Set in FillGrid from the table's column count; it sizes each row's value array.
    ''' </summary>
    Dim columns As Integer = 0
#End Region

#Region "Properties"
    Public Property SourceTable() As DataTable
        Get
            Return mDatatable
        End Get
        Set(ByVal value As DataTable)
            mDatatable = value
        End Set
    End Property

    ''' <summary>
    ''' After FillGrid runs, this refers to the same DataTable object as SourceTable, not a copy.
    ''' </summary>
    Public Property ProcessedTable() As DataTable
        Get
            Return EntityDataTable
        End Get
        Set(ByVal value As DataTable)
            EntityDataTable = value
        End Set
    End Property
#End Region

    Public Sub New(ByVal newTitle As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        sizeformat = newTitle
    End Sub

#Region "Private properties"
    Private WithEvents processStatusUpdater As New WizardViews.ProgressReporter(True)
#End Region

#Region " Form Load "
    ''' <summary>
    ''' Set by the Cancel event, reset to False in FillGrid before the row loop, and read once per
    ''' row.
    ''' </summary>
    Private IsCanceled As Boolean = False
    Private Sub MetadataViewForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.Refresh()
        Me.processStatusUpdater.UpdateStatus(Me, ExportWizard.Strings2.MetadataViewForm_FILLING_GRID(), Nothing)
    End Sub
#End Region

#Region " UpdateStatus "
    Private Sub UpdateStatus(ByVal sender As Object, ByVal e As WizardViews.CancelStatusEventArgs) Handles processStatusUpdater.Cancel
        IsCanceled = True
    End Sub

#End Region

#Region " FillGrid "
    Private Sub FillGrid(ByVal sender As Object, ByVal e As WizardViews.StatusEventArgs) Handles processStatusUpdater.AsyncFunc
        Dim i As Integer = 0
        ' Declared as Double so that i / d * 100 keeps its fraction; inside the If it is replaced
        ' by the row count.
        Dim d As Double = 1000
        Try
            processStatusUpdater.ShowStatusInApplicationProgressBar(True)
            AppHost.GridHelper.BeginGridUpdate(MetadataDataGridView)
            EntityDataTable = mDatatable
            ' A Nothing or empty table skips all grid work, but the Finally block still reports
            ' 100.
            If (Not mDatatable Is Nothing AndAlso mDatatable.Rows.Count > 0) Then
                columns = mDatatable.Columns.Count
                d = mDatatable.Rows.Count

                ' This runs on the status dialog's worker: the texts are set on the form's thread.
                Me.Invoke(New MethodInvoker(Sub()
                If mDatatable.Columns.Contains(ExportWizard.Strings2.FileSize_ColumnName()) Then
                    SizeLabel.Text = sizeformat
                Else
                    SizeLabel.Text = ""
                    Me.Text = ExportWizard.Strings2.MetadataReport_Title()
                End If
                                            End Sub))

                processStatusUpdater.EnableCancel(True)
                IsCanceled = False
                ' Rows and columns are cleared through Invoke because this method runs off the
                ' form's thread.
                ClearDataSourceGrid(MetadataDataGridView)
                MetadataDataGridView.Invoke(New MethodInvoker(AddressOf MetadataDataGridView.Columns.Clear))
                ' The columns were just cleared, so the grid is rebuilt from the table's columns
                ' in their order, with each caption as the header.
                If MetadataDataGridView.ColumnCount = 0 Then
                    For Each dc As DataColumn In mDatatable.Columns
                        AddColumn(MetadataDataGridView, dc.ColumnName, dc.Caption)
                    Next
                End If
                MetadataDataGridView.Invoke(New ResizeColumnsDelegate(AddressOf ColumnAutoSizing))
                ' The grid is released with IntPtr.Zero so the refresh can paint the new headers.
                ' It is then locked again on its handle for the row loop, and the Finally block
                ' releases it on every exit.
                AppHost.GridHelper.LockWindowUpdate(IntPtr.Zero)
                MetadataDataGridView.Invoke(New MethodInvoker(AddressOf MetadataDataGridView.Refresh))
                AppHost.GridHelper.LockWindowUpdate(MetadataDataGridView.Handle)

                processStatusUpdater.ShowStatusInApplicationProgressBar(False)
                processStatusUpdater.GetStatusBox().Invoke(New MethodInvoker(AddressOf processStatusUpdater.GetStatusBox().Refresh))
                Dim j As Integer
                ' Example: with 400 rows, row i = 100 reports 100 / 400 * 100 = 25; a cancel
                ' leaves the remaining rows out of the grid.
                For i = 0 To d - 1
                    If IsCanceled = True Then
                        Exit For
                    End If
                    ' Values are copied by index 0 to columns - 1, matching the grid columns built
                    ' above.
                    Dim dr As DataRow = mDatatable.Rows(i)
                    Dim myDataRow(columns - 1) As Object
                    For j = 0 To columns - 1
                        myDataRow(j) = dr.Item(j)
                    Next
                    Call AddDataRow(MetadataDataGridView, myDataRow)
                    myDataRow = Nothing
                    myDataRow = Nothing
                    processStatusUpdater.UpdateStatus(ExportWizard.Strings2.MetadataViewForm_PROCESSING(), i / d * 100)
                Next
            End If
        Catch ex As Exception
            ' Errors are only logged, not rethrown, so the form stays open with whatever rows were
            ' added.
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.Form_Caption(), ExportWizard.Strings2.Exception_Erroneous_stack_trace(), ex.Message)
        Finally
            processStatusUpdater.UpdateStatus(ExportWizard.Strings2.MetadataViewForm_PROCESSING(), 100)
            AppHost.GridHelper.LockWindowUpdate(IntPtr.Zero)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Builds a row whose cells follow the grid's current columns, and adds it through Invoke when
    ''' called off the UI thread. Any failure is logged and that row is skipped.
    ''' </summary>
    Private Sub AddDataRow(ByVal dgv As DataGridView, ByVal row() As Object)
        Try
            Dim dgrow As DataGridViewRow
            dgrow = New DataGridViewRow
            dgrow.CreateCells(dgv, row)
            If dgv.InvokeRequired Then
                dgv.Invoke(New AddRowDelegate(AddressOf dgv.Rows.Add), dgrow)
            Else
                dgv.Rows.Add(dgrow)
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.MetadataViewForm_Caption(), ExportWizard.Strings2.Exception_Unable_to_add_row(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a column named col with header colalias, then uses the returned index to make the
    ''' column not sortable. On failure it logs both names.
    ''' </summary>
    Private Sub AddColumn(ByVal dgv As DataGridView, ByVal col As String, ByVal colalias As String)
        Try
            Dim i As Integer
            If dgv.InvokeRequired Then
                ' Invoke returns Object, so the index is converted implicitly to Integer.
                i = dgv.Invoke(New AddColumnDelegate(AddressOf dgv.Columns.Add), col, colalias)
            Else
                i = dgv.Columns.Add(col, colalias)
            End If

            Dim colDetail As DataGridViewColumn
            colDetail = dgv.Columns(i)
            colDetail.SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.MetadataViewForm_Caption(), ExportWizard.Strings2.Exception_Unable_to_get_column(), ex.Message, col, colalias)
        End Try
    End Sub

    ''' <summary>
    ''' These delegate signatures match Columns.Add(name, header), the column resize, Rows.Clear and
    ''' Rows.Add(row), so they can be marshalled through Invoke.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Sub ResizeColumnsDelegate()
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer


    Private Sub ClearDataSourceGrid(ByVal dgv As DataGridView)
        dgv.Invoke(New ClearRowsDelegate(AddressOf dgv.Rows.Clear))
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through Invoke; the automatic sizing mode is turned off before the
    ''' helper resizes the columns.
    ''' </summary>
    Private Sub ColumnAutoSizing()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppHost.GridHelper.AutoResizeColumns(MetadataDataGridView)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        processStatusUpdater.UpdateStatus(Me, ExportWizard.Strings2.MetadataViewForm_HIDE_STATUS_BOX(), Nothing)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Blanks the label until FillGrid decides whether the file-size column is present.
    ''' </summary>
    Private Sub MetadataViewForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SizeLabel.Text = ""
    End Sub
End Class
End Namespace
