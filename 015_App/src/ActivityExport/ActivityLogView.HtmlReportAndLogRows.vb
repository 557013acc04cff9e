' Renders an activity-log report as HTML from an Access database read through OleDb, opens the
' file or folder path held in a grid row, and defines nested writer classes. LoadActivityLog opens
' the connection, reads two scalar counts and a row reader, and hands them to WriteLogRows.
' WriteLogRows collects name/value settings, builds activityFileHtml through a fixed sequence of
' Write* helpers and assigns the result to reportBrowser. GridRowWriter forwards rows to this
' view's grid and tree methods. The Access writers fill a DataSet, add rows through AddDataRow and
' push them back with DataAdapter.Update in OnEndPage, switching processStatusUpdater1 between
' marquee and status text.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports AdvancedSearchRuleWizard

Namespace ActivityExport
Partial Public Class ActivityLogView : Inherits AppCore.TreeWriterBase
    ''' <summary>
    ''' Raises TaskCompleted, which OnStatusUpdated handles. The nested writer classes also reach
    ''' this field through their solution reference to change the marquee style and the status text,
    ''' so they share it with the view.
    ''' </summary>
    Private WithEvents processStatusUpdater1 As WizardViews.ProcessStatusUpdater
    ''' <summary>
    ''' Created fresh at the start of WriteLogRows and appended to by every Write* helper. Calling a
    ''' helper before WriteLogRows has run would hit a Nothing field and throw a
    ''' NullReferenceException.
    ''' </summary>
    Private activityFileHtml As StringBuilder

