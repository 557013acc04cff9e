' Shows the results of an import run in three paged grids: a summary grid filled one page at a
' time from PagewiseReader, and details and errors grids read over OLE DB from the log under
' ActivityLogPath. Toolbar buttons switch ViewTabControl between tabs 0, 1 and 2, and the first
' time a view is opened they start processStatusUpdater with a navigation key and a Boolean. Its
' ProcessStart handler then sends the work to ListSelectedObjects when Summary is checked, and
' otherwise to GetSelectedDetails, with the Boolean choosing the errors grid. Each view keeps its
' own zero-based row offset and row total. DisplayKnobStatus turns the offset and total of the
' visible tab into the enabled state of the four navigation buttons and the status text. Grid
' changes go through Invoke delegates, because the updater is created with BackgroundThread usage.
Imports System.IO
Imports System.Data.OleDb

Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Usage
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports TaskWizard
Imports Contracts
Imports FileSystemUtilities

Namespace ActivityDialogs
Partial Public Class ImportResultsForm

    ''' <summary>
    ''' Declared WithEvents so that ProcessStart and ProcessCancel reach the handlers below. Each
    ''' StartProcess call in this form passes a process name, which is a navigation key or a view
    ''' key, and a Boolean. The ProcessStart handler reads that Boolean back by casting
    ''' e.ProcessStartInfo.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(True, ProcessStartThreadUsage.BackgroundThread)

    ''' <summary>
    ''' Cleared before each navigation request; after StartProcess returns, a message box is shown
    ''' only if the text is non-empty.
    ''' </summary>
    Private popupMessage As String = String.Empty

    ''' <summary>
    ''' Becomes True in the Finally of the Shown handler, whether or not that handler succeeds.
    ''' btndetails and Buttonerror do nothing while it is False, and they set it False briefly while
    ''' unchecking the other toolbar button.
    ''' </summary>
    Private _datagridiniated As Boolean = False

    ''' <summary>
    ''' Prefix that GetSelectedDetails joins with ResourceStrings.egs to build the OLE DB connection
    ''' string for the details and errors data.
    ''' </summary>
    Public Property ActivityLogPath As String = String.Empty
    ''' <summary>
    ''' Compared with ResourceStrings.җ throughout the form. That value selects a reduced column
    ''' layout for all three grids and keeps Label3, lblTotal and ErrorsLabel hidden.
    ''' </summary>
    Public Property TaskType As String = String.Empty
    Public Property TaskName As String = String.Empty
    ''' <summary>
    ''' Written into the TimeStamp label when the form is shown.
    ''' </summary>
    Public Property lastRun As DateTime

    ''' <summary>
    ''' Set by the ProcessCancel handler and reset to False at the start of each details or errors
    ''' load. The row loops test it after every row and stop when it is set.
    ''' </summary>
    Private _cancelRequested As Boolean = False

    ''' <summary>
    ''' Reset to False at the start of ListSelectedObjects; its row loop exits as soon as the flag
    ''' reads True.
    ''' </summary>
    Private _loading As Boolean = False

    ''' <summary>
    ''' Rows per page in all three views. Every navigation step moves the offset by this amount.
    ''' AddDataGridColumn also uses it as the pixel width of the status image column.
    ''' </summary>
    Private Const pageSize As Integer = 50

    Private Const DefaultPageSize As Integer = 1000

    ''' <summary>
    ''' Column count of the current summary DataTable. ListSelectedObjects uses it to size each row
    ''' array, which gets _ColumnCount + 1 slots because VB array bounds are inclusive.
    ''' </summary>
    Private _ColumnCount As Integer = 0

    ''' <summary>
    ''' Zero-based row offset of the first summary row on screen. It is not a page index: it moves
    ''' in steps of pageSize and is passed straight to ReadAsPage.
    ''' </summary>
    Private _ActiveImportReportPageNumber As Integer = 0

    ''' <summary>
    ''' Total number of summary rows. After each page read it is replaced with
    ''' PagewiseReader.TotalSourceCount. DataSummaryRowCount exposes it.
    ''' </summary>
    Private _TotalCount As Integer = 0

    Private _DataTable As System.Data.DataTable
    ''' <summary>
    ''' The setter returns the summary paging to the first row and caches the column count.
    ''' Assigning Nothing fails at the Columns access.
    ''' </summary>
    Public Property DataTable() As System.Data.DataTable
        Get
            Return _DataTable
        End Get

        Set(ByVal value As System.Data.DataTable)
            _DataTable = value
            _ActiveImportReportPageNumber = 0
            _ColumnCount = _DataTable.Columns.Count
        End Set
    End Property

    Private _PagewiseReader As Pelvera.Dockit.Importing.Model.IReadPage
    ''' <summary>
    ''' Must be assigned before the summary view loads. ListSelectedObjects calls ReadAsPage on it
    ''' and then takes ContentTable and TotalSourceCount from it. If it is missing, the resulting
    ''' exception is caught and logged there.
    ''' </summary>
    Public Property PagewiseReader() As Pelvera.Dockit.Importing.Model.IReadPage
        Get
            Return _PagewiseReader
        End Get

        Set(ByVal value As Pelvera.Dockit.Importing.Model.IReadPage)
            _PagewiseReader = value
        End Set
    End Property

    Private _ItemsToImportMode As Boolean = False
    ''' <summary>
    ''' When True, ListSelectedObjects leaves the DataTable column named ResourceStrings.ή out of
    ''' the summary grid.
    ''' </summary>
    Public Property ItemsToImportMode() As Boolean
        Get
            Return _ItemsToImportMode
        End Get
        Set(ByVal value As Boolean)
            _ItemsToImportMode = value
        End Set
    End Property

    Private _PrepareRowCountByItself As Boolean = False
    ''' <summary>
    ''' Setting DataRowCount, DataErrorRowCount or DataSummaryRowCount resets this flag to False.
    ''' </summary>
    Public Property PrepareRowCountByItself() As Boolean
        Get
            Return _PrepareRowCountByItself
        End Get

        Set(ByVal value As Boolean)
            _PrepareRowCountByItself = value
        End Set
    End Property

    Private _ItemsImportedCount As Integer = 0

    ''' <summary>
    ''' Zero-based row offset of the first row shown in the details grid. It is moved in steps of
    ''' pageSize by GetSelectedDetails.
    ''' </summary>
    Private _uiStartLine As Integer = 0

    Private _DataRowCount As Double = 0
    ''' <summary>
    ''' Total number of details rows. GetSelectedDetails sets it from its count query on every
    ''' details load. It is a Double but is compared directly with Integer offsets.
    ''' </summary>
    Public Property DataRowCount() As Double
        Get
            Return _DataRowCount
        End Get
        Set(ByVal value As Double)
            _PrepareRowCountByItself = False
            _DataRowCount = value
        End Set
    End Property

    Private _uistartlineDetails As Integer = 0

    ''' <summary>
    ''' Zero-based row offset of the first row shown in the errors grid. It is handled exactly like
    ''' _uiStartLine, but only when the errors flag is True.
    ''' </summary>
    Private _ErrorstartLine As Integer = 0

    Private _DataErrorRowCount As Double = 0
    ''' <summary>
    ''' Total number of error rows. GetSelectedDetails sets it from the ResourceStrings.egu count
    ''' query on every errors load.
    ''' </summary>
    Public Property DataErrorRowCount() As Double
        Get
            Return _DataErrorRowCount
        End Get
        Set(ByVal value As Double)
            _PrepareRowCountByItself = False
            _DataErrorRowCount = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by _TotalCount. The setter converts with CInt, which rounds to the nearest integer
    ''' with ties going to even, so 12.5 is stored as 12. Values above Integer.MaxValue throw
    ''' OverflowException.
    ''' </summary>
    Public Property DataSummaryRowCount() As Double
        Get
            Return _TotalCount
        End Get
        Set(ByVal value As Double)
            _PrepareRowCountByItself = False
            _TotalCount = CInt(value)
        End Set
    End Property

    Private _buttonstatusDetails As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Swaps the menu strip's default renderer for ButtonHighlightRenderer.
        MenuToolStrip.Renderer = New ButtonHighlightRenderer()
    End Sub

    ''' <summary>
    ''' Runs the work for every StartProcess call. A checked Summary button always wins and passes
    ''' the process name on as the summary navigation key, and in that case ProcessStartInfo is
    ''' never read. Otherwise ProcessStartInfo must hold a Boolean: True loads the errors grid and
    ''' False loads the details grid. A process named ResourceStrings.Һ always loads the errors
    ''' grid, whatever the flag says.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        If SummaryToolStripButton.Checked Then
            ListSelectedObjects(e.ProcessName)
        Else
            Dim cancelHandlerEnabled As Boolean

            cancelHandlerEnabled = CType(e.ProcessStartInfo, Boolean)

            If e.ProcessName = ResourceStrings.Һ() Then
                Me.GetSelectedDetails(ResourceStrings.Һ(), True)
            ElseIf cancelHandlerEnabled = True Then
                GetSelectedDetails(e.ProcessName, True)
            Else
                GetSelectedDetails(e.ProcessName, False)
            End If
        End If
    End Sub

    Private Sub processStatusUpdater_ProcessCancel(ByVal sender As System.Object, ByVal e As Pelvera.Windows.Application.UI.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel

        ' GetSelectedDetails checks this flag after each row, alongside the updater's own
        ' IsCancelRequested.
        _cancelRequested = True

    End Sub

    ''' <summary>
    ''' Centers the form on the full bounds of the primary screen. For a 1920 x 1080 screen and an
    ''' 800 x 600 form, (1920 - 800) / 2 and (1080 - 600) / 2 place it at (560, 240).
    ''' </summary>
    Private Sub CenterWindow()
        Dim screenHeight As Integer
        Dim screenWidth As Integer
        screenWidth = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        screenHeight = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
        Dim midWidth As Integer = screenWidth - Me.Width
        Dim midHeight As Integer = screenHeight - Me.Height
        Me.Location = New System.Drawing.Point(CInt(midWidth / 2), CInt(midHeight / 2))
    End Sub

    ''' <summary>
    ''' Sorts a summary path by its suffix. It returns the key that myClickcount switches on, and
    ''' through selectQuery it returns the path with the suffix removed. The cut keeps the text
    ''' before the last occurrence of the matching marker and also drops the character just before
    ''' the marker: a marker at index 10 leaves characters 0 to 8. If no suffix matches, it returns
    ''' ResourceStrings.Θ with selectQuery equal to Filter. If the marker is missing, LastIndexOf
    ''' gives -1 and Substring throws; the Catch then restores selectQuery to Filter, and the key
    ''' stays Θ.
    ''' </summary>
    Private Function Getquery(ByVal Filter As String, ByRef selectQuery As String) As String
        Dim query As String = ResourceStrings.Θ()
        selectQuery = Filter
        Try
            If (Filter.EndsWith(ResourceStrings.Ι())) Then
                selectQuery = Filter.Substring(0, Filter.LastIndexOf(ResourceStrings.eid()) - 1)
                query = ResourceStrings.Θ()
            ElseIf Filter.EndsWith(ResourceStrings.Λ()) Then
                selectQuery = Filter.Substring(0, Filter.LastIndexOf(ResourceStrings.eie()) - 1)
                query = ResourceStrings.Μ()
            ElseIf Filter.EndsWith(ResourceStrings.Ξ()) Then
                selectQuery = Filter.Substring(0, Filter.LastIndexOf(ResourceStrings.eif()) - 1)
                query = ResourceStrings.Ο()
            ElseIf Filter.EndsWith(ResourceStrings.Π()) Then
                selectQuery = Filter.Substring(0, Filter.LastIndexOf(ResourceStrings.ecz()) - 1)
                query = ResourceStrings.Ρ()
            End If
        Catch ex As Exception
            selectQuery = Filter
        End Try
        Return query
    End Function

    ''' <summary>
    ''' s comes from FileUtilities.EnumerateFiles, total from DirectoryCounter.ListDirectories, and dcfileCount holds
    ''' the byte count. Which of them are filled depends on the key from Getquery. All three are
    ''' reset to 0 first and again on any exception, so an unreadable path shows zeros instead of
    ''' ending the summary. Every walk recurses except for Ρ, which stays at the top level.
    ''' </summary>
    Private Sub myClickcount(ByVal Filter As String, ByVal selectQuery As String, ByRef s As Integer, ByRef total As Integer, ByRef dcfileCount As Long)
        Try
            s = 0
            total = 0
            dcfileCount = 0
            ' Only the key from Getquery decides which counts are computed. A Θ key gives the size
            ' of a single file, or recursive file and directory counts when the path is not a
            ' file.
            Select Case selectQuery
                Case ResourceStrings.Θ()
                    If FileUtilities.IsFile(Filter) Then
                        dcfileCount = FileUtilities.GetFileLength(Filter)
                    Else
                        s = FileUtilities.EnumerateFiles(Filter, SearchOption.AllDirectories, dcfileCount).Count
                        total = DirectoryCounter.ListDirectories(Filter, SearchOption.AllDirectories).Count
                    End If

                Case ResourceStrings.Ϋ()
                    dcfileCount = FileUtilities.GetFileLength(Filter)
                    s = 1
                    total = 0

                Case ResourceStrings.Ο()
                    s = FileUtilities.EnumerateFiles(Filter, SearchOption.AllDirectories, dcfileCount).Count
                    total = 0

                Case ResourceStrings.Μ()

                    dcfileCount = 0
                    s = 0
                    total = DirectoryCounter.ListDirectories(Filter, SearchOption.AllDirectories).Count

                Case ResourceStrings.Ρ()

                    s = FileUtilities.EnumerateFiles(Filter, SearchOption.TopDirectoryOnly, dcfileCount).Count
                    total = 0

                ' Any unrecognised key leaves all three outputs at zero, the same result as a
                ' failed walk.
                Case Else
                    s = 0
                    total = 0
                    dcfileCount = 0

            End Select
        Catch ex As Exception
            s = 0
            total = 0
            dcfileCount = 0
        End Try
    End Sub

    ''' <summary>
    ''' Builds the totals text from three numeric strings, which hold a success count, an error
    ''' count and a byte size. A null, empty or ResourceStrings.drm size shows the Η placeholder;
    ''' any other size is parsed and passed to FormatBytes, and Long.Parse throws on text that is
    ''' not numeric. The counts are compared with numbers, so VB converts them to Double. ("0", "1",
    ''' size) picks format eib with the error count. ("1", "0", "2048") picks eic with 1 and the
    ''' formatted 2048 bytes. Every other pair, for example ("5", "2"), uses egm with both counts
    ''' and the size.
    ''' </summary>
    Private Function GetTotalPageCount(ByVal detailsPageCount As String, ByVal errorPageCount As String, ByVal dcSize As String) As String
        Dim totalpages As String = ResourceStrings.ehp()

        Dim dcfilesize As String = ResourceStrings.Η()

        If String.IsNullOrEmpty(dcSize) Or dcSize = ResourceStrings.drm() Then
            dcfilesize = ResourceStrings.Η()
        Else
            Dim samplesize As Long
            samplesize = Long.Parse(If(String.IsNullOrEmpty(dcSize) Or dcSize = ResourceStrings.drm(), ResourceStrings.drm(), dcSize))
            dcfilesize = FileUtilities.FormatBytes(samplesize)
        End If
        If detailsPageCount = 0 And errorPageCount = 1 Then
            totalpages = String.Format(ResourceStrings.eib(), errorPageCount)
        ElseIf errorPageCount = 0 And detailsPageCount = 1 Then
            totalpages = String.Format(ResourceStrings.eic(), detailsPageCount, dcfilesize)

        Else
            totalpages = String.Format(ResourceStrings.egm(), detailsPageCount, errorPageCount, dcfilesize)
        End If
        Return totalpages
    End Function

    ''' <summary>
    ''' Adds the dro, drp and ehv columns of the current reader row to three running totals kept as
    ''' strings. DBNull or drm counts as 0, so a total of "3" plus a column holding "4" becomes "7".
    ''' Any exception is swallowed and the remaining totals are left untouched. The return value is
    ''' always Nothing, so results come back only through the ByRef arguments.
    ''' </summary>
    Private Function GetNativeAreaRowCount(ByVal reader As OleDbDataReader, ByRef rowSuccessCount As String, ByRef rowErrorCount As String, ByRef rowTotalCount As String) As String
        Try

            rowSuccessCount = CStr(CDbl(rowSuccessCount) + fnGetLongValue(CStr(IIf(reader.Item(ResourceStrings.dro()) IsNot DBNull.Value And reader.Item(ResourceStrings.dro()).ToString() <> ResourceStrings.drm(), reader.Item(ResourceStrings.dro()).ToString(), ResourceStrings.drm()))))
            rowErrorCount = CStr(CDbl(rowErrorCount) + fnGetLongValue(CStr(IIf(reader.Item(ResourceStrings.drp()) IsNot DBNull.Value And reader.Item(ResourceStrings.drp()).ToString() <> ResourceStrings.drm(), reader.Item(ResourceStrings.drp()).ToString(), ResourceStrings.drm()))))
            rowTotalCount = CStr(CDbl(rowTotalCount) + fnGetLongValue(CStr(IIf(reader.Item(ResourceStrings.ehv()) IsNot DBNull.Value And reader.Item(ResourceStrings.ehv()).ToString() <> ResourceStrings.drm(), reader.Item(ResourceStrings.ehv()).ToString(), ResourceStrings.drm()))))

        Catch ex As Exception

        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Turns a numeric string into a Long. Nothing, the empty string and ResourceStrings.drm all
    ''' give 0. Any other text goes to Long.Parse, which throws on text that is not numeric, so
    ''' callers must catch.
    ''' </summary>
    Private Function fnGetLongValue(ByVal filesize As String) As Long
        Dim samplesize As Long = 0
        If filesize = Nothing Then
            Return 0
        ElseIf String.IsNullOrEmpty(filesize) OrElse filesize = ResourceStrings.drm() Then
            Return 0
        Else
            Dim bytes As Long
            bytes = Long.Parse(If(String.IsNullOrEmpty(filesize) OrElse filesize = ResourceStrings.drm(), ResourceStrings.drm(), filesize))
            samplesize = bytes
            Return samplesize
        End If
    End Function
#Region "Methods"
    ''' <summary>
    ''' Checks exactly one of the three view buttons and starts that view's first load. A button's
    ''' Tag records whether its view was loaded: CBool of a Tag that is Nothing or False triggers
    ''' the load. The IIf afterwards sets the Tag to True in every case.
    ''' </summary>
    Private Sub ToggleViewButtons(ByVal button As ToolStripButton)
        If button Is SummaryToolStripButton Then
            SummaryToolStripButton.Checked = True
            DetailsToolStripButton.Checked = False
            ErrorsToolStripButton.Checked = False


            If Not CBool(SummaryToolStripButton.Tag) Then
                processStatusUpdater.StartProcess(Me, String.Empty, False)
            End If
            SummaryToolStripButton.Tag = IIf(SummaryToolStripButton.Tag = True, True, True)

        ElseIf button Is DetailsToolStripButton Then
            SummaryToolStripButton.Checked = False
            DetailsToolStripButton.Checked = True
            ErrorsToolStripButton.Checked = False

            If Not CBool(DetailsToolStripButton.Tag) Then
                btndetails()
            End If
            DetailsToolStripButton.Tag = IIf(DetailsToolStripButton.Tag = True, True, True)

        ElseIf button Is ErrorsToolStripButton Then
            SummaryToolStripButton.Checked = False
            DetailsToolStripButton.Checked = False
            ErrorsToolStripButton.Checked = True


            If Not CBool(ErrorsToolStripButton.Tag) Then
                Buttonerror()
            End If
            ErrorsToolStripButton.Tag = IIf(ErrorsToolStripButton.Tag = True, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the navigation buttons and status text for the visible tab. Tab 0 uses the summary
    ''' offset and total, tab 1 the details pair and tab 2 the errors pair. Back is enabled except
    ''' at offset 0 with a non-zero total. Next is enabled while offset + pageSize &lt; total. With
    ''' offset 100 of 130, Next is off because 150 is not below 130, and the eia text is built from
    ''' "101", Δ, "130", Ε, "130". At offset 50 the middle value is 100 instead.
    ''' </summary>
    Private Sub DisplayKnobStatus()
        If ViewTabControl.SelectedIndex = 0 Then

            MoveBackButton.Enabled = IIf(_ActiveImportReportPageNumber = 0 AndAlso _TotalCount <> 0, False, True)
            MoveNextButton.Enabled = _ActiveImportReportPageNumber + pageSize < _TotalCount
            BackButton.Enabled = IIf(_ActiveImportReportPageNumber = 0 AndAlso _TotalCount <> 0, False, True)
            NextButton.Enabled = _ActiveImportReportPageNumber + pageSize < _TotalCount
            ' With an empty view, both Back buttons are disabled and Next is already off because 0
            ' + 50 < 0 is false. The first number is then printed without the +1, so the range
            ' reads zero to zero of zero.
            If _TotalCount = 0 Then
                MoveBackButton.Enabled = False
                BackButton.Enabled = False
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (_ActiveImportReportPageNumber.ToString(ResourceStrings.Γ()) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_ActiveImportReportPageNumber + pageSize).ToString(ResourceStrings.Γ()), _TotalCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _TotalCount.ToString(ResourceStrings.Γ()))
            Else
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (((_ActiveImportReportPageNumber + 1).ToString(ResourceStrings.Γ())) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_ActiveImportReportPageNumber + pageSize).ToString(ResourceStrings.Γ()), _TotalCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _TotalCount.ToString(ResourceStrings.Γ()))
            End If

        ElseIf ViewTabControl.SelectedIndex = 1 Then

            MoveBackButton.Enabled = IIf(_uiStartLine = 0 AndAlso _DataRowCount <> 0, False, True)
            MoveNextButton.Enabled = _uiStartLine + pageSize < _DataRowCount
            BackButton.Enabled = IIf(_uiStartLine = 0 AndAlso _DataRowCount <> 0, False, True)
            NextButton.Enabled = _uiStartLine + pageSize < _DataRowCount
            If _DataRowCount = 0 Then
                MoveBackButton.Enabled = False
                BackButton.Enabled = False
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (_uiStartLine.ToString(ResourceStrings.Γ()) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_uiStartLine + pageSize).ToString(ResourceStrings.Γ()), _DataRowCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _DataRowCount.ToString(ResourceStrings.Γ()))
            Else
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (((_uiStartLine + 1).ToString(ResourceStrings.Γ())) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_uiStartLine + pageSize).ToString(ResourceStrings.Γ()), _DataRowCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _DataRowCount.ToString(ResourceStrings.Γ()))
            End If
        ElseIf ViewTabControl.SelectedIndex = 2 Then
            MoveBackButton.Enabled = IIf(_ErrorstartLine = 0 AndAlso _DataErrorRowCount <> 0, False, True)
            MoveNextButton.Enabled = _ErrorstartLine + pageSize < _DataErrorRowCount
            BackButton.Enabled = IIf(_ErrorstartLine = 0 AndAlso _DataErrorRowCount <> 0, False, True)
            NextButton.Enabled = _ErrorstartLine + pageSize < _DataErrorRowCount

            If _DataErrorRowCount = 0 Then
                MoveBackButton.Enabled = False
                BackButton.Enabled = False
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (_ErrorstartLine.ToString(ResourceStrings.Γ()) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_ErrorstartLine + pageSize).ToString(ResourceStrings.Γ()), _DataErrorRowCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _DataErrorRowCount.ToString(ResourceStrings.Γ()))
            Else
                StatusLabel.Text = String.Format(ResourceStrings.eia(), (((_ErrorstartLine + 1).ToString(ResourceStrings.Γ())) + ResourceStrings.Δ()) & IIf(MoveNextButton.Enabled, (_ErrorstartLine + pageSize).ToString(ResourceStrings.Γ()), _DataErrorRowCount.ToString(ResourceStrings.Γ())) & ResourceStrings.Ε() & _DataErrorRowCount.ToString(ResourceStrings.Γ()))
            End If
        End If

    End Sub

    Private Sub ToggleNavigationButtons(ByVal button As ToolStripButton)

        If button Is SummaryToolStripButton Then
        ElseIf button Is DetailsToolStripButton Then
        ElseIf button Is ErrorsToolStripButton Then
        End If
    End Sub

    ''' <summary>
    ''' Puts the form into the given view: it sets the toolbar check marks and selects tab 0, 1 or
    ''' 2. Changing SelectedIndex raises SelectedIndexChanged, which refreshes the navigation
    ''' buttons. Label3, lblTotal and ErrorsLabel are made visible only when TaskType is not
    ''' ResourceStrings.җ; the summary view hides all four header labels.
    ''' </summary>
    Private Sub DisplayActiveView(ByVal button As ToolStripButton)

        If button Is SummaryToolStripButton Then

            DetailsToolStripButton.Checked = False
            ErrorsToolStripButton.Checked = False
            SummaryToolStripButton.Checked = True
            ViewTabControl.SelectedIndex = 0
            Label3.Visible = False

            SummaryLabel.Visible = False

            lblTotal.Visible = False

            ErrorsLabel.Visible = False

        ElseIf button Is DetailsToolStripButton Then
            SummaryToolStripButton.Checked = False
            ErrorsToolStripButton.Checked = False
            DetailsToolStripButton.Checked = True
            ViewTabControl.SelectedIndex = 1


            If Not TaskType = ResourceStrings.җ() Then
                Label3.Visible = True
            End If

            SummaryLabel.Visible = False

            If Not TaskType = ResourceStrings.җ() Then
                lblTotal.Visible = True
            End If

            ErrorsLabel.Visible = False


        ElseIf button Is ErrorsToolStripButton Then
            DetailsToolStripButton.Checked = False
            SummaryToolStripButton.Checked = False
            ErrorsToolStripButton.Checked = True
            ViewTabControl.SelectedIndex = 2


            SummaryLabel.Visible = False

            If Not TaskType = ResourceStrings.җ() Then
                Label3.Visible = True
            End If

            lblTotal.Visible = False
            If Not TaskType = ResourceStrings.җ() Then
                ErrorsLabel.Visible = True
            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads one page of the details grid (dFilter False) or the errors grid (dFilter True). Filter
    ''' is a navigation key: Υ moves one page forward, Φ one page back, egi goes to the last page
    ''' and egj to the first, and any other key also returns to the first row. The steps are: count
    ''' the rows, read the three totals for the header label, move the offset, open a reader, and
    ''' then stream the rows while showing only those inside the page. The Finally blocks update the
    ''' label and the buttons and close the reader and the connection, even after an error.
    ''' </summary>
    Private Sub GetSelectedDetails(ByVal Filter As String, ByVal dFilter As Boolean)
        Dim Nativeconncetion As System.Data.OleDb.OleDbConnection
        Dim NativeLogAreaReader As System.Data.OleDb.OleDbDataReader
        Dim NativeLogAreaCommand As System.Data.OleDb.OleDbCommand
        Dim rowTotalCount As Long
        Dim NativelogsworksheetCommand As System.Data.OleDb.OleDbCommand
        Try
            Dim isOpen As Boolean = False

            Dim sucessCount As Integer = 0
            Dim ingestTotalCount As Integer = 0
            Dim FiletotalSize As Long = 0

            Dim connectionMessage As String = ResourceStrings.egr()
            Dim whereQuery As String = ""

            Dim selectCmd As String
            Dim query As String
            Dim typeQuery As String
            Dim getTotalCount As String

            Try
                ' The connection string comes from ConnectionStringBuilder, built from
                ' ActivityLogPath with ResourceStrings.egs appended.
                Dim dbconnection As New System.Text.StringBuilder(ConnectionStringBuilder.GenerateConnectionString(ActivityLogPath + ResourceStrings.egs(), connectionMessage))
                Nativeconncetion = New System.Data.OleDb.OleDbConnection(dbconnection.ToString())

                Nativeconncetion.Open()

                rowTotalCount = 0
                NativelogsworksheetCommand = New System.Data.OleDb.OleDbCommand
                NativelogsworksheetCommand.Connection = Nativeconncetion
                ' ResourceStrings.egt counts the details rows. The errors branch replaces it with
                ' the egu count before the command runs.
                NativelogsworksheetCommand.CommandText = ResourceStrings.egt()

                If dFilter Then
                    NativelogsworksheetCommand.CommandText = ResourceStrings.egu()


                    Dim total_row_count_error = NativelogsworksheetCommand.ExecuteScalar()
                    ' A DBNull count is treated as 0. Assigning the count through the
                    ' DataErrorRowCount property also clears PrepareRowCountByItself.
                    rowTotalCount = Convert.ToInt64(If(total_row_count_error Is DBNull.Value, 0, total_row_count_error))
                    DataErrorRowCount = rowTotalCount

                Else

                    Dim total_row_count = NativelogsworksheetCommand.ExecuteScalar()
                    rowTotalCount = Convert.ToInt64(If(total_row_count Is DBNull.Value, 0, total_row_count))
                    DataRowCount = rowTotalCount

                End If

                ' The three totals feed only the header label, so a failure here is logged and
                ' loading goes on with whatever values were read before the failure. sucessCount
                ' and ingestTotalCount are Integers, so a Long result above Integer.MaxValue
                ' throws here and ends up in this Catch.
                Try

                    If dFilter Then
                        NativelogsworksheetCommand.CommandText = ResourceStrings.egv()
                        Dim row_valueSucess = NativelogsworksheetCommand.ExecuteScalar()
                        sucessCount = Convert.ToInt64(If(row_valueSucess Is DBNull.Value, 0, row_valueSucess))

                        NativelogsworksheetCommand.CommandText = ResourceStrings.egw()
                        Dim row_valueError = NativelogsworksheetCommand.ExecuteScalar()
                        ingestTotalCount = Convert.ToInt64(If(row_valueError Is DBNull.Value, 0, row_valueError))

                        NativelogsworksheetCommand.CommandText = ResourceStrings.egx()
                        Dim row_totalSize = NativelogsworksheetCommand.ExecuteScalar()
                        FiletotalSize = Convert.ToInt64(If(row_totalSize Is DBNull.Value, 0, row_totalSize))
                    Else

                        NativelogsworksheetCommand.CommandText = ResourceStrings.egy()
                        Dim row_valueSucess = NativelogsworksheetCommand.ExecuteScalar()
                        sucessCount = Convert.ToInt64(If(row_valueSucess Is DBNull.Value, 0, row_valueSucess))

                        NativelogsworksheetCommand.CommandText = ResourceStrings.egz()
                        Dim row_valueError = NativelogsworksheetCommand.ExecuteScalar()
                        ingestTotalCount = Convert.ToInt64(If(row_valueError Is DBNull.Value, 0, row_valueError))

                        NativelogsworksheetCommand.CommandText = ResourceStrings.eha()
                        Dim row_totalSize = NativelogsworksheetCommand.ExecuteScalar()
                        FiletotalSize = Convert.ToInt64(If(row_totalSize Is DBNull.Value, 0, row_totalSize))
                    End If

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ego(), ResourceStrings.egp(), New [Object]() {ResourceStrings.ehb(), ex.Message})
                End Try


                ' Builds the errors query from ResourceStrings.ehg by appending ehh and a part for
                ' each piece that is not empty. For the errors view only selectCmd is not empty;
                ' the details pieces are built here but replaced further down.
                selectCmd = String.Empty
                query = String.Empty
                typeQuery = String.Empty
                getTotalCount = String.Empty
                If dFilter Then
                    typeQuery = ""
                    query = ""
                    selectCmd = ResourceStrings.ehc()
                    getTotalCount = ""
                Else
                    typeQuery = ResourceStrings.ehd()
                    query = ResourceStrings.ehe()
                    selectCmd = ResourceStrings.ehc()
                    getTotalCount = ResourceStrings.ehf()
                End If
                whereQuery = ResourceStrings.ehg()
                If Not String.IsNullOrEmpty(query) Then

                    whereQuery = whereQuery + ResourceStrings.ehh() + query
                End If
                If Not String.IsNullOrEmpty(selectCmd) Then

                    whereQuery = whereQuery + ResourceStrings.ehh() + selectCmd
                End If
                If Not String.IsNullOrEmpty(typeQuery) Then

                    whereQuery = whereQuery + ResourceStrings.ehh() + typeQuery
                End If
                If Not String.IsNullOrEmpty(getTotalCount) Then

                    whereQuery = whereQuery + ResourceStrings.ehh() + getTotalCount
                End If
                ' Next page: on an offset of 100 with 130 rows, 150 is past the end, so the offset
                ' falls back to 130 - 50 = 80 and the page shows rows 81 to 130. With only 30
                ' rows, the result -20 is clamped to 0.
                If Filter = ResourceStrings.Υ() Then
                    'btnnext
                    If dFilter Then
                        _ErrorstartLine = _ErrorstartLine + pageSize
                        If _ErrorstartLine > _DataErrorRowCount Then
                            _ErrorstartLine = _DataErrorRowCount - pageSize
                        End If
                        If _ErrorstartLine < 0 Then
                            _ErrorstartLine = 0
                        End If
                    Else
                        _uiStartLine = _uiStartLine + pageSize
                        If _uiStartLine > _DataRowCount Then
                            _uiStartLine = _DataRowCount - pageSize
                        End If
                        If _uiStartLine < 0 Then
                            _uiStartLine = 0
                        End If
                    End If

                ElseIf Filter = ResourceStrings.Φ() Then
                    'btnback
                    If dFilter Then
                        ' Previous page: steps back one page and stops at 0.
                        _ErrorstartLine = _ErrorstartLine - pageSize
                        If _ErrorstartLine < 0 Then
                            _ErrorstartLine = 0
                        End If
                    Else
                        _uiStartLine = _uiStartLine - pageSize
                        If _uiStartLine < 0 Then
                            _uiStartLine = 0
                        End If
                    End If
                ElseIf Filter = ResourceStrings.egi() Then
                    'btn last
                    If dFilter Then
                        ' Last page: totals below pageSize go to 0, and larger totals use the
                        ' formula below. A total of exactly pageSize matches neither test, so the
                        ' offset stays where it was.
                        If (_ErrorstartLine < 0 Or rowTotalCount < pageSize) Then
                            _ErrorstartLine = 0
                        ElseIf rowTotalCount > pageSize Then
                            ' Jumps to the start of the last page: 130 rows give 129 - 29
                            ' = 100, showing rows 101–130.
                            _ErrorstartLine = (rowTotalCount - 1) - ((rowTotalCount - 1) Mod pageSize)
                        End If
                    Else
                        If (_uiStartLine < 0 Or rowTotalCount < pageSize) Then
                            _uiStartLine = 0

                        ElseIf rowTotalCount > pageSize Then
                            _uiStartLine = (rowTotalCount - 1) - ((rowTotalCount - 1) Mod pageSize)
                        End If
                    End If
                ElseIf Filter = ResourceStrings.egj() Then
                    'btn firstvalue
                    If dFilter Then
                        _ErrorstartLine = 0
                    Else
                        _uiStartLine = 0
                    End If
                Else
                    ' Any other key, including the view keys ά and Һ used for a first load, starts
                    ' the view at its first row.
                    If dFilter Then
                        _ErrorstartLine = 0
                    Else
                        _uiStartLine = 0
                    End If
                End If
                If Not dFilter Then
                    ' The details view discards the assembled text and runs ResourceStrings.ehi
                    ' instead.
                    whereQuery = ResourceStrings.ehi()
                End If


                ' isOpen turns True only after the reader opens, so a failure anywhere above leads
                ' to the "no data" row further down instead of a row loop.
                NativeLogAreaCommand = New OleDbCommand(whereQuery, Nativeconncetion)
                NativeLogAreaReader = NativeLogAreaCommand.ExecuteReader()

                isOpen = True

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ego(), ResourceStrings.egp(), New [Object]() {ResourceStrings.ehj(), ex.Message})
            Finally
                ' The commands are disposed as soon as the reader exists. The reader and the
                ' connection stay open until the Finally further down.
                If Not NativelogsworksheetCommand Is Nothing Then
                    NativelogsworksheetCommand.Dispose()
                    NativelogsworksheetCommand = Nothing
                End If
                If Not NativeLogAreaCommand Is Nothing Then
                    NativeLogAreaCommand.Dispose()
                    NativeLogAreaCommand = Nothing
                End If
            End Try
            Dim dgView As DataGridView
            If dFilter Then
                'errorgrid
                dgView = Me.ErrorGridView
            Else
                'detailsgrid
                dgView = Me.DetailsGridView
            End If
            ' Paired with the LockWindowPainting(IntPtr.Zero) call in the Finally below.
            GridHelper.LockWindowPainting(dgView.Handle)
            ' The columns are rebuilt on every load. The row arrays further down must follow this
            ' order: with the full layout that is a hidden ehk column, қ, ehm, ehn, ecg and the
            ' ech image column; with TaskType җ it is just ehm, ecg and the image column.
            dgView.ScrollBars = ScrollBars.Both

            dgView.Rows.Clear()
            dgView.Columns.Clear()
            If Not TaskType = ResourceStrings.җ() Then
                'paths
                AddDataGridColumn(dgView, ResourceStrings.ehk(), ResourceStrings.ehl(), GetType(String))
                dgView.Columns(ResourceStrings.ehk()).Visible = False
                AddDataGridColumn(dgView, ResourceStrings.қ(), ResourceStrings.ecs(), GetType(String))
            End If
            AddDataGridColumn(dgView, ResourceStrings.ehm(), ResourceStrings.ehl(), GetType(String))
            If Not TaskType = ResourceStrings.җ() Then
                'size
                AddDataGridColumn(dgView, ResourceStrings.ehn(), ResourceStrings.eho(), GetType(String))
            End If
            'countlabel
            AddDataGridColumn(dgView, ResourceStrings.ecg(), ResourceStrings.ecg(), GetType(String))
            'status

            AddDataGridColumn(dgView, ResourceStrings.ech(), ResourceStrings.ech(), Nothing, True)
            Dim counter As Long
            Dim icountLabel As Long
            counter = 0
            ' The row count from the count query caps the loop, even if the reader returns more
            ' rows, and is the denominator of the progress percentage.
            icountLabel = rowTotalCount
            Try
                GridHelper.LockWindowPainting(dgView.Handle)
                ClearGridView(dgView)
                ' Fits the columns to the grid width through ResizeSummaryView, called with
                ' Invoke.
                dgView.Invoke(New AutoSizeGridDelegate(AddressOf ResizeSummaryView), New Object() {dgView})
                processStatusUpdater.CanCancel = True
                _cancelRequested = False


                ' The loop runs only when the reader opened and the count is positive. Otherwise a
                ' single placeholder row with ResourceStrings.ehw is added.
                If (isOpen And icountLabel > 0 And Not NativeLogAreaReader Is Nothing) Then

                    Dim imageFullPath As String
                    Dim NativeDatacount As String = ResourceStrings.ehp()
                    Dim selectedStatus As String
                    Dim icon As [Object]
                    Dim showRow As Boolean
                    If TaskType = ResourceStrings.җ() Then
                        ' The reader cannot start at an offset, so rows before the offset are read
                        ' and discarded, and the loop ends once counter reaches offset + pageSize.
                        ' With offset 100, rows 0 to 99 are skipped, rows 100 to 149 are added,
                        ' and the loop exits at 150. Progress is measured over the whole result
                        ' set: the first page of 130 rows stops at 38% before the final 100%
                        ' update.
                        While ((counter < icountLabel) AndAlso NativeLogAreaReader.Read())

                            showRow = False
                            If (dFilter) Then
                                If (_ErrorstartLine + pageSize <= counter) Then
                                    Exit While
                                End If
                                showRow = (_ErrorstartLine <= counter)
                            Else
                                If (_uiStartLine + pageSize <= counter) Then
                                    Exit While
                                End If
                                showRow = (_uiStartLine <= counter)
                            End If

                            If showRow Then
                                selectedStatus = ""
                                imageFullPath = ""
                                ' DBNull gives an empty status and the Remove icon. Text equal to
                                ' ResourceStrings.ehq maps to ehr and the Success icon, and any
                                ' other text maps to ehs and Remove. The raw text becomes the
                                ' tooltip of the status cell.
                                If (NativeLogAreaReader(ResourceStrings.ech()) IsNot DBNull.Value) Then
                                    selectedStatus = If(Not NativeLogAreaReader(ResourceStrings.ech()).ToString() = ResourceStrings.ehq(), ResourceStrings.ehs(), ResourceStrings.ehr())
                                    imageFullPath = NativeLogAreaReader(ResourceStrings.ech()).ToString()
                                End If
                                If selectedStatus = ResourceStrings.ehr() Then
                                    icon = My.Resources.Success
                                Else
                                    icon = My.Resources.Remove
                                End If


                                AddGridRow(dgView, New [Object]() {IIf(NativeLogAreaReader(ResourceStrings.Ү()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.Ү())), IIf(NativeLogAreaReader(ResourceStrings.ecg()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.ecg())), icon})

                                ' Styles the status cell of the row just appended. Me.Invoke waits
                                ' for the call to finish, so the lambda sees this iteration's
                                ' imageFullPath before the next row overwrites it.
                                Me.Invoke(New RefreshDelegate(Sub()
                                                                   dgView.Rows(dgView.RowCount - 1).Cells(ResourceStrings.ech()).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                                                   dgView.Rows(dgView.RowCount - 1).Cells(ResourceStrings.ech()).ToolTipText = imageFullPath
                                                               End Sub))
                            End If

                            counter += 1
                            If (dFilter) Then
                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.eht(), CInt(CDbl(counter) / CDbl(icountLabel) * 100))
                            Else

                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ehu(), CInt(CDbl(counter) / CDbl(icountLabel) * 100))
                            End If

                            processStatusUpdater.UpdaterUI.Refresh()

                            ' Two separate cancel signals are honoured: the updater's own request
                            ' and the flag set by the ProcessCancel handler.
                            If processStatusUpdater.IsCancelRequested Then
                                Exit While
                            End If

                            If _cancelRequested Then
                                Exit While
                            End If
                        End While

                    Else

                        ' Same skip-and-stop paging as the reduced layout, but each visible row
                        ' also gets a totals cell and the fuller column set.
                        While ((counter < icountLabel) AndAlso NativeLogAreaReader.Read())

                            showRow = False
                            If (dFilter) Then
                                If (_ErrorstartLine + pageSize <= counter) Then
                                    Exit While
                                End If
                                showRow = (_ErrorstartLine <= counter)
                            Else
                                If (_uiStartLine + pageSize <= counter) Then
                                    Exit While
                                End If
                                showRow = (_uiStartLine <= counter)
                            End If

                            If showRow Then
                                selectedStatus = ""
                                imageFullPath = ""
                                If NativeLogAreaReader(ResourceStrings.ech()) IsNot DBNull.Value Then
                                    selectedStatus = If(Not NativeLogAreaReader(ResourceStrings.ech()).ToString() = ResourceStrings.ehq(), ResourceStrings.ehs(), ResourceStrings.ehr())
                                    imageFullPath = NativeLogAreaReader(ResourceStrings.ech()).ToString()
                                End If

                                If selectedStatus = ResourceStrings.ehr() Then

                                    icon = My.Resources.Success
                                Else
                                    icon = My.Resources.Remove
                                End If
                                If Not TaskType = ResourceStrings.җ() Then
                                    ' The totals cell is built from this row's dro, drp and ehv
                                    ' columns by GetTotalPageCount, with DBNull or drm passed on
                                    ' as drm.
                                    NativeDatacount = GetTotalPageCount(IIf(Not NativeLogAreaReader(ResourceStrings.dro()) Is DBNull.Value And NativeLogAreaReader(ResourceStrings.dro()).ToString() <> ResourceStrings.drm(), NativeLogAreaReader(ResourceStrings.dro()).ToString(), ResourceStrings.drm()), IIf(Not NativeLogAreaReader(ResourceStrings.drp()) Is DBNull.Value And NativeLogAreaReader(ResourceStrings.drp()).ToString() <> ResourceStrings.drm(), NativeLogAreaReader(ResourceStrings.drp()).ToString(), ResourceStrings.drm()), IIf(Not NativeLogAreaReader(ResourceStrings.ehv()) Is DBNull.Value And NativeLogAreaReader(ResourceStrings.ehv()).ToString() <> ResourceStrings.drm(), NativeLogAreaReader(ResourceStrings.ehv()).ToString(), ResourceStrings.drm()))
                                End If
                                If Not TaskType = ResourceStrings.җ() Then
                                    AddGridRow(dgView, New [Object]() {IIf(NativeLogAreaReader(ResourceStrings.Ү()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.Ү())), IIf(NativeLogAreaReader(ResourceStrings.қ()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.қ())), IIf(NativeLogAreaReader(ResourceStrings.Ү()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.Ү())), NativeDatacount, IIf(NativeLogAreaReader(ResourceStrings.ecg()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.ecg())), icon})

                                Else
                                    AddGridRow(dgView, New [Object]() {IIf(NativeLogAreaReader(ResourceStrings.Ү()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.Ү())), IIf(NativeLogAreaReader(ResourceStrings.қ()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.қ())), IIf(NativeLogAreaReader(ResourceStrings.Ү()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.Ү())), IIf(NativeLogAreaReader(ResourceStrings.ecg()) Is DBNull.Value, "", NativeLogAreaReader(ResourceStrings.ecg())), icon})
                                End If
                                Me.Invoke(New RefreshDelegate(Sub()
                                                                   dgView.Rows(dgView.RowCount - 1).Cells(ResourceStrings.ech()).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                                                                   dgView.Rows(dgView.RowCount - 1).Cells(ResourceStrings.ech()).ToolTipText = imageFullPath
                                                               End Sub))
                            End If
                            counter += 1

                            If (dFilter) Then
                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.eht(), CInt(CDbl(counter) / CDbl(icountLabel) * 100))
                            Else

                                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ehu(), CInt(CDbl(counter) / CDbl(icountLabel) * 100))
                            End If

                            processStatusUpdater.UpdaterUI.Refresh()


                            If processStatusUpdater.IsCancelRequested Then
                                Exit While
                            End If

                            If _cancelRequested Then
                                Exit While
                            End If
                        End While
                    End If

                Else
                    If TaskType = ResourceStrings.җ() Then
                        ' The placeholder goes in the first column for TaskType җ. For the full
                        ' layout it goes in the second column, because the first column is hidden.
                        AddGridRow(dgView, New [Object]() {ResourceStrings.ehw()})
                    Else
                        AddGridRow(dgView, New [Object]() {"", ResourceStrings.ehw()})
                    End If
                End If
                ' Both views end with the same 100% status update, even after an early exit or a
                ' cancel.
                If dFilter Then
                    'errorgrid
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ehx(), 100)
                Else
                    'detailsgrid
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ehx(), 100)
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ego(), ResourceStrings.egp(), New [Object]() {ResourceStrings.ehy(), ex.Message})
            Finally

                ' The header label is chosen by whether DetailsToolStripButton is checked when
                ' this runs, not by dFilter. Its text uses the totals read earlier, or zeros if
                ' those queries failed.
                Me.Invoke(New RefreshDelegate(Sub()
                                                   If DetailsToolStripButton.Checked Then
                                                       lblTotal.Text = GetTotalPageCount(sucessCount.ToString(), ingestTotalCount.ToString(), FiletotalSize.ToString())
                                                   Else
                                                       ErrorsLabel.Text = GetTotalPageCount(sucessCount.ToString(), ingestTotalCount.ToString(), FiletotalSize.ToString())
                                                   End If
                                               End Sub))
                'buttonstatus

                Me.Invoke(New RefreshDelegate(Sub() DisplayKnobStatus()))

                ' Ends the painting lock started before the columns were rebuilt, so the grid
                ' redraws once with the finished page.
                GridHelper.LockWindowPainting(IntPtr.Zero)

                ' The reader is closed before its connection. Each object is set to Nothing once
                ' it is released.
                If Not NativeLogAreaReader Is Nothing Then
                    If Not NativeLogAreaReader.IsClosed Then
                        NativeLogAreaReader.Close()
                    End If
                    NativeLogAreaReader = Nothing
                End If

                If Not Nativeconncetion Is Nothing Then
                    If Not Nativeconncetion.State = ConnectionState.Closed Then
                        Nativeconncetion.Close()
                    End If
                    Nativeconncetion.Dispose()
                    Nativeconncetion = Nothing
                End If

            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ego(), ResourceStrings.egp(), New [Object]() {ResourceStrings.ehz(), ex.Message})
        End Try

    End Sub

    ''' <summary>
    ''' For each grid in None mode, switching to Fill and straight back to None spreads the columns
    ''' across the new width once and then leaves them free to be resized by hand.
    ''' </summary>
    Private Sub NativeLogViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If SummaryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
            SummaryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            SummaryGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        End If

        If DetailsGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then

            DetailsGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            DetailsGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        End If

        If ErrorGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None Then
            ErrorGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ErrorGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        End If
    End Sub

    ' Prepare the native log view

    Private Sub NativelogViewer_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Fills the name and time labels and sets the Details and Errors Tags to False, so the
        ' first click on either button loads its view. It then starts the first load with an empty
        ' key and the flag False; the ProcessStart handler sends that load to whichever view's
        ' button is checked at that moment. Exceptions are swallowed, but the Finally still
        ' enables btndetails and Buttonerror.
        Try

            TaskNameLbl.Text = _TaskName

            TimeStamp.Text = lastRun.ToString()
            DetailsToolStripButton.Tag = False
            ErrorsToolStripButton.Tag = False
            processStatusUpdater.StartProcess(Me, String.Empty, False)

        Catch ex As Exception

        Finally
            _datagridiniated = True

        End Try
    End Sub


    Private Sub NativelogViewer_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        'center the window
        CenterWindow()
    End Sub

#End Region

#Region "Event Handlers"

    Private Sub ViewTabControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ViewTabControl.SelectedIndexChanged
        ' Keeps the navigation buttons and status text in step with the newly selected tab.
        DisplayKnobStatus()
    End Sub

    Private Sub ViewTabControl_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles ViewTabControl.PreviewKeyDown
        If Keys.Modifiers & Keys.Control And e.KeyCode = Keys.Tab Then
            Dim tabSender As Object = sender
        ElseIf Keys.Modifiers & Keys.Control And e.KeyCode = Keys.RShiftKey And e.KeyCode = Keys.Tab Or Keys.Modifiers & Keys.Control And e.KeyCode = Keys.LShiftKey And e.KeyCode = Keys.Tab Then
            Dim tabSender As Object = sender
        End If
    End Sub

    ''' <summary>
    ''' Loads the summary only while the Tag is not True. After that, switching back to this view
    ''' keeps the page already on screen.
    ''' </summary>
    Private Sub SummaryToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SummaryToolStripButton.Click
        Try
            DisplayActiveView(SummaryToolStripButton)

            If Not CBool(SummaryToolStripButton.Tag) Then
                processStatusUpdater.StartProcess(Me, String.Empty, False)
            End If
            SummaryToolStripButton.Tag = IIf(SummaryToolStripButton.Tag = True, True, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DetailsToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DetailsToolStripButton.Click
        Try
            ' Shows the details tab at once. The data is loaded through btndetails only on the
            ' first visit after the form is shown.
            DisplayActiveView(DetailsToolStripButton)

            If Not CBool(DetailsToolStripButton.Tag) Then
                btndetails()
            End If
            DetailsToolStripButton.Tag = IIf(DetailsToolStripButton.Tag = True, True, True)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub ErrorsToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ErrorsToolStripButton.Click
        Try
            ' The same first-visit rule as Details, but the load goes through Buttonerror.
            DisplayActiveView(ErrorsToolStripButton)

            If Not CBool(ErrorsToolStripButton.Tag) Then
                Buttonerror()
            End If
            ErrorsToolStripButton.Tag = IIf(ErrorsToolStripButton.Tag = True, True, True)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Goes one page back (ResourceStrings.Φ). The flag is True only when Errors is checked and
    ''' Details is not, which sends the request to the errors grid. When Summary is checked, the
    ''' ProcessStart handler pages the summary instead and ignores the flag.
    ''' </summary>
    Private Sub MoveBackButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveBackButton.Click
        popupMessage = String.Empty
        If (ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked) Then
            processStatusUpdater.StartProcess(Me, ResourceStrings.Φ(), True)
        Else

            processStatusUpdater.StartProcess(Me, ResourceStrings.Φ(), False)
        End If

        If Not String.IsNullOrEmpty(popupMessage) Then
            MessageBox.Show(popupMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Goes one page forward (ResourceStrings.Υ). The view is chosen the same way as for
    ''' MoveBackButton.
    ''' </summary>
    Private Sub MoveNextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveNextButton.Click
        popupMessage = String.Empty
        If (ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked) Then
            processStatusUpdater.StartProcess(Me, ResourceStrings.Υ(), True)
        Else

            processStatusUpdater.StartProcess(Me, ResourceStrings.Υ(), False)
        End If
        If Not String.IsNullOrEmpty(popupMessage) Then
            MessageBox.Show(popupMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    ''' <summary>
    ''' Jumps to the last page (ResourceStrings.egi).
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextButton.Click
        popupMessage = String.Empty
        If (ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked) Then
            processStatusUpdater.StartProcess(Me, ResourceStrings.egi(), True)
        Else

            processStatusUpdater.StartProcess(Me, ResourceStrings.egi(), False)
        End If

        If Not String.IsNullOrEmpty(popupMessage) Then
            MessageBox.Show(popupMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Jumps to the first page (ResourceStrings.egj).
    ''' </summary>
    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.Click
        popupMessage = String.Empty
        If (ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked) Then
            processStatusUpdater.StartProcess(Me, ResourceStrings.egj(), True)
        Else

            processStatusUpdater.StartProcess(Me, ResourceStrings.egj(), False)
        End If

        If Not String.IsNullOrEmpty(popupMessage) Then
            MessageBox.Show(popupMessage, Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub


    ''' <summary>
    ''' Loads one page of the summary grid. Filter uses the same navigation keys as
    ''' GetSelectedDetails, applied to _ActiveImportReportPageNumber. The page is read from
    ''' PagewiseReader, which also replaces the cached table, total and column count. Grid columns
    ''' are created only on the first load. Each row then gets a size and count cell computed from
    ''' its path through Getquery and myClickcount.
    ''' </summary>
    Private Sub ListSelectedObjects(ByVal Filter As String)
        Dim startTime As Double
        Dim count As Integer
        Try

            count = 0

            ' This variable ends up holding the number of rows in the page just read. It is both
            ' the loop bound and the progress denominator, so this starting value of 50 is always
            ' replaced before it is used.
            startTime = 50

            Try

                ' The marquee runs while the page is being read, because the row count is not
                ' known until ReadAsPage returns. It is turned off before the per-row percentages
                ' start.
                processStatusUpdater.MarqueeStyle = True
                GridHelper.BeginColumnFill(Me.SummaryGridView)
                processStatusUpdater.CanCancel = True

                _loading = False
                ClearGridView(SummaryGridView)

                ' Next page, clamped against the total from the previous read. An offset of 100
                ' with 130 rows moves to 150, which is past the end, so it becomes 80 and
                ' ReadAsPage reads rows 80 to 129.
                If Filter = ResourceStrings.Υ() Then
                    _ActiveImportReportPageNumber = _ActiveImportReportPageNumber + pageSize
                    If _ActiveImportReportPageNumber > _TotalCount Then
                        _ActiveImportReportPageNumber = _TotalCount - pageSize
                    End If

                    If _ActiveImportReportPageNumber < 0 Then
                        _ActiveImportReportPageNumber = 0
                    End If
                ElseIf Filter = ResourceStrings.Φ() Then
                    _ActiveImportReportPageNumber = _ActiveImportReportPageNumber - pageSize

                    If _ActiveImportReportPageNumber < 0 Then
                        _ActiveImportReportPageNumber = 0
                    End If
                ElseIf Filter = ResourceStrings.egi() Then
                    ' As in GetSelectedDetails, a total of exactly pageSize matches neither test
                    ' and leaves the offset unchanged.
                    If (_ActiveImportReportPageNumber < 0 Or _TotalCount < pageSize) Then
                        _ActiveImportReportPageNumber = 0

                    ElseIf _TotalCount > pageSize Then
                        ' 130 rows give 129 - 29 = 100, so the last page shows rows 101–130.
                        _ActiveImportReportPageNumber = (_TotalCount - 1) - ((_TotalCount - 1) Mod pageSize)
                    End If
                ElseIf Filter = ResourceStrings.egj() Then
                    _ActiveImportReportPageNumber = 0
                Else
                    _ActiveImportReportPageNumber = 0
                End If

                ' ContentTable and TotalSourceCount are read only after ReadAsPage, because this
                ' call fills them for the requested offset and page size.
                Me.PagewiseReader.ReadAsPage(_ActiveImportReportPageNumber, pageSize)
                _DataTable = Me.PagewiseReader.ContentTable
                _TotalCount = Me.PagewiseReader.TotalSourceCount
                _ColumnCount = _DataTable.Columns.Count

                startTime = _DataTable.Rows.Count

                ' Columns are created only when the grid has none, so later pages reuse them. Only
                ' the γ and dps columns are taken from the table, leaving out Hidden columns and ή
                ' in items mode; for TaskType җ only dps is taken. Outside җ an extra egk column
                ' is added at the end.
                If (SummaryGridView.ColumnCount = 0) Then
                    For Each dColumn As System.Data.DataColumn In _DataTable.Columns

                        If Not (Me.ItemsToImportMode AndAlso (dColumn.ColumnName = ResourceStrings.ή())) And dColumn.ColumnMapping <> MappingType.Hidden Then
                            If String.Equals(ResourceStrings.γ(), dColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase) Or String.Equals(ResourceStrings.dps(), dColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase) Then

                                If Not (TaskType = ResourceStrings.җ()) Then
                                    AddDataGridColumn(SummaryGridView, dColumn.ColumnName, dColumn.Caption)
                                Else
                                    If Not String.Equals(ResourceStrings.γ(), dColumn.ColumnName, StringComparison.InvariantCultureIgnoreCase) Then
                                        AddDataGridColumn(SummaryGridView, dColumn.ColumnName, dColumn.Caption)
                                    End If
                                End If

                            End If
                        End If

                    Next

                    If Not TaskType = ResourceStrings.җ() Then
                        AddDataGridColumn(SummaryGridView, ResourceStrings.egk(), ResourceStrings.egl())
                    End If
                End If
                SummaryGridView.Invoke(New AutoSizeGridDelegate(AddressOf ResizeSummaryView), New Object() {SummaryGridView})
                GridHelper.LockWindowPainting(IntPtr.Zero)
                SummaryGridView.Refresh()
                SummaryGridView.ScrollBars = ScrollBars.Both
                processStatusUpdater.MarqueeStyle = False
                processStatusUpdater.UpdaterUI.Refresh()
                ' The loop bound is the page's row count, and rows are indexed from count - 1. An
                ' empty page adds no rows but still reaches the 100% update in the Finally.
                For count = 1 To startTime
                    If _loading Then
                        Exit For
                    End If
                    Dim r As DataRow = _DataTable.Rows(count - 1)
                    ' Cells are filled by position: slot 0 holds γ, slot 1 dps and slot 2 the
                    ' computed summary. The DataTable must therefore list γ before dps for the
                    ' values to sit under the matching headers. Slots that are not filled stay
                    ' Nothing.
                    Dim rowData(_ColumnCount) As [Object]

                    If (TaskType <> ResourceStrings.җ()) Then
                        rowData(0) = r(ResourceStrings.γ())
                        Dim Filterpath As String = ""
                        Dim querystring As String = ""
                        ' Getquery gives the key and the trimmed path, and myClickcount turns them
                        ' into the file count, directory count and byte total for this row.
                        querystring = Getquery(rowData(0).ToString(), Filterpath)
                        rowData(1) = r(ResourceStrings.dps())
                        Dim c As Integer = 0
                        Dim t As Integer = 0
                        Dim dcfileCount As Long = 0
                        myClickcount(Filterpath, querystring, c, t, dcfileCount)
                        ' When FileUtilities.IsFile accepts the path, only
                        ' the size is shown. Otherwise the counts and size share the egm format
                        ' that GetTotalPageCount also uses.
                        If (FileUtilities.IsFile(Filterpath)) Then
                            rowData(2) = GetByteSize(dcfileCount)
                        Else
                            rowData(2) = String.Format(ResourceStrings.egm(), c, t, GetByteSize(dcfileCount))
                        End If


                    Else
                        rowData(0) = r(ResourceStrings.dps())
                    End If

                    AddGridRow(SummaryGridView, rowData)

                    rowData = Nothing
                    rowData = Nothing

                    ' Per-row progress is out of the page size: row 25 of a 50-row page reports
                    ' 50.
                    processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ί(), CInt(CDbl(count) / startTime * 100))
                Next count
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.egn(), ResourceStrings.α(), ex.Message)
            Finally
                ' Reports 100% even after an error or an early exit, and refreshes the navigation
                ' buttons on the UI thread.
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ί(), 100)
                ' to handle navigation knobs when returning 
                ' from Details to progress to summary 
                Me.Invoke(New RefreshViewDelegate(AddressOf DisplayKnobStatus))

            End Try
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ego(), ResourceStrings.egp(), New [Object]() {ResourceStrings.egq(), ex.Message})
        End Try
    End Sub

    ''' <summary>
    ''' A size of 0 shows the Η placeholder, and any other size is formatted by FormatBytes. If
    ''' formatting throws, the placeholder is used instead.
    ''' </summary>
    Private Function GetByteSize(ByVal dcSize As Long) As String
        Dim dcfilesize As String = ResourceStrings.Η()
        Try
            If dcSize = 0 Then
                dcfilesize = ResourceStrings.Η()
            Else
                Dim samplesize As Long
                samplesize = dcSize
                dcfilesize = FileUtilities.FormatBytes(samplesize)
            End If
        Catch ex As Exception
            dcfilesize = ResourceStrings.Η()
        End Try
        Return dcfilesize
    End Function
#End Region

#Region "Events - Has to be Refactored"

    Private Sub btndetails()
        ' The view key ά matches none of the navigation keys, so the details view always reloads
        ' from its first row. _datagridiniated is False only while Errors is being unchecked and
        ' is restored right after. If neither button is checked, only the navigation buttons are
        ' refreshed.
        If _datagridiniated Then
            If DetailsToolStripButton.Checked Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.ά(), False)
                _datagridiniated = False
                ErrorsToolStripButton.Checked = False
                _datagridiniated = True
            ElseIf ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.Һ(), True)
            ElseIf Not ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked Then
                DisplayKnobStatus()
            End If
        End If
    End Sub

    Private Sub Buttonerror()
        'uncheck detail button when error view is clicked
        If _datagridiniated Then

            ' Mirror of btndetails for the errors view: it loads with key Һ and the flag True,
            ' which always goes to the errors grid, and unchecks Details.
            If ErrorsToolStripButton.Checked Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.Һ(), True)
                _datagridiniated = False
                DetailsToolStripButton.Checked = False
                _datagridiniated = True
            ElseIf Not ErrorsToolStripButton.Checked And DetailsToolStripButton.Checked Then
                processStatusUpdater.StartProcess(Me, ResourceStrings.ά(), False)
            ElseIf Not ErrorsToolStripButton.Checked And Not DetailsToolStripButton.Checked Then
                DisplayKnobStatus()
            End If
        End If
    End Sub

    Private Sub ClearGridView(ByVal dgView As System.Windows.Forms.DataGridView)
        ' Runs Rows.Clear through Invoke on the grid's thread and waits for it, so the calling
        ' thread can use the grid once this returns.
        dgView.Invoke(New ClearRowsDelegate(AddressOf dgView.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Builds the cells from the grid's current column templates, with args in column order, then
    ''' applies the optional bold and alignment settings. The finished row is added through Invoke
    ''' and ends up last, which the callers rely on when they style the newest row.
    ''' </summary>
    Private Sub AddGridRow(ByVal dgView As System.Windows.Forms.DataGridView, ByVal args() As Object, Optional ByVal MakeBold As Boolean = False, Optional ByVal DefAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft, Optional ByVal FirstCellBold As Boolean = False)

        Dim row As New System.Windows.Forms.DataGridViewRow

        row.CreateCells(dgView, args)

        If MakeBold Then
            row.DefaultCellStyle.Font = New Font(dgView.DefaultCellStyle.Font, FontStyle.Bold)
        End If

        ' set default alignment to the entire row 
        row.DefaultCellStyle.Alignment = DefAlign

        ' set bold font to the first cell of the row 
        If FirstCellBold Then
            row.Cells(0).Style.Font = New Font(dgView.DefaultCellStyle.Font, FontStyle.Bold)
        End If

        dgView.Invoke(New AddRowDelegate(AddressOf dgView.Rows.Add), New [Object]() {row})
    End Sub

    ''' <summary>
    ''' Image columns get a fixed width equal to pageSize, no auto-sizing, and a NullValue of
    ''' Nothing, so empty cells show no image. Text columns take ctype as their ValueType; ctype is
    ''' not used for image columns. Both kinds are added through Invoke, which returns the new
    ''' column index.
    ''' </summary>
    Private Sub AddDataGridColumn(ByVal dgView As System.Windows.Forms.DataGridView, ByVal columnName As String, ByVal caption As String, ByVal [ctype] As System.Type, Optional ByVal IsImgColType As Boolean = False)

        Dim columnIndex As Integer

        If IsImgColType Then


            Dim colimgtype As New DataGridViewImageColumn()
            colimgtype.Name = columnName
            colimgtype.HeaderText = caption
            colimgtype.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
            colimgtype.Width = pageSize
            colimgtype.ValuesAreIcons = False
            colimgtype.DefaultCellStyle.NullValue = Nothing
            colimgtype.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' adds the coloumn to the grid
            columnIndex = dgView.Invoke(New AddColumnDelegate(AddressOf dgView.Columns.Add), New [Object]() {colimgtype})
            dgView.Columns(columnIndex).Frozen = False
        Else
            Dim addCol As New Windows.Forms.DataGridViewTextBoxColumn()
            addCol.Name = columnName
            addCol.HeaderText = caption


            columnIndex = dgView.Invoke(New AddColumnDelegate(AddressOf dgView.Columns.Add), New [Object]() {addCol})
            dgView.Columns(columnIndex).ValueType = [ctype]
        End If
    End Sub

    ''' <summary>
    ''' Adds a text column that cannot be sorted, and goes through Invoke only when the caller is
    ''' off the grid's thread. Any failure is logged with the column name and caption instead of
    ''' being thrown.
    ''' </summary>
    Private Sub AddDataGridColumn(ByVal grid As System.Windows.Forms.DataGridView, ByVal name As String, ByVal caption As String)
        Try

            Dim columnIndex As Integer
            If grid.InvokeRequired Then
                columnIndex = grid.Invoke(New AddColumnWithCaptionDelegate(AddressOf grid.Columns.Add), New [Object]() {name, caption})
            Else
                columnIndex = grid.Columns.Add(name, caption)
            End If
            Dim addedColumn As Windows.Forms.DataGridViewColumn = grid.Columns(columnIndex)
            addedColumn.SortMode = DataGridViewColumnSortMode.NotSortable

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.egh(), ResourceStrings.Ω(), New [Object]() {ex.Message, name, caption})
        End Try
    End Sub

    ''' <summary>
    ''' Switching to Fill and back to None spreads the columns across the width once.
    ''' GridHelper.FitGridColumns then adjusts them. The same routine is also used for the details
    ''' and errors grids.
    ''' </summary>
    Private Sub ResizeSummaryView(ByVal grid As System.Windows.Forms.DataGridView)
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        GridHelper.FitGridColumns(grid)

    End Sub
#End Region

    ''' <summary>
    ''' These signatures match the grid methods called through Invoke: Columns.Add with a column,
    ''' Rows.Clear, Columns.Add with a name and caption, and Rows.Add with a row.
    ''' </summary>
    Private Delegate Function AddColumnDelegate(ByVal column As System.Windows.Forms.DataGridViewColumn) As Integer
    Private Delegate Sub RefreshViewDelegate()
    Private Delegate Sub AutoSizeGridDelegate(ByVal contentGridView As System.Windows.Forms.DataGridView)
    Private Delegate Sub ClearRowsDelegate()
    Private Delegate Sub VoidActionDelegate()
    Private Delegate Function AddColumnWithCaptionDelegate(ByVal columnName As String, ByVal caption As String) As Integer
    Private Delegate Function AddRowDelegate(ByVal row As System.Windows.Forms.DataGridViewRow) As Integer
End Class
End Namespace
