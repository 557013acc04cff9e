' The missing half of ActivityExport.ActivityLogView, written from the calls of its four files: the older
' activity-log viewer that SharePointConnection.ActivityLogDialog shows.
Imports App.Wizard
Namespace ApplicationHost
    ''' <summary>The base of the activity-log viewers as these files name it: the dialog's viewer base, FormBase.</summary>
    Public Class BaseGridForm
        Inherits AppEnvironmentHost.FormBase
    End Class
End Namespace

Namespace ReportData
    ''' <summary>
    ''' A page of the activity-log dialog as these files name it: part 020's grid page as the dialog's page type
    ''' (WizardFramework.GridContainer, 020 Added/WizardFramework.GridContainer.cs).
    ''' </summary>
    Public Class GridHostControl
        Inherits ActivityViews.ActivityPageView
        Implements WizardFramework.GridContainer

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub

        Public ReadOnly Property PageViewName() As String Implements Pelvera.DocKIT.Controls.IActivityPageView.PageViewName
            Get
                Return CType(Me, ActivityViews.IWizardPage).PageViewName
            End Get
        End Property

        Public Property Description() As String Implements Pelvera.DocKIT.Controls.IActivityPageView.Description
            Get
                Return CType(Me, ActivityViews.IWizardPage).Description
            End Get
            Set(ByVal value As String)
                CType(Me, ActivityViews.IWizardPage).Description = value
            End Set
        End Property

        Public Property IsLoaded() As Boolean Implements Pelvera.DocKIT.Controls.IActivityPageView.IsLoaded
            Get
                Return CType(Me, ActivityViews.IWizardPage).IsLoaded
            End Get
            Set(ByVal value As Boolean)
                CType(Me, ActivityViews.IWizardPage).IsLoaded = value
            End Set
        End Property

        Public ReadOnly Property View() As Object Implements Pelvera.DocKIT.Controls.IActivityPageView.View
            Get
                Return CType(Me, ActivityViews.IWizardPage).View
            End Get
        End Property

        Public ReadOnly Property ContentView() As Object Implements Pelvera.DocKIT.Controls.IActivityPageView.ContentView
            Get
                Return CType(Me, ActivityViews.IWizardPage).ContentView
            End Get
        End Property
    End Class
End Namespace

Namespace ActivityData
    ''' <summary>
    ''' The data sets a run leaves as XML files in its log folder, which the viewer reads into them: the activity log
    ''' and the bulk task details, the detailed and the overall activity, the task history and its schedule history.
    ''' </summary>
    Public Class ActivityDataStore
        Public ReadOnly Property ActivitylogDataSet As New DataSet()
        Public ReadOnly Property BulkTaskDataSet As New DataSet()
        Public ReadOnly Property DetailDataSet As New DataSet()
        Public ReadOnly Property OverallDataSet As New DataSet()
        Private ReadOnly _taskHistoryDataSet As New DataSet()
        Private ReadOnly _historyDataSet As New DataSet()

        ''' <summary>Every caller passes empty values: the store starts with empty data sets that the files are read into.</summary>
        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal logPath As String, ByVal settings As Object, ByVal withHistory As Boolean, ByVal readOnlyStore As Boolean, ByVal userName As String)
        End Sub

        Public Function GetTaskHistoryDataSet() As DataSet
            Return _taskHistoryDataSet
        End Function

        Public Function GetHistoryDataSet() As DataSet
            Return _historyDataSet
        End Function
    End Class
End Namespace

Namespace TextUtilities
    Partial Public NotInheritable Class FilterQuoter
        ' Quote: Added/TaskWizard.Pages.vb.
        Public Shared Function QuoteValue(ByVal value As Object) As String
            Return Quotes(value)
        End Function
    End Class
End Namespace

' LoggerProvider.LogManager.GetLogger: Added/TaskWizard.Pages.vb.