#Region "Import Progress Updation"
    ''' <summary>
    ''' Calls __nf0af8cc65dc0498c2851cd99(False) for every completed task before branching. A key
    ''' that matches neither resource string gets no further handling.
    ''' </summary>
    Private Sub OnStatusUpdated(ByVal sender As Object, ByVal e As WizardViews.ProcessStatusArgs) Handles processStatusUpdater1.TaskCompleted
        processStatusUpdater1.__nf0af8cc65dc0498c2851cd99(False)
        Select Case e.Key
            Case StringResources.cqe()
                ' e.Argument must be a TreeGridControls.GridRow, or CType throws
                ' InvalidCastException.
                StartExport(CType(e.Argument, TreeGridControls.GridRow))
            Case StringResources.cqf()
                processStatusUpdater1.SetMarqueeStyle(True)
                processStatusUpdater1.ShowStatusText(StringResources.cqd(), 100)
        End Select
    End Sub

    ''' <summary>
    ''' Uses the five-argument GridRowWriter constructor, so the writer targets the given GridRow
    ''' through sourceTree. VIWVPZ is reset to 0 before FinishNodeWithSubNode receives the four
    ''' checkbox states in the order agl, u4BFy, G3fgMZ, agm.
    ''' </summary>
    Private Sub StartExport(ByVal _solution As TreeGridControls.GridRow)
        ' The two trailing True arguments only select the GridRow constructor overload. That
        ' constructor ignores their values.
        Dim pageProcessor = New GridRowWriter(Me, _solution, StringResources.cqd(), True, True)
        VIWVPZ = 0
        FinishNodeWithSubNode(pageProcessor, agl.Checked, u4BFy.Checked, G3fgMZ.Checked, agm.Checked)
    End Sub
#End Region

#Region "Open File\Folder Path"
    ''' <summary>
    ''' The row's Tag holds the index of the cell that carries the path, and CInt converts it. A
    ''' Nothing row or a Nothing Tag ends the method quietly. Any exception is logged instead of
    ''' shown, including one from Process.Start, a non-numeric Tag or a null cell value.
    ''' </summary>
    Private Sub OpenSelectedItem(ByVal _dataGrid As DataGridView)
        Dim _dgvRow As DataGridViewRow = Nothing
        Dim FilePathIdentifier As String

        Try
            _dgvRow = _dataGrid.CurrentRow
            If Not _dgvRow Is Nothing Then
                If Not _dgvRow.Tag Is Nothing Then
                    FilePathIdentifier = CStr(_dgvRow.Cells(CInt(_dgvRow.Tag)).Value)
                    Dim filePathLength As Integer = FilePathIdentifier.Length
                    ' Paths of 247 characters or more are skipped with no message. For example, a
                    ' length of 246 goes on to open the item, while 247 does nothing.
                    If filePathLength < 247 Then
                        ' A path that starts with the cpz prefix is started without any existence
                        ' check. Every other path must exist as a file or a directory.
                        If FilePathIdentifier.StartsWith(StringResources.cpz()) Then
                            Process.Start(FilePathIdentifier)
                        Else
                            ' VB `Or` evaluates both checks, so Directory.Exists also runs when
                            ' the file exists. The result is the same.
                            If File.Exists(FilePathIdentifier) Or Directory.Exists(FilePathIdentifier) Then
                                Process.Start(FilePathIdentifier)
                            Else
                                ' The missing path is placed between cqa and ceb in an information
                                ' box. Nothing is logged in this case.
                                MessageBox.Show(StringResources.cqa() & FilePathIdentifier & StringResources.ceb(), StringResources.cqb(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.coe(), StringResources.cqc(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Write Activity Log"

#Region "Html Tag Methods"
    ''' <summary>
    ''' Writes the first five lines of the document. WriteLogRows calls it immediately after
    ''' creating the buffer, so these lines always come before any header or row.
    ''' </summary>
    Private Sub WriteStyleHeader()
        activityFileHtml.AppendLine(StringResources.cpu())
        activityFileHtml.AppendLine(StringResources.cpv())
        activityFileHtml.AppendLine(StringResources.cpw())
        activityFileHtml.AppendLine(StringResources.cpx())
        activityFileHtml.AppendLine(StringResources.cpy())
    End Sub

    ''' <summary>
    ''' The cps line is added only when more than one setting was collected. With a count of 1 it is
    ''' skipped, and with a count of 2 it is included.
    ''' </summary>
    Private Sub WriteSummaryHeader(ByVal _columnsCount As Integer)
        activityFileHtml.AppendLine(StringResources.cpq())
        activityFileHtml.AppendLine(StringResources.coy())
        activityFileHtml.AppendLine(StringResources.cpr())
        If _columnsCount > 1 Then
            activityFileHtml.AppendLine(StringResources.cps())
        End If
        activityFileHtml.AppendLine(StringResources.cpt())
    End Sub

    ''' <summary>
    ''' Opens a section, writes the fixed cpk–cpn lines, then writes a line with the count in
    ''' decimal text between cpo and cpp. For example, 3 gives cpo &amp; "3" &amp; cpp. A blank line
    ''' follows, then the footer.
    ''' </summary>
    Private Sub WriteSummary(ByVal _columnsCount As Integer)
        WriteSectionStart()
        activityFileHtml.AppendLine(StringResources.cpk())
        activityFileHtml.AppendLine(StringResources.cpl())
        activityFileHtml.AppendLine(StringResources.cpm())
        activityFileHtml.AppendLine(StringResources.cpn())
        activityFileHtml.AppendLine(StringResources.cpo() & _columnsCount & StringResources.cpp())
        activityFileHtml.AppendLine("")
        WriteFooter()
    End Sub

    ''' <summary>
    ''' Appends three groups separated by blank lines. The first and second groups share the cpc
    ''' line, and every group ends with cpd.
    ''' </summary>
    Private Sub WriteFooter()
        activityFileHtml.AppendLine(StringResources.cpa())
        activityFileHtml.AppendLine(StringResources.cpb())
        activityFileHtml.AppendLine(StringResources.cpc())
        activityFileHtml.AppendLine(StringResources.cpd())

        activityFileHtml.AppendLine("")
        activityFileHtml.AppendLine(StringResources.cpe())
        activityFileHtml.AppendLine(StringResources.cpf())
        activityFileHtml.AppendLine(StringResources.cpg())
        activityFileHtml.AppendLine(StringResources.cpc())
        activityFileHtml.AppendLine(StringResources.cpd())
        activityFileHtml.AppendLine("")
        activityFileHtml.AppendLine(StringResources.cph())
        activityFileHtml.AppendLine(StringResources.cpi())
        activityFileHtml.AppendLine(StringResources.cpj())
        activityFileHtml.AppendLine(StringResources.cpd())
    End Sub

    ''' <summary>
    ''' Shares its first line, coy, with WriteSummaryHeader, so coy appears twice in a rendered
    ''' report.
    ''' </summary>
    Private Sub WriteTitleLines()
        activityFileHtml.AppendLine(StringResources.coy())
        activityFileHtml.AppendLine(StringResources.coz())
    End Sub

    Private Sub WriteLineOne()
        activityFileHtml.AppendLine(StringResources.cox())
    End Sub

    Private Sub WriteLineTwo()
        activityFileHtml.AppendLine(StringResources.cow())
    End Sub

    ''' <summary>
    ''' Writes one line per dictionary entry in enumeration order. A zero-based counter goes between
    ''' cos and cot, and the HTML-escaped key and value follow. For example, two entries produce
    ''' lines numbered 0 and 1. An empty dictionary writes nothing.
    ''' </summary>
    Private Sub WriteSettingsRows(ByVal _columnNames As Dictionary(Of String, String))
        Dim count As Integer = 0

        For Each keyValueName As KeyValuePair(Of String, String) In _columnNames
            activityFileHtml.AppendLine(StringResources.cos() & count & StringResources.cot() & HtmlText(keyValueName.Key) & StringResources.cou() & HtmlText(keyValueName.Value) & StringResources.cov())
            count += 1
        Next
    End Sub

    ''' <summary>
    ''' Replaces &amp; first so the entities added by the later replacements are not escaped a
    ''' second time. For example, a&lt;b&amp;"c" becomes a&amp;lt;b&amp;amp;&amp;quot;c&amp;quot;. A
    ''' Nothing value yields an empty string rather than an exception.
    ''' </summary>
    Private Shared Function HtmlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&#39;")
    End Function

    ''' <summary>
    ''' Used by WriteSummary. WriteSectionEnd and WriteDocumentEnd are appended last by
    ''' WriteLogRows, in that order.
    ''' </summary>
    Private Sub WriteSectionStart()
        activityFileHtml.AppendLine(StringResources.cor())
    End Sub

    Private Sub WriteSectionEnd()
        activityFileHtml.AppendLine(StringResources.coq())
    End Sub

    Private Sub WriteDocumentEnd()
        activityFileHtml.AppendLine(StringResources.cop())
    End Sub
#End Region

#Region "Data Reading Methods"
    ''' <summary>
    ''' Reads two counts and the log rows from the Access file at ActivityLogPath, then renders the
    ''' settings summary into reportBrowser.
    ''' </summary>
    Private Sub LoadActivityLog()
        Dim activityInfocDBConnection As OleDbConnection = Nothing
        Dim cmdCount As OleDbCommand = Nothing
        Dim dataReader As OleDbDataReader = Nothing
        Dim connectionString As StringBuilder
        Dim noSplitterColumnsCount As Long = 0
        Dim iCmd As OleDbCommand = Nothing

        Try
            'Open connection to the activity log database
            connectionString = New StringBuilder(StringResources.coh())
            ' ActivityLogPath is inserted into the connection text exactly as stored, between coh
            ' and coi.
            connectionString.Append(ActivityLogPath & StringResources.coi())
            connectionString.Append(StringResources.coj())
            activityInfocDBConnection = New OleDbConnection(connectionString.ToString())
            activityInfocDBConnection.Open()

            ' ExecuteScalar returns Nothing for an empty result, and Convert.ToInt64 turns that
            ' into 0. A DBNull result throws instead and lands in the Catch below. totalCount caps
            ' how many reader rows WriteLogRows will count.
            Dim totalCount As Long = 0
            cmdCount = New OleDbCommand()
            cmdCount.Connection = activityInfocDBConnection
            cmdCount.CommandText = StringResources.cok()
            totalCount = Convert.ToInt64(cmdCount.ExecuteScalar)

            ' Reuses the same command object with new text, so the Finally block needs to dispose
            ' only one counting command.
            cmdCount.CommandText = StringResources.col()
            noSplitterColumnsCount = Convert.ToInt64(cmdCount.ExecuteScalar)

            iCmd = New OleDbCommand(StringResources.com(), activityInfocDBConnection)
            ' The reader is opened before the count is checked. When the count is zero it is never
            ' read but is still closed in Finally.
            dataReader = iCmd.ExecuteReader()

            ' A zero or negative count shows the fixed con text instead of a generated report, and
            ' activityFileHtml is left as it was.
            If noSplitterColumnsCount > 0 Then
                WriteLogRows(dataReader, noSplitterColumnsCount, totalCount)
            Else
                reportBrowser.DocumentText = StringResources.con()
            End If

        Catch ex As Exception
            ' Errors from opening the database, the counts or the reader end here. reportBrowser
            ' then keeps its previous content.
            Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.coe(), StringResources.coo(), ex.Message)
        Finally
            ' The reader is closed before the connection it reads from. Each object is checked for
            ' Nothing because a failure can stop the Try block before later objects are created.
            If Not dataReader Is Nothing Then
                dataReader.Close()
            End If
            If Not cmdCount Is Nothing Then
                cmdCount.Dispose()
            End If
            If Not iCmd Is Nothing Then
                iCmd.Dispose()
                iCmd = Nothing
            End If
            If Not activityInfocDBConnection Is Nothing Then
                activityInfocDBConnection.Close()
                activityInfocDBConnection.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replaces activityFileHtml, reads rows until totalCount rows are counted or the reader is
    ''' exhausted, and collects name/value pairs from rows whose type column is negative. It then
    ''' renders the report and assigns it to reportBrowser. Any rendering failure is logged, and the
    ''' browser is not updated.
    ''' </summary>
    Private Sub WriteLogRows(ByVal dataReader As OleDbDataReader, ByVal noSplitterColumnsCount As Long, ByVal totalCount As Long)
        activityFileHtml = New StringBuilder

        Dim columnNames As Dictionary(Of String, String) = Nothing
        Try
            WriteStyleHeader()

            Dim typeOfCol As Integer = 0
            Dim rowCount As Long = 0  'Keeps track of the rows that are iterated in the DataReader
            Dim columnRowCount As Long = 0 'Keeps track of number of rows which contains the required data

            If Not dataReader Is Nothing Then
                columnNames = New Dictionary(Of String, String)
                ' For example, with totalCount 3 and five rows available, only three rows are
                ' read. With totalCount 5 and two rows, the loop stops when Read returns False.
                While rowCount < totalCount AndAlso dataReader.Read
                    Try
                        ' A DBNull type sets typeOfCol to 0. Text that is
                        ' not an integer sets it to 0 through TryParse. Only negative types are
                        ' collected.
                        If Not dataReader(StringResources.coc()) Is DBNull.Value Then
                            Integer.TryParse(CStr(dataReader(StringResources.coc())), typeOfCol)
                        Else
                            typeOfCol = 0
                        End If
                        If typeOfCol < 0 Then
                            ' The name comes from the cdb column and falls back to ccy when cdb is
                            ' DBNull. IIf evaluates all three column reads whatever the condition.
                            ' If both columns are DBNull, the conversion to String throws and the
                            ' row is logged and skipped.
                            Dim col As String = IIf(dataReader(StringResources.cdb()) Is DBNull.Value, dataReader(StringResources.ccy()), dataReader(StringResources.cdb()))
                            ' A DBNull data column becomes an empty string, so every collected
                            ' name has a non-Nothing value.
                            Dim data As String = IIf(dataReader(StringResources.cod()) Is DBNull.Value, "", dataReader(StringResources.cod()))

                            ' A repeated name overwrites the earlier value instead of adding a
                            ' second entry, so the last row wins. For example, rows (A,1) then
                            ' (A,2) leave {A:2} and a count of 1.
                            If columnNames.Count > 0 Then
                                If columnNames.ContainsKey(col) Then
                                    columnNames(col) = data
                                Else
                                    columnNames.Add(col, data)
                                End If
                            Else
                                columnNames.Add(col, data)
                            End If
                            ' columnRowCount is incremented here but not read later in the method.
                            columnRowCount += 1
                        End If
                        ' This increment is inside the per-row Try. A row that throws is logged
                        ' but not counted toward totalCount, so the loop may read more physical
                        ' rows than totalCount.
                        rowCount += 1
                    Catch ex As Exception
                        ' A failure on one row is logged and the loop moves on to the next Read
                        ' instead of ending the report.
                        Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.coe(), StringResources.cof(), ex.Message)
                    End Try
                End While
            End If

            'renderHtml
            WriteSummaryHeader(columnNames.Count)
            ' The helpers must keep this order: header, title, settings rows, two separator lines,
            ' summary with footer, then the section and document ends. When dataReader was
            ' Nothing, columnNames is still Nothing, so the count read just above throws, and the
            ' Catch logs it without updating reportBrowser.
            WriteTitleLines()
            WriteSettingsRows(columnNames)
            WriteLineOne()
            WriteLineTwo()
            WriteSummary(columnNames.Count)
            WriteSectionEnd()
            WriteDocumentEnd()

            If Not activityFileHtml Is Nothing Then
                ' Assigning DocumentText replaces whatever the browser showed before with the full
                ' report built in this call.
                reportBrowser.DocumentText = activityFileHtml.ToString
            End If
        Catch ex As Exception
            Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.coe(), StringResources.cog(), ex.Message)
        Finally
            ' Drops the local dictionary reference whether rendering succeeded or failed.
            If Not (columnNames Is Nothing) Then
                columnNames = Nothing
            End If
        End Try
    End Sub
#End Region

#End Region

#Region "Processor"
    ''' <summary>
    ''' Adapts NodeWriter callbacks to this view's grid and tree methods. Each constructor sets only
    ''' one target: grid, gridTree or sourceTree. A callback that uses an unset target passes
    ''' Nothing to the view's method. rowCount backs TotalRowCount and PageRowCount, and OnEndPage
    ''' resets it.
    ''' </summary>
    Private Class GridRowWriter
        Implements NodeWriter

#Region "TreeView Processors"

        Public Sub AddTreeRootRow(ByVal connectionString As String, ByVal folderProcessedPath As String) Implements NodeWriter.AddTreeRootRow
            ' Passes gridTree, which is Nothing when the writer was built with the GridRow
            ' constructor, as StartExport does.
            Me.solution.ahx(Me.gridTree, connectionString, folderProcessedPath)
        End Sub

        Public Sub AddSubNode() Implements NodeWriter.AddSubNode
            Me.solution.PopulateRows(Me.sourceTree)
        End Sub

#End Region

#Region "DataGridView Processors"

        ''' <summary>
        ''' Link rows go to ahr with the link column index and the length-limit flag, and isLinkRow
        ''' is always True there. Other rows go to AppendRow with header and error flags and
        ''' top-left alignment for both alignment arguments.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False) Implements NodeWriter.AddRow
            If isLinkRow Then
                Me.solution.ahr(Me.grid, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit)
            Else
                Me.solution.AppendRow(Me.grid, values, isHeader, isError, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            End If
        End Sub

#End Region

        Public Sub AddTreeGridRow(ByVal values() As Object, ByVal Optional isHeader As Boolean = False, ByVal Optional isLinkRow As Boolean = False, ByVal Optional isError As Boolean = False, ByVal Optional linkColumnIndex As Integer = 2, ByVal Optional isFilePathExceedsMaxLimit As Boolean = False, ByVal Optional index As Integer = 0, ByVal Optional level As String = "") Implements NodeWriter.AddTreeGridRow
            Dim isRootNode As Boolean
            ' values(0) must expose the property named by coa. It is read by late binding with cob
            ' as the argument, and the result must convert to Boolean, or CallByName or CBool
            ' throws.
            isRootNode = CBool(CallByName(values(0), StringResources.coa(), CallType.Get, StringResources.cob()))
            ' Non-root rows go to gridTree through aia or aib. Root rows go to sourceTree through
            ' AddFolderRow or AddLeafRow, chosen by isLinkRow.
            If Not isRootNode Then
                If isLinkRow Then
                    Me.solution.aia(Me.gridTree, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, index, level)
                Else
                    Me.solution.aib(Me.gridTree, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, index, level)
                End If
            Else
                If isLinkRow Then
                    ' index is narrowed with CShort, so a value above 32767 throws
                    ' OverflowException. For example, 40000 fails, while 32767 passes.
                    Me.solution.AddFolderRow(Me.sourceTree, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CShort(index))
                Else
                    Me.solution.AddLeafRow(Me.sourceTree, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CShort(index))
                End If
            End If
        End Sub

#Region "Log Writting"

        Public Sub OnBeginPage() Implements NodeWriter.OnBeginPage
        End Sub

        Public Sub OnEnd() Implements NodeWriter.OnEnd
            ' Passes IntPtr.Zero to LockWindowPainting once the whole run ends. OnEndPage does not
            ' make this call.
            AppCore.NativeMethods.LockWindowPainting(IntPtr.Zero)
        End Sub

        Public Sub OnEndPage() Implements NodeWriter.OnEndPage
            ' Because rowCount backs both TotalRowCount and PageRowCount, this reset sets both to
            ' 0 for the next page.
            Me.rowCount = 0
        End Sub

#End Region

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _grid As DataGridView, ByVal _processText As String)
            Me.solution = _solution
            Me.grid = _grid
            Me.mProcessText = _processText
        End Sub

        Public Sub New(ByVal _solution As ActivityLogView, ByVal processTreeGrid As TreeGridControls.ContentTree, ByVal _processText As String, ByVal isTreeView As Boolean)
            Me.solution = _solution
            Me.gridTree = processTreeGrid
            ' Only this constructor touches the control, turning off automatic row sizing on the
            ' supplied ContentTree.
            Me.gridTree.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            Me.mProcessText = _processText
        End Sub

        ''' <summary>
        ''' isTree and istree1 only distinguish this overload from the four-argument one, and their
        ''' values are not used.
        ''' </summary>
        Public Sub New(ByVal _solution As ActivityLogView, ByVal treeGridSolution As TreeGridControls.GridRow, ByVal _processText As String, ByVal isTree As Boolean, ByVal istree1 As Boolean)
            Me.solution = _solution
            Me.sourceTree = treeGridSolution
            Me.mProcessText = _processText
        End Sub

#Region "Private variables"
        'ExportExcel
        Private solution As ActivityLogView
        Private grid As DataGridView = Nothing

        'Export treeview
        Private gridTree As TreeGridControls.ContentTree = Nothing

        'Treegrid variable
        Private sourceTree As TreeGridControls.GridRow = Nothing

        ''' <summary>
        ''' The single counter behind both TotalRowCount and PageRowCount, so setting TotalRowCount
        ''' also changes what PageRowCount returns.
        ''' </summary>
        Private rowCount As Long
#End Region

#Region "Public Event"
        Public ReadOnly Property ProcessText() As String Implements NodeWriter.ProcessText
            Get
                Return mProcessText
            End Get
        End Property

        Public Property TotalRowCount() As Long Implements NodeWriter.TotalRowCount
            Get
                Return Me.rowCount
            End Get
            Set(ByVal value As Long)
                Me.rowCount = value
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long Implements NodeWriter.PageRowCount
            Get
                Return Me.rowCount
            End Get
        End Property

        Dim mProcessText As String
#End Region

    End Class
#End Region

#Region "Listsource SharePoint List Import Class"
    ''' <summary>
    ''' Works in a fixed lifecycle. OnPrepare opens the connection, fills table cny from the cnx
    ''' query and sets an insert command with two nullable VarChar(1024) parameters mapped to
    ''' columns cma and cmc. AddRow adds rows to the filled table through the view's AddDataRow.
    ''' OnEndPage shows status text and calls Update to write the added rows. Dispose releases the
    ''' adapter, connection, table and DataSet.
    ''' </summary>
    Private Class AccessTableWriter : Implements IDisposable

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
        End Sub

#Region "Public Background Commodity"
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False)
            ' Before OnPrepare, tableProcessor is Nothing, so rows passed in are dropped without
            ' error.
            If Not Me.tableProcessor Is Nothing Then
                Me.solution.AddDataRow(Me.tableProcessor, values)
            End If

        End Sub

        Public Sub OnBeginPage()
            ' Turns off the marquee style at the start of a page. OnEndPage turns it back on while
            ' rows are written.
            Me.solution.processStatusUpdater1.SetMarqueeStyle(False)
        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            Me.solution.processStatusUpdater1.ShowStatusText(StringResources.cmm(), 100)
            Me.solution.processStatusUpdater1.SetMarqueeStyle(True)
            ' Update runs InsertCommand for each row added since Fill. Only an insert command is
            ' configured, so this path writes new rows only.
            Me.dataAdapterProcessor.Update(Me.dataSetProcessor, StringResources.cny())
        End Sub

        Public Sub OnPrepare()
            Me.conn = New OleDbConnection(Me.connectionString)
            Me.conn.Open()
            ' The connection stays open after Fill, because Update in OnEndPage and Dispose both
            ' rely on it.
            Me.dataAdapterProcessor = New OleDbDataAdapter(StringResources.cnx(), Me.conn)
            Me.dataSetProcessor = New DataSet()

            Me.dataAdapterProcessor.Fill(dataSetProcessor, StringResources.cny())
            Me.tableProcessor = Me.dataSetProcessor.Tables(0)

            Me.dataAdapterProcessor.InsertCommand = New OleDbCommand(StringResources.cnz(), Me.conn)
            ' The parameter names and source columns must match the DataTable columns filled
            ' above, or Update cannot bind the added rows.
            Me.dataAdapterProcessor.InsertCommand.Parameters.Add(StringResources.clz(), OleDbType.VarChar, 1024, StringResources.cma()).IsNullable = True
            Me.dataAdapterProcessor.InsertCommand.Parameters.Add(StringResources.cnu(), OleDbType.VarChar, 1024, StringResources.cmc()).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText() As String
            Get
                Return StringResources.cnw()
            End Get
        End Property

#End Region

#Region "Private Background Commodity and Property"
        ''' <summary>
        ''' The disposed flag makes a second call a no-op. The connection is closed only when it is
        ''' not already closed, and each field is set to Nothing after release.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                If disposing Then
                    If Not (Me.dataAdapterProcessor Is Nothing) Then
                        Me.dataAdapterProcessor.Dispose()
                        Me.dataAdapterProcessor = Nothing
                    End If
                    If Not (Me.conn Is Nothing) Then
                        If Me.conn.State <> ConnectionState.Closed Then
                            Me.conn.Close()
                        End If
                        Me.conn.Dispose()
                        Me.conn = Nothing
                    End If
                    If Not (Me.tableProcessor Is Nothing) Then
                        Me.tableProcessor.Dispose()
                        Me.tableProcessor = Nothing
                    End If
                    If Not (Me.dataSetProcessor Is Nothing) Then
                        Me.dataSetProcessor.Dispose()
                        Me.dataSetProcessor = Nothing
                    End If
                End If
            End If
            Me.disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' The empty getter returns the default Long value, 0, and the setter discards what it is
        ''' given.
        ''' </summary>
        Public Property TotalRowCount() As Long
            Get
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long
            Get
            End Get
        End Property

        Public Sub OnPrepareTreeView()
        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, ByVal Optional isHeader As Boolean = False, ByVal Optional isLinkRow As Boolean = False, ByVal Optional isError As Boolean = False, ByVal Optional linkColumnIndex As Integer = 2, ByVal Optional isFilePathExceedsMaxLimit As Boolean = False, ByVal Optional index As Integer = 0, ByVal Optional level As String = "")
        End Sub

        Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)
        End Sub

        Public Sub AddSubNode()
        End Sub

        Private solution As ActivityLogView
        Private connectionString As String
        Private disposed As Boolean = False
        Private conn As OleDbConnection
        Private dataAdapterProcessor As OleDbDataAdapter
        Private tableProcessor As DataTable
        Private dataSetProcessor As DataSet
#End Region

    End Class
#End Region

#Region "Setupstatus Table Class"
    ''' <summary>
    ''' Follows the same OnPrepare, AddRow, OnEndPage and Dispose lifecycle as AccessTableWriter,
    ''' but for a configurable table name. The name defaults to cnv and is spliced as-is into the
    ''' select text (between clu and clv) and the insert text (between clx and cly). The insert
    ''' command binds three nullable VarChar(1024) parameters, the third mapped to column cdb.
    ''' </summary>
    Private Class ExportSummaryWriter : Implements IDisposable

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
            Me.TableName = StringResources.cnv()
        End Sub

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String, ByVal _tableName As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
            Me.TableName = _tableName
        End Sub

#Region "Public Background Commodity"
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False)
            ' Rows are dropped silently until OnPrepare has filled the table.
            If Not Me.tableProcessor Is Nothing Then
                Me.solution.AddDataRow(Me.tableProcessor, values)
            End If
        End Sub

        Public Sub OnBeginPage()
            Me.solution.processStatusUpdater1.SetMarqueeStyle(False)
        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            Me.solution.processStatusUpdater1.ShowStatusText(StringResources.cme(), 100)
            Me.solution.processStatusUpdater1.SetMarqueeStyle(True)
            ' Writes only rows added since Fill, using the three-parameter insert command built in
            ' OnPrepare.
            Me.dataAdapter.Update(Me.dtstProcessor, StringResources.clw())
        End Sub

        Public Sub OnPrepare()
            Me.olcon = New OleDbConnection(Me.connectionString)
            Me.olcon.Open()

            Me.dataAdapter = New OleDbDataAdapter(StringResources.clu() & TableName & StringResources.clv(), Me.olcon)
            Me.dtstProcessor = New DataSet()
            ' The DataSet table is named clw whatever TableName holds, so OnEndPage must update
            ' under that same name.
            Me.dataAdapter.Fill(Me.dtstProcessor, StringResources.clw())
            Me.tableProcessor = Me.dtstProcessor.Tables(0)

            Me.dataAdapter.InsertCommand = New OleDbCommand(StringResources.clx() & TableName & StringResources.cly(), Me.olcon)
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.clz(), OleDbType.VarChar, 1024, StringResources.cma()).IsNullable = True
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cnu(), OleDbType.VarChar, 1024, StringResources.cmc()).IsNullable = True
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmd(), OleDbType.VarChar, 1024, StringResources.cdb()).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText() As String
            Get
                Return StringResources.clt()
            End Get
        End Property
#End Region

#Region "Background Commodity and Property"
        ''' <summary>
        ''' Repeated calls do nothing. The disposed flag is set even when disposing is False, in
        ''' which case no resources are released.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                If disposing Then
                    If Not (Me.dataAdapter Is Nothing) Then
                        Me.dataAdapter.Dispose()
                        Me.dataAdapter = Nothing
                    End If
                    If Not (Me.olcon Is Nothing) Then
                        If Me.olcon.State <> ConnectionState.Closed Then
                            Me.olcon.Close()
                        End If
                        Me.olcon.Dispose()
                        Me.olcon = Nothing
                    End If
                    If Not (Me.tableProcessor Is Nothing) Then
                        Me.tableProcessor.Dispose()
                        Me.tableProcessor = Nothing
                    End If
                    If Not (Me.dtstProcessor Is Nothing) Then
                        Me.dtstProcessor.Dispose()
                        Me.dtstProcessor = Nothing
                    End If
                End If
            End If
            Me.disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Property TotalRowCount() As Long
            Get
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long
            Get
            End Get
        End Property

        Public Sub OnPrepareTreeView()
        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, ByVal Optional isHeader As Boolean = False, ByVal Optional isLinkRow As Boolean = False, ByVal Optional isError As Boolean = False, ByVal Optional linkColumnIndex As Integer = 2, ByVal Optional isFilePathExceedsMaxLimit As Boolean = False, ByVal Optional index As Integer = 0, ByVal Optional level As String = "")
        End Sub

        Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)
        End Sub

        Public Sub AddSubNode()
        End Sub

        Private disposed As Boolean = False
        Private solution As ActivityLogView
        Private connectionString As String
        Private TableName As String
        Private olcon As OleDbConnection
        Private dataAdapter As OleDbDataAdapter
        Private dtstProcessor As DataSet
        Private tableProcessor As DataTable
