' The missing half of ActivityExport.ActivityLogExporter (no designer in the first commit), written from the
' calls of its two files: the activity-log viewer that SharePointConnection.ActivityLogDialog shows (FormBase).
' Its pages: the report of the run's XML activity log (GenerateReport), the site-wise and the web (virtual
' server) activities of the run's Access log, each with its filter toolbar; Save exports both activity sets to
' a workbook through OpenXml (ExportActivityLogChunked, ExportActivityLog). The Access log is read through
' Jet OLE DB, as the exports read it.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports TaskWizard

Namespace ActivityExport
    Partial Public Class ActivityLogExporter

        ''' <summary>The report page (the run's XML activity log).</summary>
        Private ActivityLogReportGenerator As WizardFramework.GridContainer
        ''' <summary>The site-wise activities page and its toolbar.</summary>
        Private siteGridHost As WizardFramework.GridContainer
        Private siteViewComboBox As ToolStripComboBox
        Private firstOptionCheckBox As ToolStripButton
        Private secondOptionCheckBox As ToolStripButton
        Private thirdOptionCheckBox As ToolStripButton
        Private fourthOptionCheckBox As ToolStripButton
        ''' <summary>The web (virtual server) activities page and its toolbar.</summary>
        Private webGridHost As WizardFramework.GridContainer
        Private webViewComboBox As ToolStripComboBox
        Private includeAllCheckBox As ToolStripButton
        Private pairFirstCheckBox As ToolStripButton
        Private pairSecondCheckBox As ToolStripButton
        ''' <summary>Set by CancelLoad; the loaders and exports stop at their next row.</summary>
        Private m_IsCancelled As Boolean

        Public Sub New()
            ActivityLogReportGenerator = New WizardFramework.GridContainer(UiText.ActivityReportMethodName())

            siteGridHost = New WizardFramework.GridContainer(UiText.SITE_WISE_ACTIVITIES())
            siteViewComboBox = NewViewComboBox()
            AddHandler siteViewComboBox.SelectedIndexChanged, AddressOf UpdateGridColumns
            firstOptionCheckBox = NewOptionButton(AddressOf ApplyCheckedOptions)
            secondOptionCheckBox = NewOptionButton(AddressOf ApplyCheckedOptions)
            thirdOptionCheckBox = NewOptionButton(AddressOf ApplyCheckedOptions)
            fourthOptionCheckBox = NewOptionButton(AddressOf ApplyCheckedOptions)
            AddToolbar(siteGridHost, siteViewComboBox, firstOptionCheckBox, secondOptionCheckBox, thirdOptionCheckBox, fourthOptionCheckBox)

            webGridHost = New WizardFramework.GridContainer(UiText.VIRTUAL_SERVER_ACTIVITIES())
            webViewComboBox = NewViewComboBox()
            AddHandler webViewComboBox.SelectedIndexChanged, AddressOf UpdateGridColumnsAlt
            includeAllCheckBox = NewOptionButton(AddressOf ToggleFirstOption)
            pairFirstCheckBox = NewOptionButton(AddressOf ApplyOptionPair)
            pairSecondCheckBox = NewOptionButton(AddressOf ApplyOptionPair)
            AddToolbar(webGridHost, webViewComboBox, includeAllCheckBox, pairFirstCheckBox, pairSecondCheckBox)

            TaskActivityPages.Add(ActivityLogReportGenerator)
            TaskActivityPages.Add(siteGridHost)
            TaskActivityPages.Add(webGridHost)
        End Sub

        Private Shared Function NewViewComboBox() As ToolStripComboBox
            Dim combo As New ToolStripComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
            combo.Items.AddRange(New Object() {UiText.COLUMN_PRIMARY_NAME(), UiText.COLUMN_SECONDARY_NAME()})
            combo.SelectedIndex = 0
            Return combo
        End Function

        Private Shared Function NewOptionButton(ByVal handler As EventHandler) As ToolStripButton
            Dim button As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
            AddHandler button.CheckedChanged, handler
            Return button
        End Function

        Private Shared Sub AddToolbar(ByVal page As WizardFramework.GridContainer, ByVal ParamArray items As ToolStripItem())
            Dim toolbar As New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
            toolbar.Items.AddRange(items)
            page.Controls.Add(toolbar)
        End Sub

        ''' <summary>The progress window of the dialog that shows this viewer.</summary>
        Private ReadOnly Property ProgressForm() As ProcessStatusUpdater
            Get
                Return processStatusUpdater
            End Get
        End Property

        Public Overrides Sub Initialize(ByVal pageViewName As String)
            MyBase.Initialize(pageViewName)
            Select Case pageViewName
                Case UiText.SITE_WISE_ACTIVITIES()
                    InitializeLogView(GridOf(siteGridHost), True)
                Case UiText.VIRTUAL_SERVER_ACTIVITIES()
                    InitializeLogView(GridOf(webGridHost), False)
            End Select
        End Sub

        Public Overrides Sub Load(ByVal pageViewName As String)
            m_IsCancelled = False
            Select Case pageViewName
                Case UiText.ActivityReportMethodName()
                    GenerateReport()
                Case UiText.SITE_WISE_ACTIVITIES()
                    SetCheckedOptions(True, True, True, True)
                Case UiText.VIRTUAL_SERVER_ACTIVITIES()
                    SetOptionPair(True, True)
            End Select
        End Sub

        Public Overrides Function CancelLoad(ByVal pageViewName As String) As Boolean
            m_IsCancelled = True
            Return True
        End Function

        Public Overrides Function CanSaveAs() As Boolean
            Return True
        End Function

        ''' <summary>Writes the site-wise and the web activities of the run to one workbook.</summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            MyBase.Serialize(pageViewName, fileName)
            ExportActivityLogChunked(fileName)
            ExportActivityLog(fileName)
        End Sub

        Private Shared Function GridOf(ByVal page As WizardFramework.GridContainer) As DataGridView
            Return DirectCast(page.ContentView, DataGridView)
        End Function

        ''' <summary>The report's three columns: the task, its items and size, its destination and source counts.</summary>
        Private Sub InitializeActivityLogReportsView(ByVal grid As DataGridView)
            AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(grid.Handle)
            grid.Rows.Clear()
            grid.Columns.Clear()
            For Each name As String In New String() {UiText.TaskNameAttribute(), UiText.ItemCount1Attribute(), UiText.DestinationCount1Attribute()}
                grid.Columns.Add(name, String.Empty)
                grid.Columns(name).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            grid.SelectionMode = DataGridViewSelectionMode.CellSelect
            grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
        End Sub

        ''' <summary>An entry of the log is a task's element: it carries the task's name.</summary>
        Private Function IsActivityEntry(ByVal entry As XElement) As Boolean
            Return entry.Attribute(UiText.TaskNameAttribute()) IsNot Nothing
        End Function

        ''' <summary>A size in bytes as KB, MB or GB.</summary>
        Private Function FormatSize(ByVal size As Double) As String
            Dim units As String() = {"KB", "MB", "GB"}
            Dim value As Double = size / 1024
            Dim unit As Integer = 0
            While value >= 1024 AndAlso unit < units.Length - 1
                value /= 1024
                unit += 1
            End While
            Return value.ToString("0.##") & " " & units(unit)
        End Function

        Private Sub AddTotalRow(ByVal grid As DataGridView, ByVal values() As Object)
            AddMessageRow(grid, values, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
        End Sub

        Private Sub AddReportRow(ByVal grid As DataGridView, ByVal values() As Object)
            AddMessageRow(grid, values, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
        End Sub

        Private Sub AddMessageRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal cellAlignment As DataGridViewContentAlignment, ByVal tag As String)
            Dim row As New DataGridViewRow()
            row.CreateCells(grid, values)
            If boldFont Then
                row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            row.Cells(0).Style.Alignment = cellAlignment
            row.Tag = tag
            grid.Rows.Add(row)
        End Sub

        ''' <summary>True when the workbook holds the sheet.</summary>
        Private Function SheetExists(ByVal fileName As String, ByVal sheetName As String) As Boolean
            Return System.IO.File.Exists(fileName) AndAlso Pelvera.Windows.Application.Data.OpenXmlManager.IssheetExists(fileName, sheetName)
        End Function

        ''' <summary>The columns of an activity page, as the exports name them (the application name only for other task types).</summary>
        Private Sub InitializeLogView(ByVal grid As DataGridView, ByVal siteWise As Boolean)
            AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(grid.Handle)
            grid.Rows.Clear()
            grid.Columns.Clear()
            For Each name As String In LogColumns(siteWise)
                grid.Columns.Add(name, name)
            Next
            If TaskType <> UiText.ACTIVE_TASK_TYPE() Then
                ' The view combo switches between the primary and the secondary name column.
                grid.Columns.Add(UiText.COLUMN_PRIMARY_NAME(), UiText.COLUMN_PRIMARY_NAME())
                grid.Columns.Add(UiText.COLUMN_SECONDARY_NAME(), UiText.COLUMN_SECONDARY_NAME())
                grid.Columns(UiText.COLUMN_SECONDARY_NAME()).Visible = False
            End If
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            AppEnvironmentHost.GridNativeHelper.LockWindowUpdate(IntPtr.Zero)
        End Sub

        Private Function LogColumns(ByVal siteWise As Boolean) As List(Of String)
            Dim columns As New List(Of String)
            If TaskType <> UiText.ACTIVE_TASK_TYPE() Then columns.Add(UiText.COLUMN_APPLICATION_NAME())
            columns.AddRange(New String() {UiText.COLUMN_KEY(), UiText.COLUMN_NAME()})
            If siteWise Then columns.Add(UiText.COLUMN_USERNAME())
            columns.AddRange(New String() {UiText.COLUMN_TIME_STAMP(), UiText.COLUMN_DETAILS()})
            If siteWise Then columns.Add(UiText.COLUMN_DOMAIN())
            columns.Add(UiText.COLUMN_URL())
            Return columns
        End Function

        ''' <summary>Loads the site-wise page (its four toolbar buttons reload it).</summary>
        Private Sub SetCheckedOptions(ByVal firstOption As Boolean, ByVal secondOption As Boolean, ByVal thirdOption As Boolean, ByVal fourthOption As Boolean)
            LoadLogPage(GridOf(siteGridHost), True, UiText.QUERY_ACTIVITY_RESULTS())
        End Sub

        ''' <summary>Loads the web page (its toolbar buttons reload it).</summary>
        Private Sub SetOptionPair(ByVal firstOption As Boolean, ByVal secondOption As Boolean)
            LoadLogPage(GridOf(webGridHost), False, UiText.QUERY_WEB_RESULTS())
        End Sub

        ''' <summary>Fills an activity page with the rows of the run's Access log that the export's query reads.</summary>
        Private Sub LoadLogPage(ByVal grid As DataGridView, ByVal siteWise As Boolean, ByVal query As String)
            If grid.Columns.Count = 0 Then InitializeLogView(grid, siteWise)
            grid.Rows.Clear()
            Try
                Using connection As New OleDbConnection(UiText.CONNECTION_STRING() & ActivityLogPath & UiText.ACTIVITY_LOG_NAME() & UiText.ACTIVITY_LOG_FILE_EXTENSION())
                    connection.Open()
                    Using command As New OleDbCommand(query, connection)
                        Using reader As OleDbDataReader = command.ExecuteReader()
                            Dim columns As List(Of String) = LogColumns(siteWise)
                            While reader.Read() AndAlso Not m_IsCancelled
                                Dim values As New List(Of Object)
                                For Each name As String In columns
                                    values.Add(reader.Item(name))
                                Next
                                grid.Rows.Add(values.ToArray())
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(UiText.ACTIVITY_CATEGORY(), UiText.ON_READ_DETAILS(), ex.Message)
                AddMessageRow(grid, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, String.Empty)
            End Try
        End Sub

    End Class
End Namespace

Namespace AppEnvironmentHost
    Partial Public NotInheritable Class GridNativeHelper
        ''' <summary>Shows the columns in the order they were added.</summary>
        Public Shared Sub ReorderColGridView(ByVal grid As DataGridView)
            For Each column As DataGridViewColumn In grid.Columns
                column.DisplayIndex = column.Index
            Next
        End Sub

        ''' <summary>Ends the grid's update (BeginItemLoading) and paints it again.</summary>
        Public Shared Sub EndGridUpdate(ByVal grid As DataGridView)
            If grid IsNot Nothing Then Pelvera.DMS.GridView.EndUpdate(grid)
        End Sub
    End Class
End Namespace
