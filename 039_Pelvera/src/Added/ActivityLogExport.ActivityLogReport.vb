' What the activity-log report pages (ActivityLogExport.ActivityLogReport: the report pages of the task activity viewer
' MetadataViewer.TaskActivityForm) call and no file holds, written from the class's files:
'  - ActivityLogReport.ReportBuilder: what a page's writer is to the page's fill (.LoadAndSummary to .LinksAndGridHandlers: OnPrepare, OnBeginPage, AddRow
'    with its message, OnEndPage, OnEnd, ProcessText, the row counts). .TableWriters' LibraryDataTable/CommonBatchLibraryDataTable
'    declare it; the grid target (.TableWriters ExportGridTarget) and the file writers of .PageWriters (PageWriter, IPagedReportSink,
'    ListPageWriter, PagedReportBuilder) hold the same members and declare no contract: their halves here join them (the
'    grid target, the grid on screen, has nothing to prepare). PageWriter's other half (.TableWriters) declares it with its AddRow.
'  - the report's pages and their grids and toolbar controls (as the constructor sets them; ToolbarPage is the toolbar
'    grid page, App.vbproj alias), Pages = the base's page list, the task icon (CreateIcon), the left-button flag of the
'    grid handlers (Grid_MouseDown), and the handlers the constructor wires under other names than .LinksAndGridHandlers': Grid_KeyDown =
'    FileGrid_KeyDown, Grid_MouseUp = Grid_MouseDown, TasksGrid_DoubleClick = FileGrid_DoubleClick, the sources/targets
'    link clicks = PathGrid_DoubleClick/DetailGrid_DoubleClick, HelpBrowser_Navigating = BtnMigration_LinkClicked (the
'    help page's report links; PageControl, the page whose window owns the dialogs they open, is that page).
'  - the pages Load (.LoadAndSummary) addresses under another version's names, joined to the constructor's pages by the fill each
'    gets: SummaryPageView = the summary page, ComparisonPageView = the targets page (library comparison),
'    ReportPageView = the settings page (the run's process result and configurations), PopulatePageView and
'    ActivityRowsPageView = the activity and summary pages (the fills their status buttons run), OptionsPageView = the
'    history page, FillPageView/FillReportPageView = the overview page, AllActivityRowsPageView = the schedule page,
'    ActivityLogPageView = the about page, DocumentPageView = the help page.
'  - the controls .ColumnsAndRows' handlers read under another form's names, joined to the page controls the constructor wires each
'    handler to: pbViewerUserProfileProp = the activity page (RunSecondaryExport, its status buttons), pbHeaderFooter =
'    the summary page (RunPrimaryExport), cbGrpUsrProp/cbFNGr = the activity page's group-by/view filters, chkSNo = its
'    advanced view button, radCondition/grpConditions = its tip button/tip browser, cbGrpHdFt/cbFNGrHdFt = the summary
'    page's group-by/view filters, chkHdFtHeader/Footer = the summary page's error/warning buttons, chkShowHeader/
'    Footer/Summary/Details = the activity page's error/warning/ignored/success buttons; USERNAME_GROUPNAME_TEXT/NEW =
'    the group name/account name columns Initialize adds (the group-by switches them as Initialize does). The count
'    labels of that form (FirstTotalLabel, SecondTotalLabel, lbSPSiteCount, lbADCount, lblEx2kCount, lblFSCount), its
'    duplicates check box and link stand on no page: plain controls. AllUsers/ExtraValue: the result icon (TaskIcon).
'  - the writers' and fills' calls on the host's progress reporter, GridHelper, CsvFormatter, ActivityLogStore under this
'    version's names; its log constants and the grid delegates; 018's TaskSettings calls (018 Added/TaskSettings.RunCopy.cs).
Imports System.Data
Imports System.Data.OleDb
Imports Pelvera.XPlica.Exporting.Schema
Imports System.Drawing
Imports GridControls

