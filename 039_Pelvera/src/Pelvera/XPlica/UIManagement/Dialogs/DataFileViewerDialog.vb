' Shows rows of a paged data file or a caller-supplied DataTable in a grid, one page of up to
' PAGE_ROW_COUNT rows at a time, and can total webs, lists and items for the SharePoint URLs in
' that table. All loading runs through processStatusUpdater: Shown, Back, Next and Calculate each
' call StartProcess with a process name, and ProcessStart branches on that name to either compute
' sizes or fill the grid. Callers set DataFilePageReader, DataTable, RowCount and the mode
' properties before the form is shown. _rowIndex and _rowCount are the shared paging state that
' ProcessStart moves and EnableNavigationButtons reads, and the FormClosed handler closes the
' reader's connection.
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Exporting.Base
Imports Pelvera.XPlica
Imports Pelvera.Windows.Application.Logging
Imports System.Web
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Net
Imports Pelvera.Windows.Application.UI


Namespace Pelvera.XPlica.UIManagement.Dialogs
Public Class DataFileViewerDialog

#Region "Private fields"

#Region "Constants"
    ''' <summary>
    ''' Rows per page; ProcessStart steps and clamps _rowIndex by this amount, and
    ''' EnableNavigationButtons uses it to work out the page end.
    ''' </summary>
    Private Const PAGE_ROW_COUNT As Integer = 1000
#End Region

#Region "Members"
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True)
    Private _dataTable As DataTable
    Private _showSiteTemplate As Boolean = False
    ''' <summary>
    ''' Page source for metadata files; on each page load ReadPage fills its ContentTable, which
    ''' then replaces _dataTable.
    ''' </summary>
    Private _reader As IDataFilePageable

    ''' <summary>
    ''' When True the caller's _dataTable is shown in one pass without paging, so DataTable must be
    ''' set before the form is shown.
    ''' </summary>
    Private _itemsRemovalMode As Boolean
    Private _isMetaDataFile As Boolean = False
    Private _prepareRowCountByItself As Boolean = False
    Private _exportItemsMode As Boolean = False

    ''' <summary>
    ''' Zero-based index of the first row of the current page; every branch that moves it in
    ''' ProcessStart clamps it so it never goes below zero.
    ''' </summary>
    Private _rowIndex As Integer = 0
    ''' <summary>
    ''' Total rows in the source, either set by the caller through RowCount or read from the reader
    ''' when PrepareRowCountByItself is True.
    ''' </summary>
    Private _rowCount As Double = 0
    Private _columnCount As Integer = 0
    ''' <summary>
    ''' Set by the cancel handler and checked before each grid row is added, so cancelling stops a
    ''' page partway and keeps the rows already added.
    ''' </summary>
    Private _stopLoading As Boolean = False
#End Region

#Region "Compute Size Variables"
    Private _taskSettings As TaskSettings
    Private _inventoryText As String = Messages.AllListsInventoryText
    Private _sourceWeb As Microsoft.SharePoint.Client.Web = Nothing
    ''' <summary>
    ''' Credentials, authentication mode and STS provider come from the Calculate button's dialog
    ''' and are passed to the execute context for the compute-size pass.
    ''' </summary>
    Private _credentials As NetworkCredential
    Private _authenticationMode As SPAuthenticationMode
    Private _provider As StsProvider
    ''' <summary>
    ''' Running totals over all rows of _dataTable during the compute-size pass; reset to zero when
    ''' that pass starts and displayed by SetSize.
    ''' </summary>
    Private _totalWebs As Double = 0
    Private _totalLists As Double = 0
    Private _totalItems As Double = 0
#End Region

#End Region

