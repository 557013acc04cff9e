Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

Namespace SharePointConnection
''' <summary>
'''  Class used to create instance for Previewviewer.
''' </summary>
''' 
Public Class MetadataBrowserForm

#Region "Variable and Properties    "

    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.UseSeparateThread)
    ''' <summary>
    '''  Datatable variable
    ''' </summary>
    ''' 

    Private _datatable As DataTable

    Private Const DEFAULT_RECORD_PER_CALL As Integer = 1000
    Public Sub New(ByVal isExportMode As Boolean)
        InitializeComponent()
        ' This constructor leaves all-list mode False.
        _IsExportMode = isExportMode
        Me.Text = Utility.GetString("String_47")
    End Sub


    ''' <summary>
    ''' Previewviewer is used create object for corresponding boolean value.
    ''' </summary>
    ''' <param name="isExportMode"></param>
    ''' <param name="isAllListMode"></param>
    ''' 
    Public Sub New(ByVal isExportMode As Boolean, ByVal isAllListMode As Boolean)
        InitializeComponent()
        _IsExportMode = isExportMode
        _IsAllListMode = isAllListMode
        Me.Text = Utility.GetString("String_47")
    End Sub

    Private _IsExportMode As Boolean = False
    Private _IsAllListMode As Boolean = False
    Private _prepareRecordCountByItself As Boolean = False

    Private _reader As ImportModel.ContentPageReader

    Public Property PrepareRecordCountByItself() As Boolean
        Get
            Return _prepareRecordCountByItself
        End Get
        Set(ByVal value As Boolean)
            _prepareRecordCountByItself = value
        End Set
    End Property
    ''' <summary>
    ''' Total records across all pages. Paging and the status line compare against this value.
    ''' </summary>
    Private _RecordCount As Double = 0

    '''' <summary>
    ''' RecordCount property Value as setter and getter method.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RecordCount() As Double

        Get
            Return _RecordCount
        End Get
        Set(ByVal value As Double)
            ' Setting a count turns self-counting off. Set PrepareRecordCountByItself after
            ' RecordCount if both are needed.
            Me.PrepareRecordCountByItself = False
            _RecordCount = value
        End Set
    End Property

    Public Property PagewiseReader() As ImportModel.ContentPageReader
        Get
            Return _reader
        End Get
        Set(ByVal value As ImportModel.ContentPageReader)
            _reader = value
        End Set
    End Property
    ''' <summary>
    '''  Datatable used to get and set the property.
    ''' </summary>
    ''' <remarks></remarks>

    Public Property DataTable() As DataTable
        Get
            Return _datatable
        End Get
        Set(ByVal value As DataTable)
            _datatable = value
            ' Resets paging to the first row. The value must not be Nothing, because its Columns
            ' are read at once.
            _RowIndex = 0
            _CountOfColumns = _datatable.Columns.Count
        End Set
    End Property

    Private _IsItemsToImport As Boolean = False

    ''' <summary>
    '''  Boolean used to set the value of an Item to import.
    ''' </summary>
    ''' 
    Public Property ItemsToImportMode() As Boolean
        Get
            Return _IsItemsToImport
        End Get
        Set(ByVal value As Boolean)
            _IsItemsToImport = value
            ' Setting False leaves the title as it is.
            If (value) Then
                Me.Text = Utility.GetString("String_46")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used to get and set the property Taskname
    ''' </summary>
    ''' 
    Private _TaskName As String = String.Empty
    Public Property TaskName() As String
        Get
            Return _TaskName
        End Get
        Set(ByVal value As String)
            _TaskName = value
        End Set
    End Property

#End Region
    ''' <summary>
    '''  Formclosed event is associated here.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    '''       
    Private Sub PreviewViewer_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


    End Sub
    ''' <summary>
    ''' Properties are assigned here with proper values.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub PreviewViewer_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            If String.IsNullOrEmpty(TaskName) Then

                Me.Text = Utility.GetString("String_46")

            Else

                Me.Text = Utility.GetString("String_66") + TaskName

            End If
            Me.Refresh()
            ' Starts the first page load. This name matches neither Back nor Next, so the offset
            ' becomes 0.
            processStatusUpdater.StartProcess(Me, Utility.GetString("String_51"), Nothing)


        Catch ex As Exception
            ' Errors while showing are logged and not rethrown, so the form stays open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PreviewViewer", Utility.GetString("String_114"), ex.Message)

        End Try

    End Sub


    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        ' Only raises a flag; the row loop checks it before each row.
        _CancelProcess = True
    End Sub


    Private _RowIndex As Integer

    Private _CountOfColumns As Integer
    Private _CancelProcess As Boolean = False
    ''' <summary>
    ''' Handles ProcessStart for every page load. Grid access goes through Invoke because this
    ''' handler may run off the UI thread.
    ''' </summary>
    Private Sub ReadFromDataTableAndAddRowWise(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart

        ' This local shadows the RecordCount property. Inside this method RecordCount is the
        ' number of rows in the current page, while _RecordCount is the overall total.
        Dim RecordCount As Double = 1000
        Dim iRowCount As Integer = 0
        Dim index As Integer

        Try


            'Setting Marquee style for the progressbar
            processStatusUpdater.MarqueeStyle = True
            'Clear windows message queue (Button will not be in clicked status even after completion of processing)
            AppEnvironmentHost.GridNativeHelper.ClearUIQueue(MetadataDataGridView)


            ' The count-preparation status at 0% is shown only in self-counting mode.
            If Me.PrepareRecordCountByItself Then
                processStatusUpdater.OnProcessStatusUpdate(Utility.GetString("String_52"), 0)
            End If

            processStatusUpdater.CanCancel = True

            ' Reset on every load so that a cancel from the previous page does not stop this one.
            _CancelProcess = False




            ' The previous page's rows are removed before the next page is read.
            ClearRows(MetadataDataGridView)

            ' The process name picks the page. The name from NextButton moves forward, the name
            ' from BackButton moves back, and any other name, such as the one passed in Shown,
            ' goes back to the first page.
            If e.ProcessName = Utility.GetString("String_49") Then
                _RowIndex = _RowIndex + DEFAULT_RECORD_PER_CALL
                ' If the advanced offset passes the total, it is pulled back to one page before
                ' the total. For example, with a total of 2500, an offset of 3000 becomes 1500.
                If _RowIndex > _RecordCount Then
                    _RowIndex = _RecordCount - DEFAULT_RECORD_PER_CALL
                End If

                ' A total below 1000 makes the value above negative, so it is floored at 0.
                If _RowIndex < 0 Then
                    _RowIndex = 0
                End If

            ElseIf e.ProcessName = Utility.GetString("String_48") Then

                _RowIndex = _RowIndex - DEFAULT_RECORD_PER_CALL
                If _RowIndex < 0 Then
                    _RowIndex = 0
                End If
            Else
                _RowIndex = 0
            End If
            ' The source depends on the mode. Export in all-list mode reads from the shared
            ' MetadataFileReader. Every other mode needs PagewiseReader set before the form is
            ' shown; otherwise the failure is caught and only logged.
            If _IsExportMode Then
                If _IsAllListMode Then
                    AppEnvironmentHost.MetadataFileReader.ReadAsPage(_RowIndex, DEFAULT_RECORD_PER_CALL)
                    _datatable = AppEnvironmentHost.MetadataFileReader.GetMetadataTable()
                Else

                    Me.PagewiseReader.ReadMetadataFileAsPage(_RowIndex, DEFAULT_RECORD_PER_CALL)
                    _datatable = Me.PagewiseReader.MetadataTable
                End If

            Else
                Me.PagewiseReader.ReadAsPage(_RowIndex, DEFAULT_RECORD_PER_CALL)
                _datatable = Me.PagewiseReader.ContentTable
            End If
            ' Refreshed from the page just read, because the row loop indexes columns by this
            ' count.
            _CountOfColumns = _datatable.Columns.Count
            RecordCount = _datatable.Rows.Count

            ' Columns are built only on the first load; later pages reuse them.
            If MetadataDataGridView.ColumnCount = 0 Then
                For Each column As DataColumn In _datatable.Columns
                    ' Hidden columns are always left out. In items-to-import mode the Id column is
                    ' left out as well, matching the row values packed below.
                    If Not (column.ColumnMapping = MappingType.Hidden) AndAlso Not (ItemsToImportMode AndAlso column.ColumnName = "Id") Then
                        AddColumns(MetadataDataGridView, column.ColumnName, column.Caption)
                    End If
                Next
            End If
            MetadataDataGridView.Invoke(New UpdateAction(AddressOf AutoSizeMetadataDisplayWithoutScrollbar))

            AppEnvironmentHost.GridNativeHelper.SendMessage(IntPtr.Zero)
            MetadataDataGridView.Invoke(New UpdateAction(AddressOf RefreshGridDrawing))

            'Setting Marquee style for the progressbar
            processStatusUpdater.MarqueeStyle = False
            processStatusUpdater.UpdaterUI.Refresh()
            ' Progress is row / rows in page * 100, so row 250 of 1000 gives 25. An empty page
            ' skips the loop, so the division never runs with zero.
            For iRowCount = 1 To RecordCount
                ' Checked once per row. Returning still runs Finally, which sets 100% and updates
                ' the buttons.
                If _CancelProcess = True Then
                    Return
                End If

                Dim row As DataRow
                row = _datatable.Rows(iRowCount - 1)


                ' Sized for all columns. Hidden columns are skipped, so visible values are packed
                ' left in column order and the trailing slots stay Nothing.
                Dim values(_CountOfColumns - 1) As Object
                Dim columnCount As Integer = 0
                For index = 0 To _CountOfColumns - 1
                    If (_datatable.Columns(index).ColumnMapping = MappingType.Hidden) OrElse (ItemsToImportMode AndAlso _datatable.Columns(index).ColumnName = "Id") Then
                        Continue For
                    End If
                    values(columnCount) = row(index)
                    columnCount = columnCount + 1
                Next

                AddNewRowWithoutRefresh(MetadataDataGridView, values)
                values = Nothing
                values = Nothing


                processStatusUpdater.OnProcessStatusUpdate(Utility.GetString("String_53"), CInt((iRowCount / RecordCount) * 100))
            Next

        Catch ex As Exception

            ErrorLog.ActiveErrorLogWriter.WriteToLog(Utility.GetString("String_121"), Utility.GetString("String_122"), ex.Message)
        Finally


            'Make the status to 100%
            processStatusUpdater.OnProcessStatusUpdate(Utility.GetString("String_53"), 100)

            'This part runs in the main thread.
            Me.Invoke(New UpdateAction(AddressOf Utility_DisableEnableNavigationButtons))
            AppEnvironmentHost.GridNativeHelper.SendMessage(IntPtr.Zero)
        End Try

    End Sub


    ''' <summary>
    ''' Adding new row and set some values
    ''' </summary>
    ''' <param name="oGridView"></param>
    ''' <param name="rowToBeAdded"></param>
    ''' <remarks></remarks>
    Private Sub AddNewRowWithoutRefresh(ByVal oGridView As Windows.Forms.DataGridView, ByVal rowToBeAdded() As Object)

        Try
            Dim dgrRow As DataGridViewRow
            dgrRow = New DataGridViewRow()
            dgrRow.CreateCells(oGridView, rowToBeAdded)
            ' Adding through Invoke when called off the UI thread keeps the grid on the thread
            ' that owns it.
            If oGridView.InvokeRequired Then
                oGridView.Invoke(New AddRowDelegate(AddressOf oGridView.Rows.Add), dgrRow)
            Else
                oGridView.Rows.Add(dgrRow)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PreviewViewer", Utility.GetString("String_123"), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Add all the columns name in a row of grid view
    ''' </summary>
    ''' <param name="oGridView"></param>
    ''' <param name="colName"></param>
    ''' <param name="colCaption"></param>
    ''' <remarks></remarks>
    Private Sub AddColumns(ByVal oGridView As Windows.Forms.DataGridView, ByVal colName As String, ByVal colCaption As String)

        Try
            Dim columnIndex As Integer
            If (oGridView.InvokeRequired) Then
                ' Invoke returns the new column index as Object, and it is converted to Integer
                ' here.
                columnIndex = oGridView.Invoke(New AddColumnDelegate(AddressOf oGridView.Columns.Add), colName, colCaption)
            Else
                columnIndex = oGridView.Columns.Add(colName, colCaption)
            End If

            Dim column As DataGridViewColumn = oGridView.Columns(columnIndex)
            ' The grid holds one page only, so a sort could only order rows within that page.
            If oGridView.InvokeRequired Then
                oGridView.Invoke(New Action(Of DataGridViewColumn)(AddressOf SetColumnNotSortable), column)
            Else
                SetColumnNotSortable(column)
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PreviewViewer", Utility.GetString("String_124"), ex.Message, colName, colCaption)
        End Try
    End Sub


    ''' <summary>
    ''' Clear the previous grid view rows and their entry, So these can be reuse.
    ''' </summary>
    ''' <param name="oGridView"></param>
    ''' <remarks></remarks>
    ''' 

    Private Sub ClearRows(ByVal oGridView As Windows.Forms.DataGridView)


        Try
            ' Always uses Invoke, so the grid handle must already exist; this runs after Shown.
            oGridView.Invoke(New ClearRowsDelegate(AddressOf oGridView.Rows.Clear))
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("PreviewViewer", Utility.GetString("String_125"), ex.Message)
        End Try

    End Sub

    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click

        processStatusUpdater.StartProcess(Me, Utility.GetString("String_48"), Nothing)

    End Sub
    '''' <summary>
    ''' Next Button click events that to handle next button.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.StartProcess(Me, Utility.GetString("String_49"), Nothing)

    End Sub

    ''' <summary>
    ''' Close button is handled.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CLOSE_HAND(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Button.Click
    End Sub

    Private Sub Utility_DisableEnableNavigationButtons()

        ' Disabled on the first page when records exist. A zero total is handled below.
        BackButton.Enabled = If(_RowIndex = 0 AndAlso _RecordCount <> 0, False, True)
        ' Enabled while another page exists. With a total of 2500, offset 1000 gives 2000 < 2500
        ' and stays enabled; offset 2000 gives 3000 and is disabled.
        NextButton.Enabled = If(_RowIndex + DEFAULT_RECORD_PER_CALL >= _RecordCount, False, True)
        If _RecordCount = 0 Then
            BackButton.Enabled = False
            ' With no records the start is not shifted by one, so the line reads 0, 0, 0.
            StatusLabel.Text = _RowIndex & Utility.GetString("String_108") & IIf(NextButton.Enabled, _RowIndex + DEFAULT_RECORD_PER_CALL, _RecordCount) & Utility.GetString("String_109") & _RecordCount

        Else

            ' Shows a 1-based start. The end is offset + 1000 while Next is enabled, otherwise the
            ' total. For example, offset 1000 with a total of 2500 shows 1001, 2000, 2500.
            StatusLabel.Text = _RowIndex + 1 & Utility.GetString("String_108") & IIf(NextButton.Enabled, _RowIndex + DEFAULT_RECORD_PER_CALL, _RecordCount) & Utility.GetString("String_109") & _RecordCount
        End If

    End Sub

    ''' <summary>
    ''' 
    ''' This separate method will reduce code in anonymous method which in turn makes calling code simple to work
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AutoSizeMetadataDisplayWithoutScrollbar()
        MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        AppEnvironmentHost.GridNativeHelper.WaitForAndFinalizeCellInDataGridView(MetadataDataGridView)
    End Sub

    Private Sub RefreshGridDrawing()
        MetadataDataGridView.Refresh()
        AppEnvironmentHost.GridNativeHelper.SendMessage(MetadataDataGridView.Handle)
    End Sub

    Private Sub SetColumnNotSortable(ByVal column As DataGridViewColumn)
        column.SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub

    ''' <summary>
    ''' Enabling the navigation button during cell click events.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MetadataDataGridView_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles MetadataDataGridView.CellContentClick
        ' Refreshes the navigation buttons and status line on the form's thread.
        Me.Invoke(New UpdateAction(AddressOf Utility_DisableEnableNavigationButtons))
    End Sub
    ''' <summary>
    ''' KeyDown event that is associated here.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' 
    Private Sub PreviewViewer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is on, so Escape reaches the form even while the grid has focus.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    '''   Delegate for Adding a column.
    ''' </summary>
    ''' <param name="columnName"></param>
    ''' <param name="caption"></param>
    ''' <remarks></remarks>
    ''' 
    Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal caption As String) _
    As Integer

    ''' <summary>
    '''    Delegate for updating the form on the UI thread.
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub UpdateAction()

    ''' <summary>
    '''   Delegate for clearing the Row.
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub ClearRowsDelegate()

    ''' <summary>
    '''   Delegate for Adding a Row.
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) _
    As Integer

End Class
End Namespace
