' A paged viewer dialog that reads rows from DataFilePageReader in pages of PAGE_ROW_COUNT and
' shows them in MetadataDataGridView. The Shown handler and the Back and Next buttons each clear
' _errorMessage and call processStatusUpdater.StartProcess with a process name. The ProcessStart
' handler uses e.ProcessName to move _rowIndex, reads that page, builds the grid columns once and
' adds the rows while reporting progress. A cancel sets _stopLoading to end the row loop early. An
' error stored in _errorMessage during a load is shown in a message box after StartProcess
' returns, and closing the form closes the reader's connection.
Imports System
Imports System.Drawing
Imports System.Security.Permissions
Imports Pelvera.CmdLine
Imports Pelvera.Dockit.AllList.Updating
Imports Pelvera.Dockit.AllList.Updating.Common
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.Updating.Utilities
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Common
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Model
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Remoting.SharePoint

Namespace Pelvera.Dockit.AllList.UIManagement.Dialogs
	Public Class DataFileViewerDialog

#Region "Local Variables"
		''' <summary>
		''' Page size used to read the data, to step _rowIndex and to decide whether Next is
		''' enabled.
		''' </summary>
		Private Const PAGE_ROW_COUNT As Integer = 1000
		''' <summary>
		''' Declared WithEvents so that the ProcessStart and ProcessCancel handlers below are wired
		''' to it.
		''' </summary>
		Private WithEvents processStatusUpdater As _
			New ProcessStatusUpdater(True, ProcessStartThreadUsage.Asynchronous)
		Private _dataTable As DataTable
		Private _reader As IDataFilePageable
		Private _prepareRowCountByItself As Boolean = False 'Used when datafile source is SP List
		''' <summary>
		''' When True, the SharePoint list ID and name columns are kept out of the grid and the
		''' first value of each row is skipped.
		''' </summary>
		Private _updateItemsMode As Boolean = False
		Private _isUpdateMode As Boolean = False
		Private _errorMessage As String = String.Empty
		''' <summary>
		''' Zero-based index of the first row of the page currently shown.
		''' </summary>
		Private _rowIndex As Integer = 0
		Private _rowCount As Double = 0
		Private _columnCount As Integer = 0
		''' <summary>
		''' Set by the cancel handler and cleared at the start of each load, and checked before each
		''' row is added.
		''' </summary>
		Private _stopLoading As Boolean = False
		Private _taskName As String = String.Empty
#End Region


#Region "Properties"
		Public Property DataFilePageReader() As IDataFilePageable
			Get
				Return _reader
			End Get
			Set(ByVal value As IDataFilePageable)
				_reader = value
			End Set
		End Property

		Public Property PrepareRowCountByItself() As Boolean
			Get
				Return _prepareRowCountByItself
			End Get
			Set(ByVal value As Boolean)
				_prepareRowCountByItself = value
			End Set
		End Property

		''' <summary>
		''' Setting a count clears PrepareRowCountByItself, so a count supplied by the caller is
		''' never fetched again. The count that ProcessStart fetches is also stored through this
		''' setter, so the reader is asked for it only on the first load.
		''' </summary>
		Public Property RowCount() As Double
			Get
				Return _rowCount
			End Get
			Set(ByVal value As Double)
				PrepareRowCountByItself = False
				_rowCount = value
			End Set
		End Property

		''' <summary>
		''' The value must not be Nothing, because its Columns are read here. Setting it moves back
		''' to the first page, while ProcessStart replaces _dataTable directly without resetting
		''' _rowIndex.
		''' </summary>
		Public Property DataTable() As DataTable
			Get
				Return _dataTable
			End Get
			Set(ByVal value As DataTable)
				_dataTable = value
				_rowIndex = 0
				_columnCount = _dataTable.Columns.Count
			End Set
		End Property

		Public Property TaskName() As String
			Get
				Return _taskName
			End Get
			Set(ByVal value As String)
				_taskName = value
			End Set
		End Property

		Public Property UpdateItemsMode() As Boolean
			Get
				Return _updateItemsMode
			End Get
			Set(ByVal value As Boolean)
				_updateItemsMode = value
			End Set
		End Property

		''' <summary>
		''' The caption chosen here is replaced by the preview caption when the Shown handler runs.
		''' </summary>
		Public Property IsUpdateMode() As Boolean
			Get
				Return _isUpdateMode
			End Get
			Set(ByVal value As Boolean)
				_isUpdateMode = value
				If value Then
					Text = String.Format(AllListResources.ViewUpdateTemplate_UpdateFile, Global.My.Resources.Product_AllList_ShortName, String.Empty)
				Else
					Text = String.Format(AllListResources.ViewUpdateTemplate_CreateFile, Global.My.Resources.Product_AllList_ShortName, Global.My.Resources.Product_AllList_ShortName)
				End If
			End Set
		End Property
#End Region