Namespace ApplicationHost
    ''' <summary>The painting lock of a grid under the names ActivityLogView calls (020's GridView lock).</summary>
    Partial Public NotInheritable Class GridPaintSuspender
        Public Shared Sub StopRedraw(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.LockWindowUpdate(grid.Handle)
        End Sub

        Public Shared Sub SuspendPainting(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.LockWindowUpdate(grid.Handle)
        End Sub

        Public Shared Sub SuspendPaint(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.LockWindowUpdate(grid.Handle)
        End Sub

        Public Shared Sub StartRedraw(ByVal grid As DataGridView)
            Pelvera.DMS.GridView.LockWindowUpdate(IntPtr.Zero)
            grid.Invalidate()
        End Sub

        Public Shared Sub ResumePainting(ByVal grid As DataGridView)
            StartRedraw(grid)
        End Sub

        Public Shared Sub ResumePaint(ByVal grid As DataGridView)
            StartRedraw(grid)
        End Sub

        Public Shared Sub ResetHandle(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        Public Shared Sub SetOwner(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub

        Public Shared Sub ReleaseHandle(ByVal handle As IntPtr)
            Pelvera.DMS.GridView.LockWindowUpdate(handle)
        End Sub
    End Class
End Namespace

Namespace ActivityExport
    Partial Public Class ActivityLogView

        ''' <summary>The pages: task history report, last executed task, detailed activity, and the two activity lists of the run's Access log.</summary>
        Private gcMain As ReportData.GridHostControl
        Private ugfLastExecutedTaskDetails As ReportData.GridHostControl
        Private GridHost As ReportData.GridHostControl
        Private m_activitygrid As ReportData.GridHostControl
        Private ActivityGridTwo As ReportData.GridHostControl
        ''' <summary>The two activity lists' toolbars.</summary>
        Private cmbColumnsOne As ToolStripComboBox
        Private chkincludecolumnheader As ToolStripButton
        Private chkAppend As ToolStripButton
        Private optTotalDocFree As ToolStripButton
        Private optTotalDocOcclusion As ToolStripButton
        Private cmbColumnsTwo As ToolStripComboBox
        Private chkAllColumnsTwo As ToolStripButton
        Private chkheader As ToolStripButton
        Private chkfooter As ToolStripButton
        ''' <summary>Set by CancelLoad; the loaders and exports stop at their next row.</summary>
        Private _pstop As Boolean

        Public Sub New()
            gcMain = New ReportData.GridHostControl(Strings2.TaskHistoryTableName())
            ugfLastExecutedTaskDetails = New ReportData.GridHostControl(Strings2.LastExecutedTaskHeader())
            GridHost = New ReportData.GridHostControl(Strings2.DetailActivityFileName())

            m_activitygrid = New ReportData.GridHostControl(Strings2.fma())
            cmbColumnsOne = NewColumnsComboBox(AddressOf ApplyGridSortOnSelection)
            chkincludecolumnheader = NewOptionButton(AddressOf OnOptionsChanged)
            chkAppend = NewOptionButton(AddressOf OnOptionsChanged)
            optTotalDocFree = NewOptionButton(AddressOf OnOptionsChanged)
            optTotalDocOcclusion = NewOptionButton(AddressOf OnOptionsChanged)
            AddToolbar(m_activitygrid, cmbColumnsOne, chkincludecolumnheader, chkAppend, optTotalDocFree, optTotalDocOcclusion)

            ActivityGridTwo = New ReportData.GridHostControl(Strings2.fle())
            cmbColumnsTwo = NewColumnsComboBox(AddressOf ApplyGridSortOnCheck)
            chkAllColumnsTwo = NewOptionButton(AddressOf OnFilterOneChanged)
            chkheader = NewOptionButton(AddressOf OnSortOptionChanged)
            chkfooter = NewOptionButton(AddressOf OnSortOptionChanged)
            AddToolbar(ActivityGridTwo, cmbColumnsTwo, chkAllColumnsTwo, chkheader, chkfooter)

            TaskActivityPages.Add(gcMain)
            TaskActivityPages.Add(ugfLastExecutedTaskDetails)
            TaskActivityPages.Add(GridHost)
            TaskActivityPages.Add(m_activitygrid)
            TaskActivityPages.Add(ActivityGridTwo)
        End Sub

        Private Shared Function NewColumnsComboBox(ByVal handler As EventHandler) As ToolStripComboBox
            Dim combo As New ToolStripComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
            combo.Items.AddRange(New Object() {Strings2.fla(), Strings2.flb()})
            combo.SelectedIndex = 0
            AddHandler combo.SelectedIndexChanged, handler
            Return combo
        End Function

        Private Shared Function NewOptionButton(ByVal handler As EventHandler) As ToolStripButton
            Dim button As New ToolStripButton() With {.CheckOnClick = True, .Checked = True}
            AddHandler button.CheckedChanged, handler
            Return button
        End Function

        Private Shared Sub AddToolbar(ByVal page As ReportData.GridHostControl, ByVal ParamArray items As ToolStripItem())
            Dim toolbar As New ToolStrip() With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
            toolbar.Items.AddRange(items)
            page.Controls.Add(toolbar)
        End Sub

        Public Overrides Sub Load(ByVal pageViewName As String)
            _pstop = False
            Select Case pageViewName
                Case Strings2.TaskHistoryTableName()
                    LoadActivityReport()
                Case Strings2.LastExecutedTaskHeader()
                    LoadActivityLog()
                Case Strings2.DetailActivityFileName()
                    LoadActivityLog2()
                Case Strings2.fma()
                    ValidateUserActivity(True, True, True, True)
                Case Strings2.fle()
                    LoadAllColumnsForActivityGridTwo(True, True)
            End Select
        End Sub

        Public Overrides Function CancelLoad(ByVal pageViewName As String) As Boolean
            _pstop = True
            Return True
        End Function

        Public Overrides Function CanSaveAs() As Boolean
            Return True
        End Function

        ''' <summary>Writes the run's two activity lists to the workbook, through the same Jet connection as the log.</summary>
        Public Overrides Sub Serialize(ByVal pageViewName As String, ByVal fileName As String)
            MyBase.Serialize(pageViewName, fileName)
            Dim destination As String = Strings2.ªΕ() & fileName & Strings2.ªΖ()
            SyncActivityLog(destination)
            SyncActivityLogFiltered(destination)
        End Sub

#Region " Progress "

        ''' <summary>The dialog's progress window under the names these files call.</summary>
        Private ReadOnly Property ProgressReporter() As ProgressWindow
            Get
                Return New ProgressWindow(processStatusUpdater)
            End Get
        End Property

        Private NotInheritable Class ProgressWindow
            Private ReadOnly _updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater

            Public Sub New(ByVal updater As Pelvera.Windows.Application.UI.ProcessStatusUpdater)
                _updater = updater
            End Sub

            Public Function GetOwnerWindow() As Object
                Return _updater.UpdaterUI
            End Function

            Public Sub UpdateProgressBar(ByVal text As String, ByVal percentage As Integer)
                _updater.OnProcessStatusUpdate(text, percentage)
            End Sub

            Public Sub SetProgress(ByVal text As String, ByVal percentage As Integer)
                _updater.OnProcessStatusUpdate(text, percentage)
            End Sub

            Public Sub IncrementProgress(ByVal text As String, ByVal percentage As Integer)
                _updater.OnProcessStatusUpdate(text, percentage)
            End Sub

            Public Sub ReportProgress(ByVal text As String, ByVal percentage As Integer)
                _updater.OnProcessStatusUpdate(text, percentage)
            End Sub

            Public Sub ShowProgressBar(ByVal visible As Boolean)
                _updater.ShowProgressBar = visible
            End Sub

            ''' <summary>A running bar (marquee) while the rows are written.</summary>
            Public Sub StartProgressBarTimer(ByVal running As Boolean)
                _updater.MarqueeStyle = running
            End Sub
        End Class

#End Region

#Region " Grid rows "

        ''' <summary>An empty three-column report grid (a label, a value, a detail).</summary>
        Private Sub InitializeGrid(ByVal grid As DataGridView)
            grid.Rows.Clear()
            grid.Columns.Clear()
            grid.ColumnCount = 3
            For Each column As DataGridViewColumn In grid.Columns
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            grid.SelectionMode = DataGridViewSelectionMode.CellSelect
            grid.BackgroundColor = Color.FromKnownColor(KnownColor.Window)
        End Sub

        Private Sub ResetGrid(ByVal grid As DataGridView)
            InitializeGrid(grid)
        End Sub

        Private Sub ClearDataGridView(ByVal grid As DataGridView)
            InitializeGrid(grid)
        End Sub

        Private Sub AddGridRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal cellAlignment As DataGridViewContentAlignment)
            grid.Rows.Add(NewRow(grid, values, boldFont, alignment, cellAlignment))
        End Sub

        Private Sub FillDataGridViewWithData(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal cellAlignment As DataGridViewContentAlignment)
            grid.Rows.Add(NewRow(grid, values, boldFont, alignment, cellAlignment))
        End Sub

        Private Sub AddReportRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal cellAlignment As DataGridViewContentAlignment)
            grid.Rows.Add(NewRow(grid, values, boldFont, alignment, cellAlignment))
        End Sub

        ''' <summary>Inserts a row at an index; an index past the end appends it.</summary>
        Private Sub InsertReportRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal rowIndex As Integer, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment)
            Dim row As DataGridViewRow = NewRow(grid, values, boldFont, alignment, alignment)
            If rowIndex < grid.Rows.Count Then
                grid.Rows.Insert(rowIndex, row)
            Else
                grid.Rows.Add(row)
            End If
        End Sub

        ''' <summary>A row whose link cell (a file of the log folder) is underlined in blue when it opens a file.</summary>
        Private Sub AddLinkRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal open As Boolean, ByVal linkColumnIndex As Integer)
            Dim row As DataGridViewRow = NewRow(grid, values, False, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            row.Tag = linkColumnIndex
            If open Then
                row.Cells(linkColumnIndex).Style.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Underline)
                row.Cells(linkColumnIndex).Style.ForeColor = Color.Blue
            End If
            grid.Rows.Add(row)
        End Sub

        Private Shared Function NewRow(ByVal grid As DataGridView, ByVal values() As Object, ByVal boldFont As Boolean, ByVal alignment As DataGridViewContentAlignment, ByVal cellAlignment As DataGridViewContentAlignment) As DataGridViewRow
            Dim row As New DataGridViewRow()
            row.CreateCells(grid, values)
            If boldFont Then
                row.DefaultCellStyle.Font = New Font(grid.DefaultCellStyle.Font, FontStyle.Bold)
            End If
            row.DefaultCellStyle.Alignment = alignment
            row.Cells(0).Style.Alignment = cellAlignment
            Return row
        End Function

        Private Function GetBooleanText(ByVal value As Boolean) As String
            Return If(value, Global.Pelvera.Dockit.UIManagement.Dialogs.Strings.Boolean.YES(), Global.Pelvera.Dockit.UIManagement.Dialogs.Strings.Boolean.NO())
        End Function

        Private Function GetYesNoText(ByVal value As Object) As String
            Return GetBooleanText(value IsNot Nothing AndAlso value IsNot DBNull.Value AndAlso CBool(value))
        End Function