#End Region

    End Class
#End Region

#Region "Export Physical File"
    ''' <summary>
    ''' Splits an export into pages of at most 65535 rows, one table per page. Set TotalRowCount to
    ''' the total first. Each OnBeginPage takes the next page size from the remaining count, creates
    ''' a new table through CreateDatabase, opens a fresh connection, fills it and builds the insert
    ''' command. OnEndPage writes the added rows and closes that connection.
    ''' </summary>
    Private Class PagedAccessWriter : Implements IDisposable

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
        End Sub

#Region "Public Background Commodity"
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False)
            If Not Me.tableProcessor Is Nothing Then
                Me.solution.AddDataRow(Me.tableProcessor, values)
            End If
        End Sub

        Public Sub OnBeginPage()
            ' Example with TotalRowCount = 150000. Page 1 takes 65535 and leaves 84465. Page 2
            ' takes 65535 and leaves 18930. Page 3 takes 18930 and leaves 0.
            If Me.NumberOfRowsPerPage >= 65535 Then
                Me.PageCountRow = 65535
                Me.NumberOfRowsPerPage = Me.NumberOfRowsPerPage - 65535
            Else
                Me.PageCountRow = CInt(Me.NumberOfRowsPerPage)
                Me.NumberOfRowsPerPage = 0
            End If

            Me.solution.processStatusUpdater1.SetMarqueeStyle(True)

            ' CreateDatabase runs on the configured connection string and returns the new name, or
            ' an empty string when TryExecuteCommand reports failure.
            Me.DataBaseName = Me.CreateDatabase(Me.connectionString, Me.FileSequenceNumber)

            ' The increment comes after use, so the first page uses sequence 0, which adds no
            ' suffix, and the second uses 1.
            Me.FileSequenceNumber = Me.FileSequenceNumber + 1

            Me.olcon = New OleDbConnection(Me.connectionString)
            Me.olcon.Open()
            ' The table name returned above is spliced between clu and clv as the source of this
            ' page's rows.
            Me.dataAdapter = New OleDbDataAdapter(StringResources.clu() & DataBaseName & StringResources.clv(), Me.olcon)
            Me.dtstProcessor = New DataSet
            Me.dataAdapter.Fill(Me.dtstProcessor, StringResources.cnp())
            Me.tableProcessor = Me.dtstProcessor.Tables(0)
            ' ExportPhysicalFile chooses the insert text ending (cnq or cnr) and, further down,
            ' whether the extra cmu parameter is added. OleDb binds parameters by position, so the
            ' Add calls must stay in the order the chosen insert text expects.
            If Me.solution.agy.FileOptions.ExportPhysicalFile Then
                Me.dataAdapter.InsertCommand = New OleDbCommand(StringResources.clx() & DataBaseName & StringResources.cnq(), Me.olcon)
            Else
                Me.dataAdapter.InsertCommand = New OleDbCommand(StringResources.clx() & DataBaseName & StringResources.cnr(), Me.olcon)
            End If
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmq(), OleDbType.VarChar, 1024, StringResources.cmr())
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cms(), OleDbType.VarChar, 1024, StringResources.cmt())
            If Me.solution.agy.FileOptions.ExportPhysicalFile Then
                Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmu(), OleDbType.VarChar, 1024, StringResources.Ј())
            End If
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmv(), OleDbType.VarChar, 1024).SourceColumn = StringResources.cmw()
            ' This parameter is typed Double and the final one Date, while the others are
            ' VarChar(1024). The DataTable columns cmy and cnb must hold values those types
            ' accept.
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmx(), OleDbType.Double).SourceColumn = StringResources.cmy()
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmz(), OleDbType.VarChar, 1024).SourceColumn = StringResources.ccy()
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cmd(), OleDbType.VarChar, 1024).SourceColumn = StringResources.cdb()
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cns(), OleDbType.VarChar, 1024).SourceColumn = StringResources.cnt()
            Me.dataAdapter.InsertCommand.Parameters.Add(StringResources.cna(), OleDbType.Date).SourceColumn = StringResources.cnb()

            ' The marquee runs only while the table is created and loaded. It is switched off
            ' before rows start arriving.
            Me.solution.processStatusUpdater1.SetMarqueeStyle(False)
        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            Me.solution.processStatusUpdater1.ShowStatusText(StringResources.cmm(), 100)
            Me.solution.processStatusUpdater1.SetMarqueeStyle(True)
            ' Only the connection is closed here. The adapter and DataSet stay until the next
            ' OnBeginPage replaces them or Dispose releases the last ones.
            Me.dataAdapter.Update(Me.dtstProcessor, StringResources.cnp())
            If Not (Me.olcon Is Nothing) Then
                If Me.olcon.State <> ConnectionState.Closed Then
                    Me.olcon.Close()
                End If
                Me.olcon.Dispose()
                Me.olcon = Nothing
            End If
        End Sub

        Public Sub OnPrepare()

        End Sub

        ''' <summary>
        ''' The empty getter returns Nothing.
        ''' </summary>
        Public ReadOnly Property ProcessText() As String
            Get
            End Get
        End Property
#End Region

#Region "Private Background Commodity and Property"
        ''' <summary>
        ''' Releases both connection fields, then the adapter, table and DataSet. Each is checked
        ''' for Nothing because OnEndPage may already have released olcon.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposed Then
                If disposing Then
                    If Not (Me.dbConnection Is Nothing) Then
                        If Me.dbConnection.State <> ConnectionState.Closed Then
                            Me.dbConnection.Close()
                        End If
                        Me.dbConnection.Dispose()
                        Me.dbConnection = Nothing
                    End If
                    If Not (Me.olcon Is Nothing) Then
                        If Me.olcon.State <> ConnectionState.Closed Then
                            Me.olcon.Close()
                        End If
                        Me.olcon.Dispose()
                        Me.olcon = Nothing
                    End If
                    If Not (Me.dataAdapter Is Nothing) Then
                        Me.dataAdapter.Dispose()
                        Me.dataAdapter = Nothing
                    End If
                    If Not (Me.tableProcessor Is Nothing) Then
                        Me.tableProcessor.Dispose()
                        Me.tableProcessor = Nothing

                    End If
                    If Not (Me.dtstProcessor Is Nothing) Then
                        Me.dtstProcessor.Dispose()
                        Me.dtstProcessor = Nothing
                    End If

                End If
            End If
            Me.disposed = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Me.Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        'This function creates the Database and returns the databasename that is created.
        Private Function CreateDatabase(ByVal path As String, ByVal SeqNumber As Integer) As String
            Dim connectionText As String
            Dim databaseName As String = Nothing
            Try
                ' A SeqNumber of 0 gives the bare cnm name, and 2 gives cnm followed by "2". IIf
                ' returns an Object that the & operator turns into text.
                databaseName = StringResources.cnm() & IIf(SeqNumber = 0, "", SeqNumber)

                ' The same ExportPhysicalFile flag that shapes the insert command here chooses the
                ' ending (cnn or cno) of the table-creation text, so both stay in step.
                If Me.solution.agy.FileOptions.ExportPhysicalFile Then
                    connectionText = StringResources.cmg() & databaseName & StringResources.cnn()
                Else
                    connectionText = StringResources.cmg() & databaseName & StringResources.cno()
                End If
                ' A False result blanks the name, and OnBeginPage then builds its select with an
                ' empty table name. An exception is logged instead, and the name keeps the value
                ' set above.
                If Not Me.solution.TryExecuteCommand(path, connectionText) Then
                    databaseName = ""
                End If

            Catch ex As Exception
                Logging.LogProvider.GetErrorLogWriter().WriteToLog(StringResources.cmj(), StringResources.cmk(), ex.Message)
            End Try
            Return databaseName
        End Function

        ''' <summary>
        ''' The getter returns the rows not yet assigned to a page, which shrinks with each
        ''' OnBeginPage, not the original total.
        ''' </summary>
        Public Property TotalRowCount() As Long
            Set(ByVal value As Long)
                Me.NumberOfRowsPerPage = value
            End Set
            Get
                Return Me.NumberOfRowsPerPage
            End Get
        End Property

        ''' <summary>
        ''' Returns the size of the page most recently started by OnBeginPage.
        ''' </summary>
        Public ReadOnly Property PageRowCount() As Long
            Get
                Return Me.PageCountRow
            End Get
        End Property

        Public Sub OnPrepareTreeView()
        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, ByVal Optional isHeader As Boolean = False, ByVal Optional isLinkRow As Boolean = False, ByVal Optional isError As Boolean = False, ByVal Optional linkColumnIndex As Integer = 2, ByVal Optional isFilePathExceedsMaxLimit As Boolean = False, ByVal Optional index As Integer = 0, ByVal Optional level As String = "")
        End Sub

        Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String)
        End Sub

        Public Sub AddSubNode()
        End Sub

        Private disposed As Boolean = False
        Private FileSequenceNumber As Integer = 0
        Private NumberOfRowsPerPage As Long
        ''' <summary>
        ''' Field initializers run in declaration order, and NumberOfRowsPerPage is still 0 here, so
        ''' PageCountRow starts at 0.
        ''' </summary>
        Private PageCountRow As Integer = CInt(NumberOfRowsPerPage)
        Private solution As ActivityLogView
        Private connectionString As String
        Private DataBaseName As String
        Private dbConnection As OleDbConnection
        'Variable olcon stores the OleDbConnection Object.
        Private olcon As OleDbConnection
        Private dataAdapter As OleDbDataAdapter
        Private tableProcessor As DataTable
        Private dtstProcessor As DataSet
#End Region

    End Class
#End Region

#Region "Listsource/DocumentSource Import Class"
    Partial Private Class SectionExporter : Implements IDisposable

        ''' <summary>
        ''' Stores the view and the connection string. This overload leaves DataBaseName at its cnl
        ''' default, while the three-argument overload replaces it.
        ''' </summary>
        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
        End Sub

        Public Sub New(ByVal _solution As ActivityLogView, ByVal _connectionString As String, ByVal _databaseName As String)
            Me.solution = _solution
            Me.connectionString = _connectionString
            Me.DataBaseName = _databaseName
        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False)
            ' Rows are dropped silently while tableProcessor is Nothing.
            If Not Me.tableProcessor Is Nothing Then
                Me.solution.AddDataRow(Me.tableProcessor, values)
            End If
        End Sub

        Private disposed As Boolean = False
        Private DataBaseName As String = StringResources.cnl()
        Private CurrentSeqNumber As Integer = 0
        Private NumberOfRowsPerPage As Long
        ''' <summary>
        ''' As in PagedAccessWriter, NumberOfRowsPerPage is 0 when this initializer runs, so
        ''' PageCountRow starts at 0.
        ''' </summary>
        Private PageCountRow As Integer = CInt(NumberOfRowsPerPage)
        Private solution As ActivityLogView
        Private connectionString As String
        Private tableProcessor As DataTable

    End Class
#End Region
End Class
End Namespace