Namespace ActivityLogExport

    Partial Public Class ActivityLogReport

        ''' <summary>A page's writer: the grid on screen, or a table of the file the page is saved to.</summary>
        Private Interface ReportBuilder
            Sub OnPrepare()
            Sub OnBeginPage()
            Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            Sub OnEndPage()
            Sub OnEnd()
            ReadOnly Property ProcessText() As String
            Property TotalRowCount() As Long
            ReadOnly Property PageRowCount() As Long
        End Interface

        Private Delegate Function RowAdder(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub RowInserter(ByVal index As Integer, ByVal row As DataGridViewRow)
        Private Delegate Sub RowClearer()
        Private Delegate Function AddColumnCallback(ByVal column As DataGridViewColumn) As Integer

        Private Const XPERTS_WRITE_TO_LOG As String = NameOf(XPERTS_WRITE_TO_LOG)
        Private Const XPERT_ERR_INSERTING_ROW As String = NameOf(XPERT_ERR_INSERTING_ROW)
        Private Const XPERT_ERROR_INSERTING_ROW As String = NameOf(XPERT_ERROR_INSERTING_ROW)
        Private Const XPERT_ERROR_READING_LOG As String = NameOf(XPERT_ERROR_READING_LOG)
        Private Const XPERT_NO_DATA As String = NameOf(XPERT_NO_DATA)
        Private Const NO_VALUE_TEXT As String = NameOf(NO_VALUE_TEXT)
        Private Const NO_DATA_TEXT As String = NameOf(NO_DATA_TEXT)
        Private Const AVAIL_PROPERTY_TEXT As String = NameOf(AVAIL_PROPERTY_TEXT)

        Private overviewPage As GridPage
        Private tasksPage As GridPage
        Private settingsPage As GridPage
        Private activityPage As ToolbarGridPage
        Private sourcesPage As GridPage
        Private targetsPage As GridPage
        Private summaryPage As ToolbarGridPage
        Private historyPage As ToolbarGridPage
        Private schedulePage As GridPage
        Private helpPage As BrowserPage
        Private aboutPage As BrowserPage

        Private tasksGrid As DataGridView
        Private activityGrid As DataGridView
        Private sourcesGrid As DataGridView
        Private targetsGrid As DataGridView
        Private summaryGrid As DataGridView

        Private activityTipBrowser As WebBrowser
        Private activityShowTipButton As ToolStripButton
        Private activityViewFilterCombo As ToolStripComboBox
        Private activityFilterCombo As ToolStripComboBox
        Private activitySimpleViewButton As ToolStripButton
        Private activityAdvancedViewButton As ToolStripButton
        Private activityViewByLabel As ToolStripLabel
        Private activityErrorButton As ToolStripButton
        Private activityWarningButton As ToolStripButton
        Private activityIgnoredButton As ToolStripButton
        Private activitySuccessButton As ToolStripButton
        Private activityGroupByLabel As ToolStripLabel

        Private summaryTipBrowser As WebBrowser
        Private summaryShowTipButton As ToolStripButton
        Private summaryGroupByLabel As ToolStripLabel
        Private summaryFilterCombo As ToolStripComboBox
        Private summaryErrorButton As ToolStripButton
        Private summaryWarningButton As ToolStripButton
        Private summarySuccessButton As ToolStripButton
        Private summaryIgnoredButton As ToolStripButton
        Private summaryViewFilterCombo As ToolStripComboBox

        Private historyStatusStrip As ToolStrip
        Private historyTipBrowser As WebBrowser
        Private historyShowTipButton As ToolStripButton

        ''' <summary>Set by Grid_MouseDown (a grid's MouseUp): whether the left button was the one released.</summary>
        Private LeftMouseDown As Boolean
        ''' <summary>Cleared by Load before each page's fill.</summary>
        Private m_isHeadingApplied As Boolean

        ''' <summary>The information icon of the task (the rows' result icon).</summary>
        Private TaskIcon As Icon

        Private ReadOnly FirstTotalLabel As New Label()
        Private ReadOnly SecondTotalLabel As New Label()
        Private ReadOnly lbSPSiteCount As New Label()
        Private ReadOnly lbADCount As New Label()
        Private ReadOnly lblEx2kCount As New Label()
        Private ReadOnly lblFSCount As New Label()
        Private ReadOnly chkShowDuplicates As New CheckBox()
        Private ReadOnly lnkDublicateEvents As New LinkLabel()

        ''' <summary>The pages, in the order they are shown (the base's list).</summary>
        Private Property Pages() As List(Of ActivityPage)
            Get
                Return m_pageViews
            End Get
            Set(ByVal value As List(Of ActivityPage))
                m_pageViews = value
            End Set
        End Property

        ''' <summary>The host's progress reporter, as the file writers call it.</summary>
        Private ReadOnly Property Progress() As WizardViews.ProgressReporter
            Get
                Return ProgressReporter
            End Get
        End Property

        ''' <summary>The result icon of a row whose result column holds a value (the task's information icon).</summary>
        Private ReadOnly Property AllUsers() As Icon
            Get
                Return TaskIcon
            End Get
        End Property

        Private ReadOnly Property ExtraValue() As Icon
            Get
                Return TaskIcon
            End Get
        End Property

        Private ReadOnly Property PageControl() As ActivityPage
            Get
                Return helpPage
            End Get
        End Property

        Private ReadOnly Property SummaryPageView() As ActivityPage
            Get
                Return summaryPage
            End Get
        End Property

        Private ReadOnly Property ComparisonPageView() As ActivityPage
            Get
                Return targetsPage
            End Get
        End Property

        Private ReadOnly Property ReportPageView() As ActivityPage
            Get
                Return settingsPage
            End Get
        End Property

        Private ReadOnly Property PopulatePageView() As ActivityPage
            Get
                Return activityPage
            End Get
        End Property

        Private ReadOnly Property OptionsPageView() As ActivityPage
            Get
                Return historyPage
            End Get
        End Property

        Private ReadOnly Property FillPageView() As ActivityPage
            Get
                Return overviewPage
            End Get
        End Property

        Private ReadOnly Property ActivityRowsPageView() As ActivityPage
            Get
                Return summaryPage
            End Get
        End Property

        Private ReadOnly Property AllActivityRowsPageView() As ActivityPage
            Get
                Return schedulePage
            End Get
        End Property

        Private ReadOnly Property FillReportPageView() As ActivityPage
            Get
                Return overviewPage
            End Get
        End Property

        Private ReadOnly Property ActivityLogPageView() As ActivityPage
            Get
                Return aboutPage
            End Get
        End Property

        Private ReadOnly Property DocumentPageView() As ActivityPage
            Get
                Return helpPage
            End Get
        End Property

        Private ReadOnly Property pbViewerUserProfileProp() As ActivityPage
            Get
                Return activityPage
            End Get
        End Property

        Private ReadOnly Property pbHeaderFooter() As ActivityPage
            Get
                Return summaryPage
            End Get
        End Property

        Private ReadOnly Property cbGrpUsrProp() As ToolStripComboBox
            Get
                Return activityFilterCombo
            End Get
        End Property

        Private ReadOnly Property cbFNGr() As ToolStripComboBox
            Get
                Return activityViewFilterCombo
            End Get
        End Property

        Private ReadOnly Property chkSNo() As ToolStripButton
            Get
                Return activityAdvancedViewButton
            End Get
        End Property

        Private ReadOnly Property radCondition() As ToolStripButton
            Get
                Return activityShowTipButton
            End Get
        End Property

        Private ReadOnly Property grpConditions() As WebBrowser
            Get
                Return activityTipBrowser
            End Get
        End Property

        Private ReadOnly Property cbGrpHdFt() As ToolStripComboBox
            Get
                Return summaryFilterCombo
            End Get
        End Property

        Private ReadOnly Property cbFNGrHdFt() As ToolStripComboBox
            Get
                Return summaryViewFilterCombo
            End Get
        End Property

        Private ReadOnly Property chkHdFtHeader() As ToolStripButton
            Get
                Return summaryErrorButton
            End Get
        End Property

        Private ReadOnly Property chkHdFtFooter() As ToolStripButton
            Get
                Return summaryWarningButton
            End Get
        End Property

        Private ReadOnly Property chkShowHeader() As ToolStripButton
            Get
                Return activityErrorButton
            End Get
        End Property

        Private ReadOnly Property chkShowFooter() As ToolStripButton
            Get
                Return activityWarningButton
            End Get
        End Property

        Private ReadOnly Property chkShowSummary() As ToolStripButton
            Get
                Return activityIgnoredButton
            End Get
        End Property

        Private ReadOnly Property chkShowDetails() As ToolStripButton
            Get
                Return activitySuccessButton
            End Get
        End Property

        Private ReadOnly Property USERNAME_GROUPNAME_TEXT() As String
            Get
                Return Strings2.ColumnGroupName()
            End Get
        End Property

        Private ReadOnly Property USERNAME_GROUPNAME_NEW() As String
            Get
                Return Strings2.ColumnAccountName()
            End Get
        End Property

        Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            FileGrid_KeyDown(sender, e)
        End Sub

        Private Sub Grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            Grid_MouseDown(sender, e)
        End Sub

        Private Sub TasksGrid_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            FileGrid_DoubleClick(sender, e)
        End Sub

        Private Sub SourcesGrid_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            PathGrid_DoubleClick(sender, e)
        End Sub

        Private Sub TargetsGrid_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            DetailGrid_DoubleClick(sender, e)
        End Sub

        Private Sub HelpBrowser_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
            BtnMigration_LinkClicked(sender, e)
        End Sub

        ''' <summary>Runs the select of a page table: True when the table is there (a page writer's next table name).</summary>
        Private Function TableExists(ByVal connectString As String, ByVal query As String) As Boolean
            Using connection As New OleDbConnection(connectString)
                connection.Open()
                Using command As New OleDbCommand(query, connection)
                    Try
                        command.ExecuteScalar()
                        Return True
                    Catch ex As OleDbException
                        Return False
                    End Try
                End Using
            End Using
        End Function

        ''' <summary>A row of a page table's writer (the table of the file the page is saved to).</summary>
        Private Sub AddFormattedRow(ByVal table As DataTable, ByVal values() As Object)
            XPlicaAddRowToDataTable(table, values)
        End Sub

        ''' <summary>Saves the page to the file the user chose: the report database at that path (.LinksAndGridHandlers).</summary>
        Private Sub LoadHtmlFile(ByVal fileName As String)
            InsertRecordForMigrationDB(fileName)
        End Sub

        ''' <summary>Keeps the about page (the product and its licence) among the pages when include is set.</summary>
        Private Sub ShowLicense(ByVal include As Boolean)
            If Not include Then
                Pages.Remove(aboutPage)
            End If
        End Sub

        ''' <summary>Hides the organisational unit settings of a directory task when check is set; this report's pages
        ''' hold none (its settings page lists the run's settings), so there is nothing to hide.</summary>
        Private Sub CheckAndHideOUConfig(ByVal check As Boolean)
        End Sub

        ''' <summary>The run's files the report pages read (the names the log tables read them under).</summary>
        Private NotInheritable Class GlobalConfig

            Public Shared ReadOnly Property ExportProcessSummaryFileName() As String
                Get
                    Return Strings2.hht()
                End Get
            End Property

            Public Shared ReadOnly Property SourceConfiguraionFileName() As String
                Get
                    Return Strings2.hhu()
                End Get
            End Property

            Public Shared ReadOnly Property DestinationConfiguraionFileName() As String
                Get
                    Return Strings2.hhv()
                End Get
            End Property

            ''' <summary>The metadata file of the run (placeholder, its own name).</summary>
            Public Shared ReadOnly Property MetadataFileName() As String
                Get
                    Return NameOf(MetadataFileName)
                End Get
            End Property

        End Class

        Partial Private Class ExportGridTarget
            Implements ReportBuilder

            ''' <summary>The grid's columns are set by the page's Initialize: nothing to prepare.</summary>
            Public Sub OnPrepare() Implements ReportBuilder.OnPrepare
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements ReportBuilder.AddRow
                AddRow(values, isHeader, isLinkRow, isError, message)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportBuilder.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportBuilder.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportBuilder.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportBuilder.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportBuilder.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportBuilder.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class PageWriter

            ''' <summary>The report and the page's table under the names of the writer's other half (.TableWriters, whose
            ''' constructor repeated this one's and is dropped).</summary>
            Private ReadOnly Property _Form() As ActivityLogReport
                Get
                    Return owner
                End Get
            End Property

            Private ReadOnly Property _Table() As DataTable
                Get
                    Return DataTable
                End Get
            End Property

            Private Sub WriterOnPrepare() Implements ReportBuilder.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportBuilder.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportBuilder.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportBuilder.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportBuilder.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportBuilder.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportBuilder.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class IPagedReportSink
            Implements ReportBuilder

            Private Sub WriterOnPrepare() Implements ReportBuilder.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements ReportBuilder.AddRow
                AddRow(values, isHeader, isLinkRow, isError, message)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportBuilder.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportBuilder.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportBuilder.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportBuilder.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportBuilder.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportBuilder.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class ListPageWriter
            Implements ReportBuilder

            Private Sub WriterOnPrepare() Implements ReportBuilder.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements ReportBuilder.AddRow
                AddRow(values, isHeader, isLinkRow, isError, message)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportBuilder.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportBuilder.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportBuilder.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportBuilder.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportBuilder.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportBuilder.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

        Partial Private Class PagedReportBuilder
            Implements ReportBuilder

            Private Sub WriterOnPrepare() Implements ReportBuilder.OnPrepare
                OnPrepare()
            End Sub

            Private Sub WriterAddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "") Implements ReportBuilder.AddRow
                AddRow(values, isHeader, isLinkRow, isError, message)
            End Sub

            Private Sub WriterOnBeginPage() Implements ReportBuilder.OnBeginPage
                OnBeginPage()
            End Sub

            Private Sub WriterOnEndPage() Implements ReportBuilder.OnEndPage
                OnEndPage()
            End Sub

            Private Sub WriterOnEnd() Implements ReportBuilder.OnEnd
                OnEnd()
            End Sub

            Private ReadOnly Property WriterProcessText() As String Implements ReportBuilder.ProcessText
                Get
                    Return ProcessText
                End Get
            End Property

            Private Property WriterTotalRowCount() As Long Implements ReportBuilder.TotalRowCount
                Get
                    Return TotalRowCount
                End Get
                Set(ByVal value As Long)
                    TotalRowCount = value
                End Set
            End Property

            Private ReadOnly Property WriterPageRowCount() As Long Implements ReportBuilder.PageRowCount
                Get
                    Return PageRowCount
                End Get
            End Property
        End Class

    End Class

    Partial Public Class ActivityLogStore

        ''' <summary>The run's process result (ReadXml of the run's summary file).</summary>
        Public ReadOnly Property ImportProcessResultDataSet() As ExportProcessResult
            Get
                Return _processResult
            End Get
        End Property

        ''' <summary>The source libraries' settings.</summary>
        Public ReadOnly Property SourceConfigurationDataSet() As Pelvera.XPlica.Exporting.Schema.LibrarySettings
            Get
                Return _librarySettings
            End Get
        End Property

        ''' <summary>The destination's configuration (the task's project settings).</summary>
        Public ReadOnly Property DestinationConfigurationDataSet() As DataSet
            Get
                Return _projectSettings
            End Get
        End Property

        Public Function GetJobDataSet() As DataSet
            Return _projectSettings
        End Function

    End Class

End Namespace

Namespace GridControls

    Partial Public Class ToolbarGridPage

        Public ReadOnly Property StatusControl() As Object
            Get
                Return Controls.StatusControl
            End Get
        End Property

    End Class

End Namespace

Namespace AppHost

    Partial Public NotInheritable Class GridHelper

        Public Shared Sub ApplyLayout(ByVal grid As DataGridView)
            ResizeColumns(grid)
        End Sub

        Public Shared Sub ReDrawLinks(ByVal grid As DataGridView)
            ResizeColumns(grid)
        End Sub

        ''' <summary>Ends a page's painting lock when its fill is done (IntPtr.Zero).</summary>
        Public Shared Sub EndUpdate(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        Public Shared Sub ResetProgress(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        Public Shared Sub ReleaseProgressHandle(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        Public Shared Sub ReleaseProcessMemory(ByVal handle As IntPtr)
            FlushMemory(handle)
        End Sub

    End Class

End Namespace

Namespace RemotingHelpers

    Partial Public NotInheritable Class CsvFormatter

        Public Shared Function QuoteValue(ByVal value As Object) As String
            Return FormatValue(value)
        End Function

        Public Shared Function EscapeFilterValue(ByVal value As Object) As String
            Return FormatValue(value)
        End Function

    End Class

End Namespace

Namespace WizardViews

    ''' <summary>The status dialog's calls under the names the report pages use.</summary>
    Partial Public Class ProgressReporter

        Public Sub SetStatus(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub Report(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub ChangeProcessStatus(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub IncrementProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub EndProgressTracking(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub ShowProgressInProcessWindow(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        ''' <summary>False while a writer creates its table (the dialog shows it busy), True when it is done.</summary>
        Public Sub SetCompleted(ByVal completed As Boolean)
            CanUpdateUI(completed)
        End Sub

        ''' <summary>Start(True) lets the user cancel the fill that starts.</summary>
        Public Sub Start(ByVal allowCancel As Boolean)
            CancelProcess(allowCancel)
        End Sub

        Public Sub SetAllowReportProcessMessage(ByVal visible As Boolean)
            ShowProgress(visible)
        End Sub

        Public Sub SetTaskbarProgressState(ByVal visible As Boolean)
            ShowProgress(visible)
        End Sub

        Public Sub ShowProcessWindow(ByVal visible As Boolean)
            ShowProgress(visible)
        End Sub

        Public Function IsProcessCancelled() As Boolean
            Return IsCancelRequested
        End Function

        Public Function ReportGenCancelled() As Boolean
            Return IsCancelRequested
        End Function

        Public Function IsCancellationPending() As Boolean
            Return IsCancelRequested
        End Function

        Public Function GetMainForm() As Form
            Return Dialog
        End Function

        Public Function ActiveWindow() As Form
            Return Dialog
        End Function

        Public Function GetProcessWindow() As Form
            Return Dialog
        End Function

    End Class

End Namespace