#End Region

#Region " The activity lists of the run's Access log "

        ''' <summary>The sheet of an export's page: the destination's table name with the page number (none for page 0).</summary>
        Private Function GenerateExchangeDBPath(ByVal destination As String, ByVal rowOffset As Integer) As String
            Return Strings2.fma() & If(rowOffset = 0, "", CStr(rowOffset))
        End Function

        Private Function GenerateDBPath(ByVal destination As String, ByVal rowOffset As Integer) As String
            Return Strings2.fle() & If(rowOffset = 0, "", CStr(rowOffset))
        End Function

        ''' <summary>Loads the first activity list (its four toolbar buttons reload it).</summary>
        Private Sub ValidateUserActivity(ByVal includeColumnHeader As Boolean, ByVal append As Boolean, ByVal totalDocFree As Boolean, ByVal totalDocOcclusion As Boolean)
            LoadActivityList(CType(m_activitygrid.ContentView, DataGridView), Strings2.fmc())
        End Sub

        ''' <summary>Loads the second activity list (its toolbar buttons reload it).</summary>
        Private Sub LoadAllColumnsForActivityGridTwo(ByVal firstOption As Boolean, ByVal secondOption As Boolean)
            LoadActivityList(CType(ActivityGridTwo.ContentView, DataGridView), Strings2.ªγ())
        End Sub

        ''' <summary>Fills an activity list with the rows the export's query reads from the run's Access log (Jet OLE DB).</summary>
        Private Sub LoadActivityList(ByVal grid As DataGridView, ByVal query As String)
            grid.Rows.Clear()
            grid.Columns.Clear()
            Try
                Using connection As New System.Data.OleDb.OleDbConnection(Strings2.ªΕ() & ActivityLogPath & Strings2.dlg() & Strings2.ªΖ())
                    connection.Open()
                    Using command As New System.Data.OleDb.OleDbCommand(query, connection)
                        Using reader As System.Data.OleDb.OleDbDataReader = command.ExecuteReader()
                            For index As Integer = 0 To reader.FieldCount - 1
                                grid.Columns.Add(reader.GetName(index), reader.GetName(index))
                            Next
                            While reader.Read() AndAlso Not _pstop
                                Dim values(reader.FieldCount - 1) As Object
                                reader.GetValues(values)
                                grid.Rows.Add(values)
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                LoggerProvider.LogManager.GetLogger().WriteToLog(Strings2.TAB_DOCUMENT_SETTINGS(), Strings2.ERR_ACTIVITY_LOG_FILE_VALIDATION(), ex.Message)
                InitializeGrid(grid)
                AddGridRow(grid, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            End Try
        End Sub

#End Region

    End Class
End Namespace