#Region "Methods"
		''' <summary>
		''' Errors from closing, including a reader that was never set, are logged instead of thrown
		''' so that closing still completes.
		''' </summary>
		Private Sub ShowMetadataForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
			Try
				DataFilePageReader.CloseConnection()
			Catch exception As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListResources.Text_DataFileViewerDialog_Name, ErrorType.Error, exception.Message)
			End Try
		End Sub

		''' <summary>
		''' Refresh paints the new caption before the first load starts. Label_ReadingContent is
		''' neither Next nor Back, so the load starts at row 0.
		''' </summary>
		Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
			If String.IsNullOrEmpty(TaskName) Then
				Text = AllListResources.Label_PreviewTask
			Else
				Text = AllListResources.Label_PreviewTask + " : " + TaskName
			End If
			Refresh()
			_errorMessage = String.Empty
			processStatusUpdater.StartProcess(Me, AllListResources.Label_ReadingContent, Nothing)
			If Not String.IsNullOrEmpty(_errorMessage) Then
				MessageBox.Show(_errorMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End Sub

		Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
			_stopLoading = True
		End Sub

		''' <summary>
		''' Runs one page load, and its Finally block always reports 100%, updates the navigation
		''' buttons and releases the window lock, even after the early return or an exception.
		''' </summary>
		Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
			Dim rowIndex As Integer = 0
			Dim pageRowCount As Double = 1000
			Try
				processStatusUpdater.MarqueeStyle = True
				GridView.BeginUpdate(Me.MetadataDataGridView)
				' A result of -1 together with an error message means the count failed. The count
				' is set to 0 and the message is left for the caller to show.
				If PrepareRowCountByItself Then
					processStatusUpdater.OnProcessStatusUpdate(AllListResources.DataFileViewerDialog_PreparingForDisplay, 0)
					Dim errMessage As String = String.Empty
					RowCount = DataFilePageReader.GetTotalRowCount(errMessage)
					If RowCount = -1 And Not String.IsNullOrEmpty(errMessage) Then
						RowCount = 0
						_errorMessage = errMessage
						Return
					End If
				End If

				processStatusUpdater.CanCancel = True
				_stopLoading = False
				ClearRows(Me.MetadataDataGridView)
				' With a count of 2500, stepping from 2000 gives 3000, which is above the count
				' and is pulled back to 1500. With a count below 1000, the pulled-back value is
				' negative and is then set to 0.
				If e.ProcessName = AllListResources.Label_Next Then
					_rowIndex += PAGE_ROW_COUNT
					If _rowIndex > _rowCount Then
						_rowIndex = CInt(_rowCount - PAGE_ROW_COUNT)
					End If
					If _rowIndex < 0 Then
						_rowIndex = 0
					End If
				ElseIf e.ProcessName = AllListResources.Label_Back Then
					_rowIndex -= PAGE_ROW_COUNT
					If _rowIndex < 0 Then
						_rowIndex = 0
					End If
				Else
					_rowIndex = 0
				End If
				DataFilePageReader.ReadPage(_rowIndex, PAGE_ROW_COUNT, False)
				' ContentTable is read only after ReadPage, so it holds the rows of the page just
				' requested.
				_dataTable = DataFilePageReader.ContentTable
				_columnCount = _dataTable.Columns.Count
				pageRowCount = _dataTable.Rows.Count
				Dim column As DataColumn
				' Columns are added only while the grid has none, so later pages reuse the columns
				' built from the first page.
				If Me.MetadataDataGridView.ColumnCount = 0 Then
					For Each column In _dataTable.Columns
						If UpdateItemsMode Then
							If column.ColumnName <> AllListResources.Column_SharePointListID And column.ColumnName <> AllListResources.Column_SharePointListName Then
								AddColumn(Me.MetadataDataGridView, column.ColumnName, column.Caption)
							End If
						Else
							AddColumn(Me.MetadataDataGridView, column.ColumnName, column.Caption)
						End If
					Next
				End If

				' The columns are sized before any rows are added.
				Me.MetadataDataGridView.Invoke(New GeneralMethodCallBack(AddressOf ResizeGridview))

				' The lock is released so that the grid repaints once with its new columns, and it
				' is then taken again on the grid while the rows go in.
				GridView.LockWindowUpdate(IntPtr.Zero)
				Me.MetadataDataGridView.Refresh()
				GridView.LockWindowUpdate(Me.MetadataDataGridView.Handle)

				processStatusUpdater.MarqueeStyle = False
				processStatusUpdater.UpdaterUI.Refresh()
				' Rows are counted from 1, so the progress for row 250 of a 1000-row page is 25.
				' An empty page skips the loop, so there is no division by zero.
				For rowIndex = 1 To CInt(pageRowCount)
					If _stopLoading Then Exit For
					Dim row As DataRow = _dataTable.Rows(rowIndex - 1)

					Dim values(_columnCount - 1) As Object
					' The row's first column is skipped, so column 1 goes into slot 0 and each
					' later column moves left by one.
					If UpdateItemsMode Then
						For columnIndex As Integer = 1 To _columnCount - 1
							values(columnIndex - 1) = row.Item(columnIndex)
						Next
					Else
						For columnIndex As Integer = 0 To _columnCount - 1
							values(columnIndex) = row.Item(columnIndex)
						Next
					End If

					AddRow(Me.MetadataDataGridView, values)
					Erase values
					values = Nothing
					processStatusUpdater.OnProcessStatusUpdate(AllListResources.Action_LoadingRows, CInt((rowIndex / pageRowCount) * 100))
				Next
			Catch exception As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListResources.Text_DataFileViewerDialog_Name, ErrorType.Error, exception.Message)
			Finally
				processStatusUpdater.OnProcessStatusUpdate(AllListResources.Action_LoadingRows, 100)
				Me.Invoke(New GeneralMethodCallBack(AddressOf EnableNavigationButtons))
				GridView.LockWindowUpdate(IntPtr.Zero)
			End Try
		End Sub

		''' <summary>
		''' CreateCells builds the cells from the grid's columns. Rows.Add is marshalled through
		''' Invoke when called from a thread other than the grid's. A failed row is logged and
		''' skipped.
		''' </summary>
		Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values As Object())
			Try
				Dim row As New DataGridViewRow
				row.CreateCells(contentGridView, values)
				If contentGridView.InvokeRequired Then
					contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), New Object() {row})
				Else
					contentGridView.Rows.Add(row)
				End If
			Catch exception As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListResources.Text_DataFileViewerDialog_Name, ErrorType.Error, exception.Message)
			End Try
		End Sub


		''' <summary>
		''' Columns.Add returns the new column's index, which is used to make that column not
		''' sortable. A failure is logged as a warning together with the column name and caption.
		''' </summary>
		Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
			Try
				Dim index As Integer
				If contentGridView.InvokeRequired Then
					index = CType(contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), New Object() {columnName, caption}), Integer)
				Else
					index = contentGridView.Columns.Add(columnName, caption)
				End If
				contentGridView.Columns.Item(index).SortMode = DataGridViewColumnSortMode.NotSortable
			Catch exception As Exception
				ErrorLog.ActiveErrorLogWriter.WriteToLog(AllListResources.Text_DataFileViewerDialog_Name, ErrorType.Warning, _
					exception.Message, columnName, caption)
			End Try
		End Sub

		''' <summary>
		''' Always goes through Invoke, so the grid's handle must already exist.
		''' </summary>
		Private Sub ClearRows(ByVal contentGridView As DataGridView)
			contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
		End Sub

		Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
			_errorMessage = String.Empty
			processStatusUpdater.StartProcess(Me, AllListResources.Label_Back, Nothing)
			If Not String.IsNullOrEmpty(_errorMessage) Then
				MessageBox.Show(_errorMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End Sub

		Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
			_errorMessage = String.Empty
			processStatusUpdater.StartProcess(Me, AllListResources.Label_Next, Nothing)
			If Not String.IsNullOrEmpty(_errorMessage) Then
				MessageBox.Show(_errorMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		End Sub

		''' <summary>
		''' With a count of 2500 and _rowIndex 1000, both buttons are enabled and the status reads
		''' 1001, 2000 and 2500. At 2000, Next is disabled and the status reads 2001, 2500 and 2500.
		''' With a count of 0, Back is disabled and the status starts at 0 instead of 1.
		''' </summary>
		Private Sub EnableNavigationButtons()
			BackButton.Enabled = (_rowIndex <> 0) OrElse (_rowCount = 0)
			NextButton.Enabled = _rowIndex + PAGE_ROW_COUNT < _rowCount
			If _rowCount = 0 Then
				BackButton.Enabled = False
				StatusLabel.Text = CStr(_rowIndex) & AllListResources.Status_RowsUpTo & IIf(NextButton.Enabled, (_rowIndex + PAGE_ROW_COUNT), _rowCount) & AllListResources.Status_Of & _rowCount
			Else
				StatusLabel.Text = CStr(_rowIndex + 1) & AllListResources.Status_RowsUpTo & IIf(NextButton.Enabled, (_rowIndex + PAGE_ROW_COUNT), _rowCount) & AllListResources.Status_Of & _rowCount
			End If
		End Sub

		''' <summary>
		''' Automatic sizing is switched off before GridView.ResizeGridView sets the widths.
		''' </summary>
		Private Sub ResizeGridview()
			Me.MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
			GridView.ResizeGridView(MetadataDataGridView)
		End Sub

#End Region


#Region "CallBacks"
		''' <summary>
		''' The signatures match Columns.Add(name, caption), Rows.Add(row) and Rows.Clear, so those
		''' methods can be passed to Invoke.
		''' </summary>
		Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
		Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
		Private Delegate Sub ClearGridCallBack()
		Private Delegate Sub GeneralMethodCallBack()
#End Region
	End Class
End Namespace
