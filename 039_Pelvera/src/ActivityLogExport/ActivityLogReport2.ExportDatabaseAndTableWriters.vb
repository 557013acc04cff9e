' Builds a Jet export database and fills it with report rows, and also handles navigation clicks
' in the report's web browser and grid. BuildExportDatabase deletes and recreates the file,
' creates tables, then hands a chain of writer objects to the report generators in a fixed order.
' MetadataTableWriter, BatchTableWriter and PageCounter buffer rows in a DataTable filled from the
' target table, and push them into the database through an OleDbDataAdapter insert command in
' OnEndPage. AddRow drops rows until the target table is set: OnPrepare sets it for the first two
' writers, and OnBeginPage sets it for each page of PageCounter. GridContext exposes the same
' members but sends rows to an on-screen DataGridView instead.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports ExportWizard
Imports MetadataViewer

Namespace ActivityLogExport

    Partial Public Class ActivityLogReport2
        Inherits AppHost.ExportTaskBase

        ''' <summary>
        ''' Intercepts three pseudo-paths, each with an X variant, and opens a modal
        ''' MetadataBrowserForm instead of navigating. Each branch reloads the task settings from
        ''' the ~temp folder under ActivityLogPath, so the dialog reflects what is on disk at the
        ''' time of the click. Any other path is left alone and navigates normally.
        ''' </summary>
        Private Sub OnWebBrowserNavigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
            Dim ts As Pelvera.XPlica.Exporting.Model.TaskSettings = Nothing
            Try
                ' AbsolutePath is compared exactly and case-sensitively, so only these literal
                ' paths are intercepted.
                If e.Url.AbsolutePath = "repairLookup" OrElse e.Url.AbsolutePath = "repairLookupX" Then
                    ' Navigation is cancelled before any settings are loaded, so a failure while
                    ' loading still leaves the browser on its current page.
                    e.Cancel = True
                    Using lookupselect As New MetadataBrowserForm
                        ts = Pelvera.XPlica.Exporting.Model.TaskSettings.Load(TaskName, TaskType, ActivityLogPath & "\~temp")
                        ts.SetUserView(True)
                        lookupselect.Source = ts.GetInputView()
                        lookupselect.HasTotalRowCount = True
                        lookupselect.IsCompactView = True
                        ' The owner window comes from a late-bound property read on the
                        ' ActivityPage's View. If XPLicaApp is not an ActivityPage, the CType
                        ' throws and the Catch below only logs it.
                        lookupselect.ShowDialog(CType(CallByName(CType(XPLicaApp, GridControls.ActivityPage).View, Strings2.hfb(), CallType.Get), IWin32Window))
                    End Using
                ElseIf e.Url.AbsolutePath = "authenticateMapFile" OrElse e.Url.AbsolutePath = "authenticateMapFileX" Then
                    e.Cancel = True
                    Using metadataselect As New MetadataBrowserForm
                        ts = Pelvera.XPlica.Exporting.Model.TaskSettings.Load(TaskName, TaskType, ActivityLogPath & "\~temp")
                        ts.SetUserView(True)
                        ' The dialog opens only if the metadata file exists. Otherwise the user
                        ' gets a warning with the missing path formatted into it.
                        If File.Exists(ts.Lookup.MetadataFile) Then
                            ' Lookup is pointed at the metadata file and sheet, and Lookup itself
                            ' then becomes the dialog source.
                            ts.Lookup.FileName = ts.Lookup.MetadataFile
                            ts.Lookup.SheetName = ts.Lookup.MetadataSheet
                            metadataselect.Source = ts.Lookup
                            metadataselect.HasTotalRowCount = True
                            ' Unlike the other two branches, this dialog uses the full,
                            ' non-compact view.
                            metadataselect.IsCompactView = False
                            metadataselect.ShowDialog(CType(CallByName(CType(XPLicaApp, GridControls.ActivityPage).View, Strings2.hfb(), CallType.Get), IWin32Window))
                        Else

                            MessageBox.Show(String.Format(Strings2.hfe(), ts.Lookup.MetadataFile), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End Using
                ElseIf e.Url.AbsolutePath = "setupBatch" OrElse e.Url.AbsolutePath = "setupBatchX" Then
                    e.Cancel = True
                    Using batchControl As New MetadataBrowserForm
                        ts = Pelvera.XPlica.Exporting.Model.TaskSettings.Load(TaskName, TaskType, ActivityLogPath & "\~temp")
                        ts.SetUserView(True)
                        If File.Exists(ts.BatchOptions.BatchFileName) Then
                            ' Lookup is pointed at the batch file and sheet before GetInputView
                            ' builds the dialog source.
                            ts.Lookup.FileName = ts.BatchOptions.BatchFileName
                            ts.Lookup.SheetName = ts.BatchOptions.BatchSheetName

                            batchControl.Source = ts.GetInputView()
                            batchControl.HasTotalRowCount = True
                            batchControl.IsCompactView = True
                            batchControl.ShowDialog(CType(CallByName(CType(XPLicaApp, GridControls.ActivityPage).View, Strings2.hfb(), CallType.Get), IWin32Window))
                        Else
                            MessageBox.Show(String.Format(Strings2.hfe(), ts.BatchOptions.BatchFileName), "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    End Using
                End If
            Catch ex As Exception
                ' Exceptions are only written to the log; the user sees no error dialog from this
                ' handler.
                Logging.LogManager.GetLogger().WriteToLog("WebBrowser Navigating", "An error occurred. Details: {0}", ex.Message)
            Finally
                ' The Using blocks have already disposed the forms; this only drops the settings
                ' reference.
                ts = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Recreates the export database file and fills it in a fixed sequence: create a table, run
        ''' the writers that follow it, and repeat. Each writer gets the same connection string and
        ''' opens its own connection while conn stays open for the CREATE TABLE statements. Errors
        ''' are logged and shown but not rethrown, so the caller cannot tell whether the build
        ''' succeeded.
        ''' </summary>
        Private Sub BuildExportDatabase(ByVal filename As String)
            Dim cmd As OleDbCommand = Nothing
            Dim conn As OleDbConnection = Nothing
            Try

                ProgressReporter.Refresh("CreateDB", 0)
                ' The old file is deleted so the CREATE TABLE statements below never meet existing
                ' tables. A locked file makes Delete throw, which the Catch reports.
                If File.Exists(filename) Then
                    File.Delete(filename)
                End If

                Dim strConn As New StringBuilder("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=")

                strConn.Append(filename)
                strConn.Append(";")

                conn = New OleDbConnection(strConn.ToString())
                conn.Open()

                cmd = New OleDbCommand()
                cmd.Connection = conn
                ' This is a substring test on TaskType. When it matches, no tables are created and
                ' no writers run.
                If Not TaskType.Contains(Strings2.dql()) Then

                    ' A writer fills its DataSet with a SELECT when it is prepared, so any table
                    ' it reads must already exist at that point. That is why each CREATE TABLE
                    ' comes before the writers run after it.
                    cmd.CommandText = "Create Table Documents (Id int identity, DocumentName string, DocumentValue memo, DocID memo, DocProperties memo)"
                    cmd.ExecuteNonQuery()

                    ' Try/Finally releases the writer's connection even when generation throws.
                    ' The exception then reaches the outer Catch, and every later step is skipped.
                    Dim mw As New MetadataTableWriter(Me, strConn.ToString())
                    Try
                        GenerateExportReport(mw)
                    Finally
                        mw.Dispose()
                    End Try

                    ' RowGroupInfo is created after the metadata pass and before the batch, page
                    ' and counter passes.
                    cmd.CommandText = "create table RowGroupInfo (ID int identity, TableName string,SheetName string,DocID memo,RowID memo,GroupInfo memo)"
                    cmd.ExecuteNonQuery()

                    ' This constructor targets the default sheet name; the overload used later for
                    ' the library comparison names its own table.
                    Dim bw As New BatchTableWriter(Me, strConn.ToString())
                    Try
                        ExportActivityLog(bw)
                    Finally
                        bw.Dispose()
                    End Try

                    Dim pw As New PageWriter(Me, strConn.ToString())
                    Try
                        LoadFilteredRows(pw, True, True)
                    Finally
                        pw.Dispose()
                    End Try

                    ' This PageWriter and the next one take an extra name argument, unlike the
                    ' filtered-rows writer above.
                    Dim uw As New PageWriter(Me, strConn.ToString(), Strings2.her())
                    Try
                        LoadUnfilteredRows(uw)
                    Finally
                        uw.Dispose()
                    End Try

                    Dim aw As New PageWriter(Me, strConn.ToString(), Strings2.hes())
                    Try
                        LoadActivityReport(aw)
                    Finally
                        aw.Dispose()
                    End Try

                    ' PageCounter opens one connection per page, as its OnBeginPage and OnEndPage
                    ' show.
                    Dim pc As New PageCounter(Me, strConn.ToString())
                    Try
                        GenerateReport(pc, True, True, True, True)
                    Finally
                        pc.Dispose()
                    End Try

                    ' RelationShip is created only after all page passes have finished, just
                    ' before the library comparison writes its rows.
                    cmd.CommandText = "create table RelationShip(ID int identity, DocumentName string, TableName string)"
                    cmd.ExecuteNonQuery()

                    Dim lw As New BatchTableWriter(Me, strConn.ToString(), Strings2.heu())
                    Try
                        ExportLibraryComparison(lw)
                    Finally
                        lw.Dispose()
                    End Try

                End If
                ' This is reached only when no step threw, so a failed build leaves the progress
                ' at whatever step last reported.
                ProgressReporter.Refresh("CreateDB", 100)

            Catch ex As Exception
                ' The error is logged and shown over the main form, and the method then returns
                ' normally.
                Logging.LogManager.GetLogger().WriteToLog(Strings2.hcm(), "An error occurred while creating DB. Details: {0}, {1}", "Method- CreateDB()", ex.Message)
                MessageBox.Show(CType(ProgressReporter.MainForm(), IWin32Window), ex.Message, "XPlica", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' The command is released before the connection it uses, and Close runs only on a
                ' connection that is still open.
                If Not cmd Is Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If Not conn Is Nothing Then
                    If conn.State <> ConnectionState.Closed Then
                        conn.Close()
                    End If
                    conn.Dispose()
                    conn = Nothing
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Opens a fresh connection from the given connection string, runs one non-query statement
        ''' and returns True. On any failure it logs the SQL with the error, shows a message box and
        ''' returns False. The connection is always closed and disposed before returning.
        ''' </summary>
        Private Function TryExecuteCommand(ByVal conn As String, ByVal sql As String) As Boolean
            Dim cmd As OleDbCommand = Nothing
            Dim connection As OleDbConnection = Nothing
            ' Both the success path and the Catch path overwrite this value, so the initial True
            ' never decides the result.
            Dim returnValue As Boolean = True
            Try

                ProgressReporter.Refresh("ExecuteSql", 0)
                connection = New OleDbConnection(conn)
                connection.Open()
                cmd = New OleDbCommand()
                cmd.Connection = connection

                If TaskType = Strings2.dql() Then
                    cmd.CommandText = sql
                    cmd.ExecuteNonQuery()
                Else
                    cmd.CommandText = sql
                    cmd.ExecuteNonQuery()
                End If
                returnValue = True
            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog(Strings2.hcm(), "An error occurred while executing sql statements. Details: {0}, {1}", sql, ex.Message)
                MessageBox.Show(CType(ProgressReporter.MainForm(), IWin32Window), ex.Message, Strings2.hel(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                returnValue = False
            Finally
                If Not cmd Is Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If
                If Not connection Is Nothing Then
                    If connection.State <> ConnectionState.Closed Then
                        connection.Close()
                    End If
                    connection.Dispose()
                    connection = Nothing
                End If
            End Try
            Return returnValue
        End Function

        ''' <summary>
        ''' ItemArray fills columns by position. More values than columns throws, and fewer leaves
        ''' the remaining columns at their default values. The added row is in the Added state,
        ''' which is what makes a later adapter Update send it through the InsertCommand.
        ''' </summary>
        Private Sub AddDataRow(ByVal dt As DataTable, ByVal values() As Object)
            Dim dr As DataRow = dt.NewRow()
            dr.ItemArray = values
            dt.Rows.Add(dr)
        End Sub

        ''' <summary>
        ''' A row sink that draws rows into a DataGridView instead of a database. It offers the same
        ''' AddRow, page and count members as the table writers.
        ''' </summary>
        Private Class GridContext

            Private owner As ActivityLogReport2
            Private grid As DataGridView = Nothing

            Sub New(ByVal m As ActivityLogReport2, ByVal dgv As DataGridView, ByVal pt As String)
                owner = m
                grid = dgv
                mProcessText = pt
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
                If isLinkRow Then
                    ' Link rows are drawn by AddUnderlinedCellRow, and isHeader and isError are
                    ' ignored on that path.
                    owner.AddUnderlinedCellRow(grid, values, True, 2)
                Else
                    ' All other rows are styled by header and error flags, with both alignments
                    ' fixed at TopLeft.
                    owner.AddStyledRow(grid, values, isHeader, isError, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
                End If
            End Sub

            Public Sub OnBeginPage()

            End Sub

            Public Sub OnEnd()
                AppHost.GridHelper.SetCurrentProcessExplicitAppUserModelID(IntPtr.Zero)
            End Sub

            Public Sub OnEndPage()
                ' Resetting the shared counter sets both TotalRowCount and PageRowCount to 0 after
                ' every page.
                rowCount = 0
            End Sub

            Private mProcessText As String

            Public ReadOnly Property ProcessText() As String
                Get
                    Return mProcessText
                End Get
            End Property

            ''' <summary>
            ''' TotalRowCount and PageRowCount read the same field, so setting the total also
            ''' changes what PageRowCount reports.
            ''' </summary>
            Public Property TotalRowCount() As Long
                Get
                    Return rowCount
                End Get
                Set(ByVal Value As Long)
                    rowCount = Value
                End Set
            End Property

            Private rowCount As Long

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return rowCount
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Database row sink. OnPrepare opens a connection, fills a DataSet from a SELECT and
        ''' builds a two-parameter insert command. AddRow buffers rows in the filled table, and
        ''' OnEndPage sends them to the database with Update. Its row counts always report 0.
        ''' </summary>
        Private Class MetadataTableWriter
            Implements IDisposable
            Private owner As ActivityLogReport2
            Sub New(com As ActivityLogReport2, cn As String)
                owner = com
                connectionString = cn
            End Sub

            Public Sub AddRow(values As Object(), Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False)
                ' Rows added before OnPrepare has set targetTable are silently discarded.
                If Not targetTable Is Nothing Then
                    owner.AddDataRow(targetTable, values)
                End If
            End Sub

            Public Sub OnBeginPage()
                ' UI updates are suspended for the page and turned back on in OnEndPage.
                owner.ProgressReporter.CanUpdateUI(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            Public Sub OnEndPage()
                owner.ProgressReporter.Refresh("CommitProcessor", 100)
                owner.ProgressReporter.CanUpdateUI(True)
                ' OnPrepare must have run first, because dataAdapter is set there. Update uses the
                ' same DataSet table name as Fill and inserts every row added since then.
                dataAdapter.Update(targetDataSet, Strings2.hec())
            End Sub

            Public Sub OnPrepare()
                connection = New OleDbConnection(connectionString)
                connection.Open()
                dataAdapter = New OleDbDataAdapter(Strings2.heb(), connection)
                targetDataSet = New DataSet
                dataAdapter.Fill(targetDataSet, Strings2.hec())
                targetTable = targetDataSet.Tables(0)

                ' OleDb parameters are bound by position, not by name, so the order of the Add
                ' calls must match the order of the placeholders in the insert text.
                dataAdapter.InsertCommand = New OleDbCommand(Strings2.jpv(), connection)

                With dataAdapter.InsertCommand
                    ' SourceColumn ties each parameter to a DataTable column by name. The column
                    ' must exist in the filled table, or Update fails.
                    .Parameters.Add("@DocPath", OleDbType.VarChar, 1024, "DocPath").IsNullable = True
                    .Parameters.Add(Strings2.hed(), OleDbType.VarChar, 1024, Strings2.hee()).IsNullable = True
                End With
            End Sub

            Public ReadOnly Property ProcessText As String
                Get
                    Return Strings2.hea()
                End Get
            End Property

            ''' <summary>
            ''' The adapter is released before its connection, then the buffered table and DataSet.
            ''' isDisposed makes any later call do nothing.
            ''' </summary>
            Protected Overridable Sub Dispose(disposing As Boolean)
                If Not isDisposed Then
                    If disposing Then
                        ' Get rid of managed resources
                        If Not dataAdapter Is Nothing Then
                            dataAdapter.Dispose()
                            dataAdapter = Nothing
                        End If
                        If Not connection Is Nothing Then
                            If connection.State <> ConnectionState.Closed Then
                                connection.Close()
                            End If
                            connection.Dispose()
                            connection = Nothing
                        End If

                        If Not targetTable Is Nothing Then
                            targetTable.Dispose()
                            targetTable = Nothing
                        End If

                        If Not targetDataSet Is Nothing Then
                            targetDataSet.Dispose()
                            targetDataSet = Nothing
                        End If

                    End If
                End If
                ' The flag is set on both paths, so even a call with disposing False blocks any
                ' later cleanup.
                isDisposed = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                ' This object will be cleaned up by the Dispose method.
                ' Therefore, you should call GC.SupressFinalize to
                ' take this object off the finalization queue 
                ' and prevent finalization code for this object
                ' from executing a second time.
                GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' The count is fixed at 0, and the setter discards any value it is given.
            ''' </summary>
            Public Property TotalRowCount() As Long
                Get
                    Return 0
                End Get
                Set(ByVal value As Long)
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return 0
                End Get
            End Property

            ''' <summary>
            ''' Dim at class level declares private fields; the connection and adapter live from
            ''' OnPrepare until Dispose.
            ''' </summary>
            Dim dataAdapter As OleDbDataAdapter
            Dim connection As OleDbConnection
            Private targetTable As DataTable
            Private targetDataSet As DataSet
            Private connectionString As String
            Private isDisposed As Boolean = False
        End Class

        ''' <summary>
        ''' Database row sink for a table named at construction. OnPrepare fills from a SELECT built
        ''' around sheetName and binds a four-parameter insert command. Rows are buffered by AddRow
        ''' and written by Update in OnEndPage.
        ''' </summary>
        Private Class BatchTableWriter
            Implements IDisposable

            Sub New(ByVal report As ActivityLogReport2, ByVal connString As String)
                Me.owner = report
                Me.connectionString = connString
                ' Without a table name, the writer uses a default name from Strings2.
                sheetName = Strings2.hdz()
            End Sub

            Sub New(ByVal report As ActivityLogReport2, ByVal connString As String, ByVal tableName As String)
                Me.owner = report
                Me.connectionString = connString
                sheetName = tableName
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False,
                        Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
                If targetTable IsNot Nothing Then
                    owner.AddDataRow(targetTable, values)
                End If
            End Sub

            Public Sub OnBeginPage()
                owner.ProgressReporter.CanUpdateUI(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            Public Sub OnEndPage()
                owner.ProgressReporter.Refresh(Strings2.hdy(), 100)
                owner.ProgressReporter.CanUpdateUI(True)


                ' DocProperties is only the in-memory DataSet table name used by both Fill and
                ' Update. The database table is the one named by sheetName.
                dataAdapter.Update(targetDataSet, "DocProperties")
            End Sub

            Public Sub OnPrepare()
                connection = New OleDbConnection(connectionString)
                connection.Open()
                ' sheetName is concatenated into the SQL text between two fixed fragments, so it
                ' must be a valid table identifier as given.
                dataAdapter = New OleDbDataAdapter(Strings2.hcr() & sheetName & Strings2.hcs(), connection)
                targetDataSet = New DataSet
                dataAdapter.Fill(targetDataSet, "DocProperties")
                targetTable = targetDataSet.Tables(0)

                ' The insert text uses the same sheetName, and its four parameters are bound by
                ' position in this Add order.
                dataAdapter.InsertCommand = New OleDbCommand(Strings2.hct() & sheetName & Strings2.hdv(), connection)
                With dataAdapter.InsertCommand
                    .Parameters.Add("@DocPath", OleDbType.VarChar, 1024, "DocPath").IsNullable = True
                    .Parameters.Add(Strings2.hcv(), OleDbType.VarChar, 1024, Strings2.К()).IsNullable = True
                    .Parameters.Add(Strings2.hcz(), OleDbType.VarChar, 1024, Strings2.ё()).IsNullable = True
                    .Parameters.Add(Strings2.hdi(), OleDbType.VarChar, 1024, Strings2.fkx()).IsNullable = True
                End With
            End Sub

            Public ReadOnly Property ProcessText() As String
                Get
                    Return Strings2.hdt()
                End Get
            End Property

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not isDisposed Then
                    If disposing Then
                        ' Get rid of managed resources
                        If Not dataAdapter Is Nothing Then
                            dataAdapter.Dispose()
                            dataAdapter = Nothing
                        End If
                        If Not connection Is Nothing Then
                            If connection.State <> ConnectionState.Closed Then
                                connection.Close()
                            End If
                            connection.Dispose()
                            connection = Nothing
                        End If
                        If Not targetTable Is Nothing Then
                            targetTable.Dispose()
                            targetTable = Nothing
                        End If
                        If Not targetDataSet Is Nothing Then
                            targetDataSet.Dispose()
                            targetDataSet = Nothing
                        End If

                    End If
                End If
                isDisposed = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

            Private dataAdapter As OleDbDataAdapter
            Private connection As OleDbConnection
            Private targetTable As DataTable
            Private targetDataSet As DataSet

            ''' <summary>
            ''' A Get with no Return yields the type's default, so both counts read 0, and the
            ''' setter discards values.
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
            Private owner As ActivityLogReport2
            Private connectionString As String
            Private sheetName As String
            Private isDisposed As Boolean = False
        End Class

        Partial Private Class PageCounter
            Implements IDisposable

            ''' <summary>
            ''' Writes rows in pages of at most 65535. Each page gets its own target table, named by
            ''' ResolveRowValue for the connection string and page index, and its own connection.
            ''' OnBeginPage fills the table and binds a twelve-parameter insert command, and
            ''' OnEndPage runs Update and closes that page's connection.
            ''' </summary>
            Sub New(ByVal report As ActivityLogReport2, ByVal connString As String)
                Me.owner = report
                Me.connectionString = connString
            End Sub

            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False,
                        Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
                If targetTable IsNot Nothing Then
                    owner.AddDataRow(targetTable, values)
                End If
            End Sub

            Public Sub OnBeginPage()
                ' Worked example: with 150000 rows remaining, successive pages get 65535, 65535
                ' and then 18930 rows, after which remainingRows is 0.
                If remainingRows >= 65535 Then
                    rowsInPage = 65535
                    remainingRows -= 65535
                Else
                    ' The value is below 65535 here, so the CInt cannot overflow.
                    rowsInPage = CInt(remainingRows)
                    remainingRows = 0
                End If
                owner.ProgressReporter.CanUpdateUI(True)

                ' The index is used before it is incremented, so the first page resolves with
                ' index 0.
                pageSheetName = ResolveRowValue(connectionString, pageIndex)
                pageIndex += 1
                ' With an empty name, the page is skipped: targetTable is Nothing, so AddRow drops
                ' its rows, and dataAdapter is Nothing, so OnEndPage skips Update.
                If pageSheetName = "" Then
                    targetTable = Nothing
                    dataAdapter = Nothing
                    ' UI updates are switched off on this path too, so both exits of OnBeginPage
                    ' leave the same state.
                    owner.ProgressReporter.CanUpdateUI(False)
                    Return
                End If
                connection = New OleDbConnection(connectionString)
                connection.Open()
                dataAdapter = New OleDbDataAdapter(Strings2.hcr() & pageSheetName & Strings2.hcs(), connection)
                targetDataSet = New DataSet
                ' Metadata is the in-memory table name that OnEndPage's Update must repeat.
                dataAdapter.Fill(targetDataSet, "Metadata")
                targetTable = targetDataSet.Tables(0)

                ' Twelve positional parameters follow. Most are VarChar 1024, one is Double and
                ' one is Date, and none are marked nullable, unlike the other writers.
                dataAdapter.InsertCommand = New OleDbCommand(Strings2.hct() & pageSheetName & Strings2.hdq(), connection)
                With dataAdapter.InsertCommand
                    .Parameters.Add(Strings2.hcv(), OleDbType.VarChar, 1024, Strings2.К())
                    .Parameters.Add(Strings2.hcw(), OleDbType.VarChar, 1024, Strings2.hcx())
                    .Parameters.Add(Strings2.hdr(), OleDbType.VarChar, 1024, Strings2.hcy())
                    .Parameters.Add(Strings2.hcz(), OleDbType.VarChar, 1024, Strings2.ё())
                    .Parameters.Add(Strings2.hda(), OleDbType.VarChar, 1024, Strings2.hdb())
                    .Parameters.Add(Strings2.hdc(), OleDbType.VarChar, 1024, Strings2.hdd())
                    ' Setting SourceColumn after Add has the same effect as passing it to Add.
                    .Parameters.Add(Strings2.hde(), OleDbType.VarChar, 1024).SourceColumn = Strings2.hdf()
                    .Parameters.Add(Strings2.hdg(), OleDbType.VarChar, 1024).SourceColumn = Strings2.hdh()
                    .Parameters.Add(Strings2.hds(), OleDbType.Double).SourceColumn = Strings2.fme()
                    .Parameters.Add(Strings2.hdi(), OleDbType.VarChar, 1024).SourceColumn = Strings2.fkx()
                    .Parameters.Add(Strings2.hdj(), OleDbType.VarChar, 1024).SourceColumn = Strings2.fkt()
                    .Parameters.Add(Strings2.hdk(), OleDbType.Date).SourceColumn = Strings2.hdl()
                End With
                owner.ProgressReporter.CanUpdateUI(False)
            End Sub

            Public Sub OnEnd()

            End Sub

            Public Sub OnEndPage()
                owner.ProgressReporter.Refresh("CommitProcessor", 100)
                owner.ProgressReporter.CanUpdateUI(True)

                ' Update sends the rows added since Fill through InsertCommand, and only then is
                ' the page connection closed. No adapter is set when the page's sheet could not
                ' be created.
                If dataAdapter IsNot Nothing Then
                    dataAdapter.Update(targetDataSet, "Metadata")
                End If
                If connection IsNot Nothing Then
                    If connection.State <> ConnectionState.Closed Then
                        connection.Close()
                    End If
                    connection.Dispose()
                    connection = Nothing
                End If

            End Sub

            ''' <summary>
            ''' This writer does all of its setup per page, so there is nothing to prepare.
            ''' </summary>
            Public Sub OnPrepare()
            End Sub


            Public ReadOnly Property ProcessText() As String
                Get
                End Get
            End Property

            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not isDisposed Then
                    If disposing Then
                        ' OnEndPage normally closes the per-page connection; one still open after a
                        ' failed page is closed here with spareConnection.
                        If Not spareConnection Is Nothing Then
                            If spareConnection.State <> ConnectionState.Closed Then
                                spareConnection.Close()
                            End If
                            spareConnection.Dispose()
                            spareConnection = Nothing
                        End If
                        If Not connection Is Nothing Then
                            If connection.State <> ConnectionState.Closed Then
                                connection.Close()
                            End If
                            connection.Dispose()
                            connection = Nothing
                        End If
                        If Not dataAdapter Is Nothing Then
                            dataAdapter.Dispose()
                            dataAdapter = Nothing
                        End If
                        If Not targetTable Is Nothing Then
                            targetTable.Dispose()
                            targetTable = Nothing
                        End If
                        If Not targetDataSet Is Nothing Then
                            targetDataSet.Dispose()
                            targetDataSet = Nothing
                        End If
                    End If
                End If
                isDisposed = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

            Private owner As ActivityLogReport2
            Private connectionString As String
            Private isDisposed As Boolean = False
            ''' <summary>
            ''' pageIndex selects the table name for each page and grows by one on every
            ''' OnBeginPage, including skipped pages.
            ''' </summary>
            Private pageIndex As Integer = 0
            Private remainingRows As Long
            ''' <summary>
            ''' Field initializers run in declaration order, and remainingRows is still 0 here, so
            ''' rowsInPage also starts at 0.
            ''' </summary>
            Private rowsInPage As Integer = CInt(remainingRows)
            Private spareConnection As OleDbConnection
            Private connection As OleDbConnection
            Private dataAdapter As OleDbDataAdapter
            Private targetDataSet As DataSet
            Private targetTable As DataTable
            Private pageSheetName As String
        End Class

#Region " Datagrid MouseClick Events "

        ''' <summary>
        ''' These three handlers act only when the last mouse button pressed on the grid was the
        ''' left one. The flag keeps its value until the next MouseDown.
        ''' </summary>
        Private Sub OnGridEntered(ByVal sender As Object, ByVal e As EventArgs)
            If isLeftButtonDown Then
                OpenSelectedRowFile(DirectCast(sender, DataGridView))
            End If
        End Sub

        Private Sub OnGridCurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If isLeftButtonDown Then
                OpenCurrentCellPath(DirectCast(sender, DataGridView))
            End If
        End Sub

        Private Sub OnGridCellDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
            If isLeftButtonDown Then
                OpenCurrentCellLink(DirectCast(sender, DataGridView))
            End If
        End Sub

        Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            ' Only a plain Enter opens the file; Enter with Alt, Control or Shift is left to the
            ' grid.
            If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
                OpenSelectedRowFile(DirectCast(sender, DataGridView))
                ' Marking the key handled stops the grid from also moving to the next row on
                ' Enter.
                e.Handled = True
            End If
        End Sub

        Private Sub OnGridMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            ' Any other button clears the flag, so a right click disables the left-click
            ' navigation until the next left press.
            isLeftButtonDown = (e.Button = MouseButtons.Left)
        End Sub
#End Region

#Region " Hyperlink Navigation "


        ''' <summary>
        ''' The row's Tag holds the index of the cell that contains the file path. Rows with no Tag
        ''' are ignored, and a Tag that is not a valid index throws into the Catch, where the error
        ''' is logged.
        ''' </summary>
        Private Sub OpenSelectedRowFile(ByVal DG As DataGridView)

            Dim r As DataGridViewRow = Nothing
            Try
                r = DG.CurrentRow
                If r IsNot Nothing AndAlso r.Tag IsNot Nothing Then
                    Dim j As String = CStr(r.Cells(CInt(r.Tag)).Value)

                    If File.Exists(j) Then
                        ' Process.Start with a file path opens the file in the application
                        ' associated with its type.
                        Process.Start(j)
                    Else
                        ' A missing file is reported in an information box that shows the path.
                        MessageBox.Show(Strings2.heg() & j & Strings2.dzl(), Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog("Navigate", "An error occurred while navigating to DocumentPath Column. Details: {0}", ex.Message)
            End Try
        End Sub

        Private Sub OpenCurrentCellPath(ByVal DG As DataGridView)
            Try
                ' CStr throws on a DBNull cell value, and that exception is caught and logged
                ' below.
                Dim path As String = CStr(DG.CurrentCell.Value)

                ' Column 2 is treated as a folder, and columns 3 and 4 as a file or web address.
                ' Clicks in any other column do nothing.
                If DG.CurrentCell.ColumnIndex = 2 Then
                    If Directory.Exists(path) Then
                        Process.Start(path)
                    Else
                        MessageBox.Show(Strings2.hef() & path & Strings2.dzl(), Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf (DG.CurrentCell.ColumnIndex = 3 Or DG.CurrentCell.ColumnIndex = 4) Then
                    If File.Exists(path) Then
                        Process.Start(path)
                    ElseIf (path.StartsWith("http")) Then
                        MessageBox.Show(path, Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Strings2.heg() & path & Strings2.dzl(), Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog("Navigate", "An error occurred while navigating to DocumentPath Column. Details: {0}", ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Handles double-clicks with the same column rules as OpenCurrentCellPath: column 2 opens
        ''' a folder, and columns 3 and 4 open a file or show a web address.
        ''' </summary>
        Private Sub OpenCurrentCellLink(ByVal DG As DataGridView)
            Try
                Dim path As String = CStr(DG.CurrentCell.Value)

                If DG.CurrentCell.ColumnIndex = 2 Then
                    If Directory.Exists(path) Then
                        Process.Start(path)
                    Else
                        MessageBox.Show(Strings2.hef() & path & Strings2.dzl(), Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                ElseIf (DG.CurrentCell.ColumnIndex = 3 Or DG.CurrentCell.ColumnIndex = 4) Then
                    ' A null cell value skips the existence check and then throws in StartsWith;
                    ' the Catch logs it.
                    If File.Exists(path) Then
                        Process.Start(path)
                    ElseIf (path.StartsWith("http")) Then
                        MessageBox.Show(path, Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(Strings2.heg() & path & Strings2.dzl(), Strings2.fqf(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            Catch ex As Exception
                Logging.LogManager.GetLogger().WriteToLog("Navigate", "An error occurred while navigating to DocumentPath Column. Details: {0}", ex.Message)
            End Try
        End Sub

#End Region

    End Class

End Namespace
