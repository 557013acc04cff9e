' The missing half of MappingWizard.ActivityLogExporter (the other version's activity-log viewer, which
' SharePointConnection.ActivityLogDialog shows), written from the calls of its five files: its base under the other
' version's name (Contracts.ProcessTaskBase = AppEnvironmentHost.FormBase, with the pages, the progress window and
' the cancel flag the files read), the page fields the constructor sets and the loaders read under other names
' (summaryControl = the summary page, designLogsControl = the error list page), the grid-row helpers, the two log pages'
' loaders and the export that Serialize calls. The run's Access log is read through Jet OLE DB, as the exports read it.
Imports System.Data.OleDb
Imports Controls2
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports TaskWizard

Namespace Contracts
    ''' <summary>The other version's name of the activity-log viewers' base (AppEnvironmentHost.FormBase).</summary>
    Public Class ProcessTaskBase
        Inherits AppEnvironmentHost.FormBase
        Implements Pelvera.DocKIT.ITaskActivityViewer

        ''' <summary>The viewer's pages in the order the dialog shows them (a page left Nothing is not shown).</summary>
        Protected NodeContentObjects As List(Of WizardFramework.GridContainer)
        ''' <summary>Set by CancelLoad; the loaders and exports stop at their next row.</summary>
        Protected CancelRequested As Boolean
        Protected LogLoaded As Boolean
        Private _showHeader As Boolean
        Private _showNavigation As Boolean

        ''' <summary>The pages the dialog shows: NodeContentObjects.</summary>
        Public Shadows Property TaskActivityPages() As List(Of Pelvera.DocKIT.Controls.IActivityPageView) Implements Pelvera.DocKIT.ITaskActivityViewer.TaskActivityPages
            Get
                If NodeContentObjects Is Nothing Then Return MyBase.TaskActivityPages
                Return NodeContentObjects.Cast(Of Pelvera.DocKIT.Controls.IActivityPageView)().ToList()
            End Get
            Set(ByVal value As List(Of Pelvera.DocKIT.Controls.IActivityPageView))
                MyBase.TaskActivityPages = value
            End Set
        End Property

        ''' <summary>The progress window of the dialog that shows this viewer.</summary>
        Protected ReadOnly Property ProgressNotifier() As ProcessStatusUpdater
            Get
                Return processStatusUpdater
            End Get
        End Property

        Public Overrides Function CancelLoad(ByVal pageViewName As String) As Boolean
            CancelRequested = True
            Return True
        End Function

        ''' <summary>Whether the dialog shows the run's header (task, times, remarks) and the previous/next buttons.</summary>
        Protected Sub ShowHeader(ByVal value As Boolean)
            _showHeader = value
        End Sub

        Protected Sub ShowNavigation(ByVal value As Boolean)
            _showNavigation = value
        End Sub
    End Class

    Partial Public NotInheritable Class GridHelper
        ''' <summary>The grids' common look: whole rows selected, no row headers, no added rows.</summary>
        Public Shared Sub ApplyGridStyle(ByVal grid As DataGridView)
            grid.RowHeadersVisible = False
            grid.AllowUserToAddRows = False
            grid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End Sub

        ''' <summary>Locks the grid's window while its rows are added (EndControlUpdate ends it).</summary>
        Public Shared Sub BeginControlUpdate(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.BeginUpdate(grid)
        End Sub

        Public Shared Sub EndControlUpdate(ByVal grid As DataGridView)
            If grid IsNot Nothing Then Pelvera.DMS.GridView.EndUpdate(grid)
        End Sub

        ''' <summary>Releases the painting lock (IntPtr.Zero).</summary>
        Public Shared Sub FitToContainer(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        Public Shared Sub EndAutoResize(ByVal handle As IntPtr)
            LockWindowUpdate(handle)
        End Sub

        ''' <summary>Locks the grid's window and clears its rows before a report is written to it.</summary>
        Public Shared Sub FilteredGenericlist2(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.BeginUpdate(grid)
            grid.Rows.Clear()
        End Sub

        ''' <summary>Ends the update FilteredGenericlist2 began and sizes the columns to their content.</summary>
        Public Shared Sub DestroyPlaceHolder(ByVal grid As DataGridView)
            If grid Is Nothing Then Return
            Pelvera.DMS.GridView.EndUpdate(grid)
            Pelvera.DMS.GridView.ResizeGridView(grid)
        End Sub
    End Class
End Namespace

Namespace Pelvera.Windows.Management
    ''' <summary>The Windows painting lock under the name the error-list loader calls (020's GridView).</summary>
    Public NotInheritable Class NativeMethods
        Private Sub New()
        End Sub

        Public Shared Function LockWindowUpdate(ByVal handle As IntPtr) As Boolean
            Return Global.Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Function
    End Class
End Namespace

Namespace MappingWizard
    Partial Public Class ActivityLogExporter

        ' The pages, as the constructor creates them (the error list page is created with the viewer).
        ' They are 020's pages (SummaryGridView, FilteredGridView and BrowserView are project aliases of ActivityPageView2,
        ' FilterableActivityPageView and ActivityPageBrowserView), held as the interfaces whose members the files call.
        Private ImportingSummaryMessageNode As ActivityViews.IBannerPage
        Private ErrorListNode As WizardFramework.GridContainer = New ActivityViews.ActivityPageView2(ResourceStrings.ErrorListViewName())
        Private PrimaryGridHost As ActivityViews.IValidationPage
        Private SecondaryGridHost As ActivityViews.IValidationPage
        Private ReportBrowserNode As WizardFramework.GridContainer
        Private SettingsBrowserNode As WizardFramework.GridContainer
        Private ProgressNode As WizardFramework.GridContainer
        ''' <summary>The page of the users' and groups' permission report (LoadActivityLog); no page of the viewer is it.</summary>
        Private ReportGridContainer As WizardFramework.GridContainer
        Private _reportId As Integer
        Private PrimaryGrid As DataGridView
        Private SecondaryGrid As DataGridView
        ' The filtered pages' toolbars.
        Private ViewSelector As ToolStripComboBox
        Private IncludeHeadersCheck As ToolStripButton
        Private IncludeDatesCheck As ToolStripButton
        Private IncludeErrorsCheck As ToolStripButton
        Private IncludeStatusCheck As ToolStripButton
        Private SecondaryViewSelector As ToolStripComboBox
        Private FirstOptionCheck As ToolStripButton
        Private SecondOptionCheck As ToolStripButton
        Private SecondaryIgnoredCheck As ToolStripButton
        Private SecondarySuccessCheck As ToolStripButton
        ''' <summary>Read by OnFirstOptionChanged/OnSecondOptionChanged, which nothing joins (as their twins in the
        ''' ActivityExport copy); no page's toolbar holds it.</summary>
        Private SummaryCheck As ToolStripButton

        ''' <summary>The summary page, as PopulateActivityGrid names it.</summary>
        Private ReadOnly Property summaryControl() As WizardFramework.GridContainer
            Get
                Return ImportingSummaryMessageNode
            End Get
        End Property

        ''' <summary>The error list page, as LoadActivityLog2 names it.</summary>
        Private ReadOnly Property designLogsControl() As WizardFramework.GridContainer
            Get
                Return ErrorListNode
            End Get
        End Property

        Private Function CreateProgressNode() As WizardFramework.GridContainer
            Return New ActivityViews.ActivityPageView2(ResourceStrings.ProcessCompleted())
        End Function

        Public Overrides Function CanSaveAs() As Boolean
            Return True
        End Function

#Region " Grid rows "

        ''' <summary>A column of the log pages: an image column for the status icon, else a text column of the value's type.</summary>
        Private Sub AddColumn(ByVal grid As DataGridView, ByVal name As String, ByVal headerText As String, ByVal valueType As Type, ByVal isImage As Boolean)
            Dim column As DataGridViewColumn
            If isImage Then
                column = New DataGridViewImageColumn() With {.ValuesAreIcons = True}
            Else
                column = New DataGridViewTextBoxColumn()
            End If
            column.Name = name
            column.HeaderText = headerText
            column.ValueType = valueType
            grid.Columns.Add(column)
        End Sub

        ''' <summary>Clears the page's rows before a loader writes them (the columns stay as Initialize set them).</summary>
        Private Sub PrepareGrid(ByVal grid As DataGridView)
            grid.Rows.Clear()
            grid.AllowUserToAddRows = False
        End Sub

        Private Sub Initialize_GridAppearance(ByVal grid As DataGridView)
            PrepareGrid(grid)
            Contracts.GridHelper.ApplyGridStyle(grid)
        End Sub

        Private Sub AddRow(ByVal grid As DataGridView, ByVal values() As Object)
            AddFormattedRow(grid, values, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
        End Sub

        Private Sub AddTotalRow(ByVal grid As DataGridView, ByVal values() As Object)
            AddFormattedRow(grid, values, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
        End Sub

        Private Sub BindPropertyValue(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal firstCellAlignment As DataGridViewContentAlignment, ByVal tag As String)
            AddFormattedRow(grid, values, boldFont, alignment, firstCellAlignment, tag)
        End Sub

        Private Sub WriteRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal firstCellAlignment As DataGridViewContentAlignment, ByVal tag As String)
            AddFormattedRow(grid, values, boldFont, alignment, firstCellAlignment, tag)
        End Sub

        ''' <summary>A row of values (bold for a heading), aligned, its first cell aligned on its own, tagged.</summary>
        Private Sub AddFormattedRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal firstCellAlignment As DataGridViewContentAlignment, ByVal tag As String)
            Dim row As New DataGridViewRow()
            row.CreateCells(grid)
            ' As DataGridViewRow.SetValues: a value beyond the grid's columns is left out.
            For index As Integer = 0 To Math.Min(values.Length, row.Cells.Count) - 1
                row.Cells(index).Value = values(index)
            Next
            If boldFont Then row.DefaultCellStyle.Font = New Font(grid.Font, FontStyle.Bold)
            row.DefaultCellStyle.Alignment = alignment
            If row.Cells.Count > 0 Then row.Cells(0).Style.Alignment = firstCellAlignment
            row.Tag = tag
            grid.Rows.Add(row)
        End Sub

        ''' <summary>A row whose cell at linkIndex links to the file it names.</summary>
        Private Sub BindHyperlinkValue(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal linkIndex As Integer)
            AddFormattedRow(grid, values, boldFont, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
            Dim row As DataGridViewRow = grid.Rows(grid.Rows.Count - 1)
            If linkIndex < row.Cells.Count Then
                row.Cells(linkIndex) = New DataGridViewLinkCell() With {.Value = values(linkIndex)}
            End If
        End Sub

        ''' <summary>The status column shows its icon; a row without one shows nothing there.</summary>
        Private Sub OnGridCellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            Dim grid As DataGridView = DirectCast(sender, DataGridView)
            If e.ColumnIndex >= 0 AndAlso grid.Columns(e.ColumnIndex).Name = ResourceStrings.ColumnStatus() AndAlso Not TypeOf e.Value Is Icon Then
                e.Value = Nothing
                e.FormattingApplied = True
            End If
        End Sub

#End Region

#Region " Pages "

        Private Sub EnableIncludeOptions(ByVal includeHeaders As Boolean, ByVal includeDates As Boolean, ByVal includeStatus As Boolean, ByVal includeErrors As Boolean)
            LoadPrimaryGrid(includeHeaders, includeDates, includeStatus, includeErrors)
        End Sub

        ''' <summary>Fills the primary log page with the rows of the run's Access log that its export reads.</summary>
        Private Sub LoadPrimaryGrid(ByVal includeHeaders As Boolean, ByVal includeDates As Boolean, ByVal includeStatus As Boolean, ByVal includeErrors As Boolean)
            LoadLogPage(PrimaryGrid, ResourceStrings.SelectAllItemLogQuery())
        End Sub

        ''' <summary>Fills the secondary log page with the rows of the run's Access log that its export reads.</summary>
        Private Sub LoadGrid(ByVal firstOption As Boolean, ByVal secondOption As Boolean)
            LoadLogPage(SecondaryGrid, ResourceStrings.SelectAllItemQuery())
        End Sub

        ''' <summary>Reads the query's rows into the page's columns of the same names.</summary>
        Private Sub LoadLogPage(ByVal grid As DataGridView, ByVal query As String)
            PrepareGrid(grid)
            Try
                Using connection As New OleDbConnection(ResourceStrings.SharedString() & ActivityLogPath & ResourceStrings.ActivityLogTableName() & ResourceStrings.DataSource())
                    connection.Open()
                    Using command As New OleDbCommand(query, connection)
                        Using reader As OleDbDataReader = command.ExecuteReader()
                            While reader.Read() AndAlso Not CancelRequested
                                Dim row As New DataGridViewRow()
                                row.CreateCells(grid)
                                For Each column As DataGridViewColumn In grid.Columns
                                    For field As Integer = 0 To reader.FieldCount - 1
                                        If reader.GetName(field) = column.Name AndAlso Not reader.IsDBNull(field) Then row.Cells(column.Index).Value = reader.GetValue(field)
                                    Next
                                Next
                                grid.Rows.Add(row)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.DisplayLogMethod(), ex.Message)
                AddFormattedRow(grid, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
            End Try
        End Sub

        ''' <summary>The run's report (an HTML file of the run's folder), when the run wrote one.</summary>
        Private Sub LoadReport()
            ShowDocument(ReportBrowserNode, ActivityLogPath & ResourceStrings.ReportViewName())
        End Sub

        ''' <summary>The task's settings as the run saved them (an HTML file of the run's folder).</summary>
        Private Sub LoadSettingsPage()
            ShowDocument(SettingsBrowserNode, ActivityLogPath & ResourceStrings.SettingsViewName())
        End Sub

        Private Sub ShowDocument(ByVal page As WizardFramework.GridContainer, ByVal fileName As String)
            Dim browser As WebBrowser = DirectCast(page.ContentView, WebBrowser)
            If IO.File.Exists(fileName) Then
                browser.DocumentText = IO.File.ReadAllText(fileName)
            Else
                browser.DocumentText = ResourceStrings.NoActivityFound_()
            End If
        End Sub

        ''' <summary>A link of the report opens in its own program; the report stays on the page.</summary>
        Private Sub OnReportBrowserNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
            If e.Url IsNot Nothing AndAlso e.Url.IsFile Then
                e.Cancel = True
                If IO.File.Exists(e.Url.LocalPath) Then Process.Start(e.Url.LocalPath)
            End If
        End Sub

#End Region

#Region " Export "

        ''' <summary>Writes both item logs of the run to one workbook.</summary>
        Private Sub ExportToFile(ByVal fileName As String)
            ExportActivityLog(fileName)
            ExportActivityRows(fileName)
        End Sub

        ''' <summary>Runs a workbook command (the sheet and its columns) on the export file; False when it fails.</summary>
        Private Function UpdateActivityLogFile(ByVal activityFilePath As String, ByVal commandText As String) As Boolean
            Try
                Using connection As New OleDbConnection(ResourceStrings.SharedString() & activityFilePath & ResourceStrings.DataSource())
                    connection.Open()
                    Using command As New OleDbCommand(commandText, connection)
                        command.ExecuteNonQuery()
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.MetaGetFilePath(), ex.Message)
                Return False
            End Try
        End Function

#End Region

    End Class

    ''' <summary>The grid helpers the error-list loader calls on its page (LoadActivityLog2).</summary>
    Friend Module ActivityPageGridHelpers

        ''' <summary>The window's colour behind the rows.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SetBackGroundColor(ByVal page As WizardFramework.GridContainer, ByVal grid As DataGridView)
            grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
        End Sub

        ''' <summary>Ends the grid's update (the painting lock) and sizes its columns to their content.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub EndUpdate(ByVal page As WizardFramework.GridContainer, ByVal grid As DataGridView)
            If grid Is Nothing Then Return
            Pelvera.DMS.GridView.EndUpdate(grid)
            Pelvera.DMS.GridView.ResizeGridView(grid)
        End Sub

    End Module
End Namespace
