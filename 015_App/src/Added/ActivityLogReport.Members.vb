' ActivityReports.ActivityLogReport: members its files call under one name and write under another (another
' version's names for the same members), joined here.
Imports System.Text
Imports System.IO
Imports App.Export.Forms

Namespace ActivityReports
    Partial Public Class ActivityLogReport

        ''' <summary>The kinds of the log's rows (ActivityLogReport.RowImport.vb:39-46).</summary>
        Public Enum Type
            Site
            SubSite
            Folder
        End Enum

        ''' <summary>The HTML of the report page (ActivityLogReport.LinksAndHtmlReport.vb:340).</summary>
        Private strbuilder As New StringBuilder()

        ''' <summary>The run's task settings under the names the writers read.</summary>
        Private ReadOnly Property ExportOptions As Pelvera.SPListX.Exporting.Model.TaskSettings
            Get
                Return taskSettings
            End Get
        End Property

        Private ReadOnly Property Configuration As Pelvera.SPListX.Exporting.Model.TaskSettings
            Get
                Return taskSettings
            End Get
        End Property

        ''' <summary>The status dialog under another version's name.</summary>
        Private ReadOnly Property ProgressHelper As StatusUpdater
            Get
                Return processStatusUpdater1
            End Get
        End Property

        ''' <summary>The report's browser page.</summary>
        Private ReadOnly Property HostView As ReportPages.BrowserPage
            Get
                Return reportPage
            End Get
        End Property

        Private Sub AddPlainColumn(ByVal dataGrid As DataGridView, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type)
            AddGridColumn(dataGrid, columnName, columnHeader, type)
        End Sub

        Private Sub AddLinkGridColumn(ByVal dataGrid As DataGridView, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type)
            AddLinkColumn(dataGrid, columnName, columnHeader, type)
        End Sub

        Private Sub AddTreeGridColumn(ByVal dataView As ExportControls.ContentTree, ByVal columnName As String, ByVal columnHeader As String, ByVal type As System.Type, Optional ByVal visibility As Boolean = True)
            AddTreeColumn(dataView, columnName, columnHeader, type, visibility)
        End Sub

        Private Sub FillReportRows(ByVal writer As ReportWriter, ByVal userAccount As Boolean, ByVal adminAccount As Boolean, ByVal listAction As Boolean, ByVal libraryAction As Boolean)
            FillReport(writer, userAccount, adminAccount, listAction, libraryAction)
        End Sub

        Private Sub SaveSelectedTasks(ByVal fileName As String, ByVal selectedTasks As Dictionary(Of String, Boolean))
            ExportReport(fileName, selectedTasks)
        End Sub
    End Class
End Namespace

Namespace WizardViews
    ''' <summary>The activity report's names for the status dialog (ActivityLogReport*.vb).</summary>
    Partial Public Class StatusUpdater
        Private completed As Boolean

        Public Sub SetCompleted(ByVal value As Boolean)
            completed = value
        End Sub

        Public Sub SetBusy(ByVal busy As Boolean)
            completed = Not busy
        End Sub

        Public Sub UpdateProgress(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Sub SetProcessState(ByVal statusText As String, ByVal percent As Integer)
            UpdateStatus(statusText, percent)
        End Sub

        Public Function IsCancelled() As Boolean
            Return IsCancelRequested
        End Function

        Public Function CheckCancel() As Boolean
            Return IsCancelRequested
        End Function

        Public Function OwnerWindow() As IWin32Window
            Return Dialog
        End Function

        Public Function GetOwnerWindow() As IWin32Window
            Return Dialog
        End Function

        Public Function GetParent() As IWin32Window
            Return Dialog
        End Function

        Public Sub ShowProgress(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub

        Public Sub ResetProcessState(ByVal visible As Boolean)
            ProgressVisible = visible
        End Sub
    End Class
End Namespace

Namespace AppEnvironment
    ''' <summary>The redraw lock under the activity report's names (ActivityLogReport.vb:216-349, .GridRowsAndWorkbook.vb:190, .LinksAndHtmlReport.vb:626).</summary>
    Partial Friend NotInheritable Class NativeHandles

        ''' <summary>Locks the grid's redrawing while its rows are built; IntPtr.Zero releases it.</summary>
        Public Shared Sub LockWindowPainting(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub

        Public Shared Sub ResetHandle(ByVal windowHandle As IntPtr)
            SetActiveHandle(windowHandle)
        End Sub

        ''' <summary>Locks the tree grid's redrawing.</summary>
        Public Shared Sub LockGridPainting(ByVal grid As Control)
            SetActiveHandle(grid.Handle)
        End Sub

        ''' <summary>Releases the lock and redraws the grid with its new columns.</summary>
        Public Shared Sub FitGridColumns(ByVal grid As Control)
            SetActiveHandle(IntPtr.Zero)
            grid.Refresh()
        End Sub

        Public Shared Sub ResizeColumns(ByVal grid As Control)
            FitGridColumns(grid)
        End Sub
    End Class
End Namespace

Namespace ActivityReports
    ''' <summary>The status dialog's event values under the activity report's names (ActivityLogReport.LinksAndHtmlReport.vb:262-266).</summary>
    Friend Module ReportProgressNames
        <System.Runtime.CompilerServices.Extension>
        Public Function GetCommandText(ByVal e As WizardViews.ProgressEventArgs) As String
            Return e.Command
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Function GetArgument(ByVal e As WizardViews.ProgressEventArgs) As Object
            Return e.ProcessStartInfo()
        End Function
    End Module

    Partial Public Class ActivityLogReport
        ' The pages under the names of the other version's Load (ActivityLogReport.ViewLoading.vb:26-58).
        Private ReadOnly Property activityView As ReportPages.ContentTreeForm
            Get
                Return summaryPage
            End Get
        End Property
        Private ReadOnly Property userView As ReportPages.ContentTreeForm
            Get
                Return settingsPage
            End Get
        End Property
        Private ReadOnly Property folderView As ReportPages.ContentTreeForm
            Get
                Return activityLogPage
            End Get
        End Property
        Private ReadOnly Property groupView As ReportPages.ContentTreeForm
            Get
                Return catalogPage
            End Get
        End Property
        Private ReadOnly Property siteView As ReportPages.ContentTreeForm
            Get
                Return fileSummaryPage
            End Get
        End Property
        Private ReadOnly Property contentTypeView As ReportPages.ContentTreeForm
            Get
                Return errorSummaryPage
            End Get
        End Property
        Private ReadOnly Property listView As ReportPages.ContentTreeForm
            Get
                Return exportPage
            End Get
        End Property
    End Class
End Namespace

Namespace ExportControls
    Partial Public Class GridRow
        Public ReadOnly Property Children As GridRowCollection
            Get
                Return New GridRowCollection(ChildRows())
            End Get
        End Property

        Public Function GetCells() As DataGridViewCellCollection
            Return Cells
        End Function
    End Class
End Namespace

Namespace ActivityReports
    Partial Public Class ActivityLogReport
        ' Other versions' names for the pages and their controls (each is read where the page's own control is
        ' wired: the filter combo's handler reads mailBox1/summarySortComboBox, the catalog combo's handler
        ' spTreeView1/detailSortComboBox, the resolution tip button's handler the check box and panel it shows).
        Private ReadOnly Property mailBox1 As ReportPages.ContentTreeForm
            Get
                Return activityLogPage
            End Get
        End Property
        Private ReadOnly Property spTreeView1 As ReportPages.ContentTreeForm
            Get
                Return catalogPage
            End Get
        End Property
        Private ReadOnly Property ContentTreeHost As ReportPages.ContentTreeForm
            Get
                Return activityLogPage
            End Get
        End Property
        Private ReadOnly Property ReportConfig As ReportPages.ContentTreeForm
            Get
                Return activityLogPage
            End Get
        End Property
        Private ReadOnly Property summarySortComboBox As ToolStripComboBox
            Get
                Return activityFilterCombo
            End Get
        End Property
        Private ReadOnly Property detailSortComboBox As ToolStripComboBox
            Get
                Return catalogFilterCombo
            End Get
        End Property
        Private ReadOnly Property physicalExportCheckBox As ToolStripButton
            Get
                Return activityTipButton
            End Get
        End Property
        Private ReadOnly Property physicalExportPanel As Control
            Get
                Return activityTipBrowser
            End Get
        End Property
        ''' <summary>The report page's browser (the HTML report is written into it).</summary>
        Private ReadOnly Property wbActivityDetails As WebBrowser
            Get
                Return CType(reportPage.ContentView, WebBrowser)
            End Get
        End Property
        Private ReadOnly Property reportBrowser As Control
            Get
                Return wbActivityDetails
            End Get
        End Property

        ' The options and counters of the viewer's other version (a form) that no file declares: its choices,
        ' on as the writers' own defaults, and the count labels the writers fill.
        Private ReadOnly folderIdMenuItem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly folderPathMenuItem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly folderNameMenuItem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly groupIdMenuItem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly groupNameMenuItem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly tsmCheck As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly tsmPresentation As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly tsmSolution As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly tsmSystem As New ToolStripMenuItem() With {.Checked = True}
        Private ReadOnly includeSitesCheckBox As New CheckBox() With {.Checked = True}
        Private ReadOnly includeListsCheckBox As New CheckBox() With {.Checked = True}
        Private ReadOnly includeFoldersCheckBox As New CheckBox() With {.Checked = True}
        Private ReadOnly includeItemsCheckBox As New CheckBox() With {.Checked = True}
        Private ReadOnly includeHeaderCheckBox As New CheckBox() With {.Checked = True}
        Private ReadOnly openAfterExportCheckBox As New CheckBox()
        Private ReadOnly chckBxListDetails As New CheckBox()
        Private ReadOnly btnShowStatus As New CheckBox()
        Private ReadOnly Dlrqs As New CheckBox()
        Private ReadOnly ChkDatabaseReport As New CheckBox()
        Private ReadOnly RebuildCheckBox As New CheckBox()
        Private ReadOnly pnlStatus As New Panel()
        Private ReadOnly grpBx3 As New Panel()
        Private ReadOnly DatabaseReportPanel As New Panel()
        Private ReadOnly RebuildProgressPanel As New Panel()
        Private ReadOnly lblErrorCount As New Label()
        Private ReadOnly lblIgnoredCount As New Label()
        Private ReadOnly lblWarningCount As New Label()
        Private ReadOnly lblSuccessCount As New Label()
        Private ReadOnly lblWebCount As New Label()
        Private ReadOnly lblSiteCount As New Label()
        Private ReadOnly lblListCount As New Label()
        Private ReadOnly lblItemCount As New Label()
        Private ReadOnly TotalCountLabel As New Label()
        Private ReadOnly AllCountLabel As New Label()
        Private ReadOnly CreateListCountLabel As New Label()
        Private ReadOnly DeleteListCountLabel As New Label()
        Private ReadOnly LblSitecollectionstotal As New Label()
        Private ReadOnly LblListoperationnew As New Label()
        Private ReadOnly LblListoperationother As New Label()
        Private ReadOnly LblSiteoperationold As New Label()
        Private ReadOnly TotalRecordsLabel As New Label()
        Private ReadOnly TotalLogRecordsLabel As New Label()
        Private ReadOnly ListRecordsLabel As New Label()
        Private ReadOnly LibraryRecordsLabel As New Label()

        ' The writers' running state.
        Private IntCount As Integer
        Private intNodeCount As Integer
        Private listRowCount As Integer
        Private childRowCount As Integer
        Private lastChildRow As ExportControls.GridRow
        Private searchColumnText As String = String.Empty
        Private matchedRowLocation As String = String.Empty
        Private previousLocation As String = String.Empty
        Private IsLeftMouseButtonClicked As Boolean
        Private cachedReport As String
        ''' <summary>The activity database's rows of the tree page (set when the tree's root is added).</summary>
        Private exportSource As ExportDataSource

        Private ReadOnly Property RowDataSource As ExportDataSource
            Get
                Return exportSource
            End Get
        End Property

        Private Delegate Function AddRowDelegate(ByVal row As DataGridViewRow) As Integer
        Private Delegate Sub InsertRowDelegate(ByVal rowIndex As Integer, ByVal row As DataGridViewRow)
        Private Delegate Sub ClearRowsDelegate()
        Private Delegate Function AddColumnDelegate(ByVal columnName As String, ByVal headerText As String) As Integer
        Private Delegate Function AddLinkColumnDelegate(ByVal column As DataGridViewColumn) As Integer

        ' The page writers under the names of the other version's Load and Serialize (ActivityLogReport.ViewLoading.vb:26-58,
        ' .GridExport.vb:270, .GridRowsAndWorkbook.vb:373-388): the writers of the same pages that no caller names.
        Private Sub ExportGroups(ByVal writer As ReportWriter, ByVal groupId As Boolean, ByVal groupName As Boolean)
            ExportActivityRows(writer, groupId, groupName)
        End Sub

        Private Sub ExportGridView(ByVal writer As ReportWriter, ByVal includeHeader As Boolean, ByVal openAfterExport As Boolean)
            ExportGroups(writer, includeHeader, openAfterExport)
        End Sub

        Private Sub ShowLists(ByVal writer As ReportWriter, ByVal se As Boolean, ByVal ie As Boolean)
            LoadActivityRows(writer, se, ie)
        End Sub

        Private Sub ExportItemDetails(ByVal writer As ReportWriter, ByVal siteCollections As Boolean, ByVal siteOperations As Boolean)
            LoadLogEntries(writer, siteCollections, siteOperations)
        End Sub

        Private Sub ExportSummarySheet(ByVal writer As ReportWriter, ByVal se As Boolean, ByVal ie As Boolean)
            ShowActivitySummary(writer, se, ie)
        End Sub

        ''' <summary>The report page: the HTML report of the run's activity database.</summary>
        Private Sub ShowSyntexAnalytics()
            BuildReportFromDatabase()
        End Sub

        ''' <summary>The finish page: the run's task settings as the task report shows them.</summary>
        Private Sub ShowListUpdateAnalytics()
            Dim finishReport As New App.ImportOptions.ExportReport(TaskName, TaskType, CType(finishPage.ContentView, WebBrowser), ActivityLogPath & ReportStrings.TaskSettingsFileName())
            finishReport.Export()
        End Sub

        ' The tree writers GridExporter calls (ActivityLogReport.LinksAndHtmlReport.vb:588-614): a row's children are loaded by
        ' LoadChildRows, a child row is grouped under its folder by AddFolderRowToGroup/AddFolderRow.
        Private Sub AddTreeNodes(ByVal row As ExportControls.GridRow)
            LoadChildRows(row)
        End Sub

        Private Sub AddChildRow(ByVal parentRow As ExportControls.GridRow, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal level As Short)
            AddFolderRowToGroup(parentRow, values, isLink, linkColumn, isDisabled, level)
        End Sub

        Private Sub AddChildLinkRow(ByVal parentRow As ExportControls.GridRow, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal level As Short)
            AddFolderRow(parentRow, values, isLink, linkColumn, isDisabled, level)
        End Sub

        ''' <summary>A top row of the tree grid; its Tag (the level) lets it load its children when expanded.</summary>
        Private Sub AddTreeRow(ByVal tree As ExportControls.ContentTree, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal index As Integer, ByVal level As String)
            Dim row As ExportControls.GridRow = CType(tree.ChildRows().AddRow(New ExportControls.GridRow(), values), ExportControls.GridRow)
            If Not String.IsNullOrEmpty(level) Then row.Tag = level
            If isLink AndAlso Not isDisabled AndAlso linkColumn < row.Cells.Count Then
                row.Cells(linkColumn).Style.Font = New Font(tree.DefaultCellStyle.Font, FontStyle.Underline)
                row.Cells(linkColumn).Style.ForeColor = Color.Blue
            End If
        End Sub

        Private Sub AddTreeLinkRow(ByVal tree As ExportControls.ContentTree, ByVal values() As Object, ByVal isLink As Boolean, ByVal linkColumn As Integer, ByVal isDisabled As Boolean, ByVal index As Integer, ByVal level As String)
            AddTreeRow(tree, values, isLink, linkColumn, isDisabled, index, level)
        End Sub

        ''' <summary>The rows of one kind of the activity database as top rows of the tree, when shown.</summary>
        Private Sub AddNodes(ByVal tree As ExportControls.ContentTree, ByVal rows As List(Of Object()), ByVal show As Boolean)
            If Not show Then Return
            For Each values As Object() In rows
                AddTreeRow(tree, values, False, 0, False, 0, "")
            Next
        End Sub

        Private Sub AddSiteNodes(ByVal tree As ExportControls.ContentTree, ByVal rows As List(Of Object()), ByVal show As Boolean)
            AddNodes(tree, rows, show)
        End Sub
    End Class

    ''' <summary>
    ''' The run's activity database (Access, its connection string from the report) as the tree page reads it: the
    ''' sites, lists, folders and items rows, the status counts and a folder's child rows.
    ''' </summary>
    Friend Class ExportDataSource
        Private ReadOnly connectionString As String
        Public ReadOnly Property RootCaption As String
        Public ReadOnly Property Sites As New List(Of Object())
        Public ReadOnly Property Lists As New List(Of Object())
        Public ReadOnly Property Folders As New List(Of Object())
        Public ReadOnly Property Items As New List(Of Object())
        Public Property ErrorCount As Integer
        Public Property IgnoredCount As Integer
        Public Property WarningCount As Integer
        Public Property SuccessCount As Integer

        Public Sub New(ByVal connectionString As String, ByVal rootCaption As String)
            Me.connectionString = connectionString
            Me.RootCaption = rootCaption
            Using conn As New System.Data.OleDb.OleDbConnection(connectionString)
                conn.Open()
                ReadRows(conn, ReportStrings.SelectSiteRows(), Sites)
                ReadRows(conn, ReportStrings.SelectListRows(), Lists)
                ReadRows(conn, ReportStrings.SelectFolderRows(), Folders)
                ReadRows(conn, ReportStrings.SelectItemRows(), Items)
                ErrorCount = Count(conn, ReportStrings.SelectErrorCount())
                IgnoredCount = Count(conn, ReportStrings.SelectIgnoredCount())
                WarningCount = Count(conn, ReportStrings.SelectWarningCount())
                SuccessCount = Count(conn, ReportStrings.SelectSuccessCount())
            End Using
        End Sub

        ''' <summary>The rows under the folder (each row's values as text).</summary>
        Public Function GetChildRows(ByVal folderPath As String) As List(Of String())
            Dim rows As New List(Of String())
            Using conn As New System.Data.OleDb.OleDbConnection(connectionString)
                conn.Open()
                Using cmd As New System.Data.OleDb.OleDbCommand(ReportStrings.SelectChildRows(), conn)
                    cmd.Parameters.AddWithValue("@folder", folderPath)
                    Using reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As String
                            For i As Integer = 0 To reader.FieldCount - 1
                                values(i) = Convert.ToString(reader.GetValue(i))
                            Next
                            rows.Add(values)
                        End While
                    End Using
                End Using
            End Using
            Return rows
        End Function

        Private Shared Sub ReadRows(ByVal conn As System.Data.OleDb.OleDbConnection, ByVal query As String, ByVal rows As List(Of Object()))
            Using cmd As New System.Data.OleDb.OleDbCommand(query, conn)
                Using reader As System.Data.OleDb.OleDbDataReader = cmd.ExecuteReader()
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        rows.Add(values)
                    End While
                End Using
            End Using
        End Sub

        Private Shared Function Count(ByVal conn As System.Data.OleDb.OleDbConnection, ByVal query As String) As Integer
            Using cmd As New System.Data.OleDb.OleDbCommand(query, conn)
                Return Convert.ToInt32(cmd.ExecuteScalar())
            End Using
        End Function
    End Class
End Namespace

Namespace ExportControls
    Partial Public Class GridRow
        ''' <summary>The row's node state (its image in the tree column), set by the folder grouping.</summary>
        Public Property NodeState As Integer

        ''' <summary>The row's level in the tree, set by the search rows.</summary>
        Public Property HierarchyLevel As Integer
    End Class

    ''' <summary>The rows under a report row, added as report rows.</summary>
    Public Class GridRowCollection
        Private ReadOnly rows As Pelvera.DMS.Controls.TreeRowCollection

        Public Sub New(ByVal rows As Pelvera.DMS.Controls.TreeRowCollection)
            Me.rows = rows
        End Sub

        Public Function Add(ByVal ParamArray values() As Object) As GridRow
            Return CType(rows.AddRow(New GridRow(), values), GridRow)
        End Function
    End Class
End Namespace

Namespace WizardViews
    Partial Public Class StatusUpdater
        ' The report's other names (ActivityLogReport.AuditListing.vb:194-359, .GridExport.vb:75).
        Public Sub SetRunning(ByVal running As Boolean)
            SetBusy(running)
        End Sub

        Public Sub __nf0af8cc65dc0498c2851cd99(ByVal busy As Boolean)
            SetBusy(busy)
        End Sub

        Public Sub ShowStatusText(ByVal statusText As String, ByVal percent As Integer)
            UpdateProgress(statusText, percent)
        End Sub

        Public Function CancelRequested() As Boolean
            Return IsCancelled()
        End Function

        Public ReadOnly Property StatusWindow As IWin32Window
            Get
                Return OwnerWindow()
            End Get
        End Property
    End Class
End Namespace

Namespace AppEnvironment
    Partial Public NotInheritable Class AppPaths
        ''' <summary>The folder the report's template workbook is written to (ActivityLogReport.GridRowsAndWorkbook.vb:288), in the data folder.</summary>
        Public Shared Function GetReportFolder() As String
            Return Path.Combine(GetDataFolder(), "Reports")
        End Function

        ''' <summary>The folder of the program's logs, which the report's metadata and batch links read the task from.</summary>
        Public Shared Function GetProtocolLogFolder() As String
            Return ConfigHelpers.AppDataPaths.GetErrorLogFolder()
        End Function
    End Class

End Namespace

Namespace AppCore
    ''' <summary>The run's Access databases (ActivityLogReport.GridExport.vb:44; the report's WorkbookSheets, as the batch pages').</summary>
    Partial Friend NotInheritable Class SheetReader
        Public Shared Function GetDatabaseConnectionString(ByVal databasePath As String, ByVal password As String) As String
            Dim builder As New System.Data.OleDb.OleDbConnectionStringBuilder()
            builder.Provider = "Microsoft.Jet.OLEDB.4.0"
            builder.DataSource = databasePath
            builder("Jet OLEDB:Database Password") = password
            Return builder.ConnectionString
        End Function
    End Class
End Namespace