#Region "Constructor"
    ''' <summary>
    ''' Lets the caller say whether the rows come from a paged metadata file; the other constructors
    ''' always assume one.
    ''' </summary>
    Public Sub New(ByVal isMetadataFile As Boolean)
        Me.InitializeComponent()
        _isMetaDataFile = isMetadataFile
    End Sub

    Public Sub New()
        Me.InitializeComponent()
        _isMetaDataFile = True
    End Sub

    ''' <summary>
    ''' Keeps the task settings before the designer initialisation runs.
    ''' </summary>
    Public Sub New(ByVal taskSettings As TaskSettings)
        _taskSettings = taskSettings
        Me.InitializeComponent()
        _isMetaDataFile = True
    End Sub
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Any failure while closing the reader's connection, including no reader having been set, is
    ''' logged rather than thrown.
    ''' </summary>
    Private Sub ShowMetadataForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Me.DataFilePageReader.CloseConnection()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.AppName, Messages.ErrorShowMetadata, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Forms titled DataFileViewer hide the size calculation controls; the DataShow process name
    ''' falls through to the first-page branch of ProcessStart.
    ''' </summary>
    Private Sub ShowMetadataForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.Refresh()
        If MyBase.Text = "DataFileViewer" Then
            CalculateButton.Visible = False
            SizeLabel.Visible = False
        End If
        processStatusUpdater.StartProcess(Me, Messages.DataShow, Nothing)
    End Sub

    ''' <summary>
    ''' Cancel only raises a flag; the row loop in ProcessStart checks it before each row.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
        _stopLoading = True
    End Sub

    ''' <summary>
    ''' Handles every process name: the compute-size name totals SharePoint objects for each table
    ''' row and returns early, while the other names move _rowIndex, load a page and fill the grid.
    ''' Errors are logged, and the Finally block updates either the size label or the navigation
    ''' buttons and storage totals, depending on the process.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Dim rowCounter As Integer = 0, perc As Double = 1000
        Try
            processStatusUpdater.MarqueeStyle = True
            GridView.BeginUpdate(MetadataDataGridView)
            ' Setting RowCount clears PrepareRowCountByItself, so the reader is asked for the
            ' total only on the first load.
            If _prepareRowCountByItself Then
                processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessStatusRowCount, 0)
                Me.RowCount = Me.DataFilePageReader.GetTotalRowCount()
            End If


            processStatusUpdater.CanCancel = True
            _stopLoading = False

            ' In the compute-size pass perc becomes the table's row count, so progress reaches 100
            ' on the last row; for example, row 50 of 200 reports 25.
            If e.ProcessName = Messages.ComputeSizeProcess Then
                _totalWebs = 0
                _totalLists = 0
                _totalItems = 0
                perc = Me._dataTable.Rows.Count
                Dim url As String = String.Empty
                ' For the ADFS form provider the user must confirm a credentials dialog first;
                ' cancelling ends the pass without totals, though the Finally block still calls
                ' SetSize.
                If Me._provider = StsProvider.ADFSForm Then
                    Using crd As New CredentialsDialog(url)
                        crd.ErrorMessage = Messages.RequestErrorMessage
                        crd.Caption = Messages.CredentialsDialogCaption
                        If crd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
                            Return
                        End If
                    End Using
                End If
                Dim context As New GenericExecuteContext(_credentials, RequestParityProvider.GetRequestParity(), _authenticationMode, _provider, Me.FindForm)
                ' The execute context writes to the shared task temp folder, so the folder is
                ' created if it is absent.
                If Not System.IO.Directory.Exists(TaskManagerBase.TempFolderPath) Then
                    System.IO.Directory.CreateDirectory(TaskManagerBase.TempFolderPath)
                End If
                Dim requestURL As String
                context.CustomTempPath = TaskManagerBase.TempFolderPath
                Dim rot As RemoteObjectType = RemoteObjectType.Web

                For Each contentDataRow As DataRow In Me._dataTable.Rows
                    Dim objType As String = String.Empty
                    Dim siteName As String = String.Empty
                    url = contentDataRow(Messages.SiteUrl).ToString()

                    ' Each recognised suffix picks the object type passed to
                    ' InitializeWebResource, cuts the URL back to the part before its last forward
                    ' slash and unescapes it; other URLs keep their text and default to the search
                    ' database type.
                    If url.EndsWith(Messages.BrowseContents) Then
                        objType = Messages.ContentDatabaseURL
                        url = Me.UnescapeDataString(url.Substring(0, url.LastIndexOf(Messages.ForwardSlash)))
                    ElseIf url.EndsWith(Messages.BrowseSearch) Then
                        objType = Messages.SearchDatabaseURL
                        url = Me.UnescapeDataString(url.Substring(0, url.LastIndexOf(Messages.ForwardSlash)))
                    ElseIf url.EndsWith(Messages.BrowseChildUsageReports) Then
                        objType = Messages.SiteCollectionCache
                        url = Me.UnescapeDataString(url.Substring(0, url.LastIndexOf(Messages.ForwardSlash)))
                    ElseIf url.EndsWith(Messages.BrowseRoleDefinition) Then
                        objType = Messages.DefaultAzmanConfiguration
                        url = Me.UnescapeDataString(url.Substring(0, url.LastIndexOf(Messages.ForwardSlash)))
                    Else
                        objType = Messages.SearchDatabaseURL
                    End If


                    ' Trailing slashes are removed so the later case-insensitive comparison with
                    ' the opened web's Url can match.
                    If url.Trim().EndsWith(Messages.ForwardSlash) Then
                        url = url.Trim().TrimEnd(New Char() {"/"c})
                    End If
                    requestURL = String.Empty

                    Dim objContext As RemoteObjects.RemoteWeb

                    objContext = context.OpenWeb(url, requestURL, Nothing)

                    ' A URL equal to the opened web's own Url names the web itself, so that web's
                    ' web, list and item totals are added; otherwise the URL points inside the web
                    ' and is resolved to the object it names.
                    If String.Equals(objContext.Url, url, StringComparison.InvariantCultureIgnoreCase) Then
                        objContext.InitializeWebResource(processStatusUpdater, objType, True, True)
                        _totalWebs += objContext.TotalWebs
                        _totalLists += objContext.TotalLists
                        _totalItems += objContext.TotalItems
                    Else
                        Dim rObject As Object = objContext.GetOriginalRemoteObject(url, rot)
                        ' The Select reads rot after GetOriginalRemoteObject: a list adds one list
                        ' plus its items, a folder adds the count CountItems leaves in i, a list
                        ' item or library adds one item, and other types add nothing.
                        Select Case rot
                            Case RemoteObjectType.List
                                Dim rob As RemoteObjects.RemoteList = CType(rObject, RemoteObjects.RemoteList)
                                _totalLists += 1
                                _totalItems += rob.GetItemsCount()
                            Case RemoteObjectType.Folder
                                Dim i As Integer = 0
                                Dim folder As RemoteObjects.RemoteFolder = CType(rObject, RemoteObjects.RemoteFolder)
                                folder.CountItems(folder, i)
                                _totalItems += Convert.ToDouble(i)
                            Case RemoteObjectType.listItem, RemoteObjectType.Library
                                _totalItems += 1
                            Case Else
                        End Select
                    End If

                    rowCounter = rowCounter + 1
                    processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessStatusComputingStatistics, CType((rowCounter / perc * 100), Integer))
                Next
                Return
            End If

            ' Each page replaces the previous one, so existing grid rows are cleared while the
            ' columns are kept.
            ClearRows(Me.MetadataDataGridView)
            ' Next steps forward one page, and an index that passes the total is set to one page
            ' before the total; with 2500 rows, 1000 becomes 2000, while 3000 becomes 1500.
            ' Previous steps back and stops at zero, and any other process name restarts at the
            ' first page.
            If e.ProcessName = Messages.DataFileShowNext Then
                _rowIndex += PAGE_ROW_COUNT
                If _rowIndex > _rowCount Then
                    _rowIndex = _rowCount - PAGE_ROW_COUNT
                End If
                If _rowIndex < 0 Then
                    _rowIndex = 0
                End If
            ElseIf e.ProcessName = Messages.DataFileShowPrevious Then
                _rowIndex -= PAGE_ROW_COUNT
                If _rowIndex < 0 Then
                    _rowIndex = 0
                End If
            Else
                _rowIndex = 0
            End If

            ' Paged mode reads the current page for metadata files, replacing _dataTable, while
            ' non-metadata tables are shown as the caller set them. In removal mode the title
            ' depends on which size or URL column the table has, and the paging buttons are
            ' hidden.
            If Not _itemsRemovalMode Then
                If _isMetaDataFile Then
                    Me.DataFilePageReader.ReadPage(_rowIndex, PAGE_ROW_COUNT)

                    Me._dataTable = Me.DataFilePageReader.ContentTable
                End If
                buttonOk.Visible = False
                storageLbl.Visible = False
            Else
                If _dataTable.Columns.Contains(Messages.SizeColumn) Then
                    MyBase.Text = Messages.ShowSize
                    Close_Button.Text = Messages.CloseButton
                    buttonOk.Visible = False
                ElseIf _dataTable.Columns.Contains(Messages.ShowWebURLColumn) Then
                    MyBase.Text = Messages.RemoveItemsWithAugment
                    buttonOk.Visible = False
                    storageLbl.Visible = False
                Else
                    MyBase.Text = Messages.SelectItemsForDeleteWithPercent
                    buttonOk.Visible = False
                    storageLbl.Visible = False
                End If

                MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                BackButton.Visible = False
                NextButton.Visible = False
            End If

            ' perc now holds the row count of the loaded table, so the loop below covers exactly
            ' the rows of this page.
            Me._columnCount = Me._dataTable.Columns.Count
            perc = Me._dataTable.Rows.Count
            ' Columns are built only on the first load, and later pages reuse them. Export mode
            ' keeps only the URL, hidden flag, document icon, item size and site template columns,
            ' and in any mode the site template column appears only when ShowSiteTemplate is set.
            If Me.MetadataDataGridView.ColumnCount = 0 Then
                For Each column As DataColumn In Me._dataTable.Columns
                    If Not Me.ExportItemsMode OrElse (column.ColumnName = Messages.SiteUrl Or column.ColumnName = Messages.ColumnIsHidden Or column.ColumnName = "DocumentIcon" Or column.ColumnName = Messages.ItemSizeColumn Or column.ColumnName = Messages.SiteTemplateName) Then
                        If column.ColumnName <> Messages.SiteTemplateName Then
                            AddColumn(Me.MetadataDataGridView, column.ColumnName, column.Caption)
                        ElseIf (_showSiteTemplate) Then
                            AddColumn(Me.MetadataDataGridView, column.ColumnName, column.Caption)
                        End If
                    End If
                Next
            End If

            ' Column widths are sized first; the window lock is then briefly released and the grid
            ' refreshed so the headers paint before rows arrive, and the lock stays on until the
            ' Finally block.
            Me.MetadataDataGridView.Invoke(New GeneralMethodCallBack(AddressOf Me.ResizeGridview))
            GridView.LockWindowUpdate(IntPtr.Zero)
            Me.MetadataDataGridView.Refresh()
            GridView.LockWindowUpdate(Me.MetadataDataGridView.Handle)

            Dim columnCount As Integer = 0

            processStatusUpdater.MarqueeStyle = False
            processStatusUpdater.UpdaterUI.Refresh()

            ' Each grid row is built by looking up the DataRow by grid column name, so cell order
            ' follows the grid's columns rather than the table's.
            For rowCounter = 1 To perc
                If _stopLoading = True Then
                    Exit For
                End If

                Dim contentDataRow As DataRow = Me._dataTable.Rows(rowCounter - 1)
                Dim tmp(Me.MetadataDataGridView.ColumnCount - 1) As Object

                For columnCount = 0 To Me.MetadataDataGridView.ColumnCount - 1
                    tmp(columnCount) = contentDataRow(Me.MetadataDataGridView.Columns(columnCount).Name)
                Next

                Me.AddRow(Me.MetadataDataGridView, tmp)
                tmp = Nothing


                ' Progress is rowCounter over the page's row count; for example, row 300 of 1000
                ' reports 30 percent.
                processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessStatusCompletedStatistics, CType((rowCounter / perc * 100), Integer))

            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.DataViewerErrorSource, Messages.ShowDataViewerErrorTitle, ex.Message)
        Finally
            ' Compute-size runs always show the totals. Load runs report completion, enable paging
            ' except in removal mode, and sum the size columns of the rows now in the grid.
            If e.ProcessName = Messages.ComputeSizeProcess Then
                Me.Invoke(New GeneralMethodCallBack(AddressOf Me.SetSize))
                GridView.LockWindowUpdate(IntPtr.Zero)
            Else
                processStatusUpdater.OnProcessStatusUpdate(Messages.ProcessStatusCompletedStatistics, 100)

                If Not _itemsRemovalMode Then
                    Me.Invoke(New GeneralMethodCallBack(AddressOf Me.EnableNavigationButtons))
                End If
                GridView.LockWindowUpdate(IntPtr.Zero)
                If Me.MetadataDataGridView.Columns.Contains(Messages.FileSizeColumn) Then
                    Dim totalSizeInMegaBytes As Double = 0
                    Dim totalsizeInBytes As Double = 0
                    ' Both FileSizeColumn and SizeColumn are read for every grid row, and each sum
                    ' is rounded to two decimals for the storage label.
                    For Each item As DataGridViewRow In Me.MetadataDataGridView.Rows
                        totalSizeInMegaBytes += Convert.ToDouble(item.Cells(Messages.FileSizeColumn).Value.ToString())
                        totalsizeInBytes += Convert.ToDouble(item.Cells(Messages.SizeColumn).Value.ToString())
                    Next
                    storageLbl.Text = Messages.SizeLabel & Math.Round(totalsizeInBytes, 2) & Messages.Kbytes & System.Environment.NewLine & Messages.SizeWithoutOverheadLabel & Math.Round(totalSizeInMegaBytes, 2) & Messages.Kbytes
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Trailing slashes and backslashes are trimmed before decoding. If Uri.UnescapeDataString
    ''' throws, the failure is logged and HttpUtility.UrlDecode is tried, with backslashes turned
    ''' into forward slashes; if that also throws, an empty string is returned.
    ''' </summary>
    Private Function UnescapeDataString(ByVal url As String) As String
        Dim BrowseUrl As String = String.Empty
        url = url.TrimEnd("/"c, "\"c)
        Try
            BrowseUrl = Uri.UnescapeDataString(url)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.UnescapeDataStringLogTitle, Messages.UnescapeDataStringLogDescription, New Object() {url, ex.Message})
            Try
                BrowseUrl = HttpUtility.UrlDecode(url)
                BrowseUrl = BrowseUrl.Replace("\"c, "/"c)
            Catch
                BrowseUrl = String.Empty
            End Try
        End Try
        Return BrowseUrl
    End Function

    ''' <summary>
    ''' Cells are created from the grid's columns and filled from values in column order. The add is
    ''' marshalled to the grid's thread when needed, and on failure the row is skipped and the error
    ''' logged.
    ''' </summary>
    Private Sub AddRow(ByVal contentGridView As DataGridView, ByVal values() As Object)
        Try
            Dim aRow As DataGridViewRow = New DataGridViewRow()
            aRow.CreateCells(contentGridView, values)
            If contentGridView.InvokeRequired Then
                contentGridView.Invoke(New AddGridViewRowCallBack(AddressOf contentGridView.Rows.Add), aRow)
            Else
                contentGridView.Rows.Add(aRow)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.AppName, Messages.DataFileAddRowToGrid, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The index returned by Columns.Add is used to turn off sorting, so header clicks cannot
    ''' reorder a page's rows.
    ''' </summary>
    Private Sub AddColumn(ByVal contentGridView As DataGridView, ByVal columnName As String, ByVal caption As String)
        Try
            Dim newColumnPosition As Integer

            If contentGridView.InvokeRequired Then
                newColumnPosition = contentGridView.Invoke(New AddGridViewColumnCallBack(AddressOf contentGridView.Columns.Add), columnName, caption)
            Else
                newColumnPosition = contentGridView.Columns.Add(columnName, caption)
            End If
            contentGridView.Columns(newColumnPosition).SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.AppName, Messages.GenericAddColumnTitle, New Object() {ex.Message, columnName, caption})
        End Try
    End Sub

    ''' <summary>
    ''' Always goes through Invoke, which needs the grid's handle to exist.
    ''' </summary>
    Private Sub ClearRows(ByVal contentGridView As DataGridView)
        contentGridView.Invoke(New ClearGridCallBack(AddressOf contentGridView.Rows.Clear))
    End Sub
#End Region

#Region "Events Handlers"
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        processStatusUpdater.StartProcess(Me, Messages.DataFileShowPrevious, Nothing)
    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        processStatusUpdater.StartProcess(Me, Messages.DataFileShowNext, Nothing)
    End Sub

    ''' <summary>
    ''' Back is enabled once past the first page, and Next while another page remains. The label
    ''' shows the one-based first row, then either the page end or the total on the last page, then
    ''' the total; index 1000 of 2500 shows 1001, 2000 and 2500, while index 2000 shows 2001, 2500
    ''' and 2500.
    ''' </summary>
    Private Sub EnableNavigationButtons()
        BackButton.Enabled = (_rowIndex <> 0) OrElse (_rowCount = 0)
        NextButton.Enabled = (_rowIndex + PAGE_ROW_COUNT) < _rowCount
        StatusLabel.Text = (CType(_rowIndex + 1, String) & Messages.RowNumberRangeDelimiter) & IIf(NextButton.Enabled, (_rowIndex + PAGE_ROW_COUNT), _rowCount) & Messages.RowNumberTotalRowsDelimiter & _rowCount
    End Sub

    ''' <summary>
    ''' Shows the web, list and item totals gathered by the compute-size pass.
    ''' </summary>
    Private Sub SetSize()
        SizeLabel.Visible = True
        SizeLabel.Text = String.Format(Messages.SiteStatistics, _totalWebs.ToString(), _totalLists.ToString(), _totalItems.ToString())
    End Sub

    ''' <summary>
    ''' Auto-sizing is turned off before GridView.ResizeGridView sets the widths.
    ''' </summary>
    Private Sub ResizeGridview()
        Me.MetadataDataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        GridView.ResizeGridView(MetadataDataGridView)
    End Sub

    ''' <summary>
    ''' Prefills the current Windows domain and user with legacy authentication, maps the chosen
    ''' authentication mode to an STS provider, and starts the compute-size process only when the
    ''' dialog returns OK. The dialog is disposed in both cases.
    ''' </summary>
    Private Sub CalculateButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CalculateButton.Click
        Dim credentialsDialog As New SourceCredentialDialog(False)
        credentialsDialog.UserName = Environment.UserDomainName & "\"c & Environment.UserName
        credentialsDialog.Authentication = SPAuthenticationMode.Legacy
        If credentialsDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me._credentials = credentialsDialog.Credentials
            Me._authenticationMode = credentialsDialog.Authentication

            If _authenticationMode = SPAuthenticationMode.SharePointOnline Then
                _provider = StsProvider.SharePointOnlineSTS
            ElseIf (_authenticationMode = SPAuthenticationMode.SharePoint_2013_ADFS_Form) Then
                _provider = StsProvider.ADFSForm
            Else
                _provider = StsProvider.None
            End If
            Me.Refresh()
            processStatusUpdater.StartProcess(Me, Messages.ComputeSizeProcess, Nothing)
        End If
        credentialsDialog.Dispose()
    End Sub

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
    ''' Setting this marks the count as supplied, so ProcessStart will not query the reader for it.
    ''' </summary>
    Public Property RowCount() As Double
        Get
            Return _rowCount
        End Get
        Set(ByVal value As Double)
            Me.PrepareRowCountByItself = False
            _rowCount = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the table restarts paging at row zero; the value must not be Nothing because its
    ''' column count is read.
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

    ''' <summary>
    ''' Only True changes the title; setting False leaves the title as it is.
    ''' </summary>
    Public Property ExportItemsMode() As Boolean
        Get
            Return _exportItemsMode
        End Get
        Set(ByVal value As Boolean)
            _exportItemsMode = value
            If value Then
                Me.Text = Messages.FileExportText
            End If
        End Set
    End Property

    Public Property ItemsRemovalMode() As Boolean
        Get
            Return _itemsRemovalMode
        End Get
        Set(ByVal value As Boolean)
            _itemsRemovalMode = value
        End Set
    End Property

    Public Property ShowSiteTemplate() As Boolean
        Get
            Return _showSiteTemplate
        End Get
        Set(ByVal value As Boolean)
            _showSiteTemplate = value
        End Set
    End Property
#End Region

#Region "Callback methods"
    ''' <summary>
    ''' Delegate shapes matching Columns.Add, Rows.Add, Rows.Clear and parameterless form methods,
    ''' used with Invoke to run them on the grid's thread.
    ''' </summary>
    Private Delegate Function AddGridViewColumnCallBack(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Function AddGridViewRowCallBack(ByVal row As DataGridViewRow) As Integer
    Private Delegate Sub ClearGridCallBack()
    Private Delegate Sub GeneralMethodCallBack()
#End Region

End Class
End Namespace
