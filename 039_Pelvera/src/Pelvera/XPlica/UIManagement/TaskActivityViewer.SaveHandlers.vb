' Writes task results, statistics, details and errors into sheets of an Excel workbook over OLE
' DB, one nested handler class per kind of output, each implementing IActivityHandler and
' IDisposable. A handler opens an OleDbConnection, fills a fresh DataSet from a SELECT on its
' sheet so the DataTable gets the sheet's columns, and attaches an InsertCommand whose parameters
' read those columns. AddRow passes values to the viewer's AddRow along with that table, and
' OnEndPage calls the adapter's Update to write them. Calls must come in the order OnPrepare or
' OnBeginPage, then AddRow, then OnEndPage. The detail and error handlers split TotalRowCount into
' pages of at most 65535 rows, each on its own new sheet.
Imports System.Data.OleDb
Imports System.Text
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement
Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

    Partial Private Class TaskStatisticsSaveHandler
        Implements IActivityHandler, IDisposable

        ''' <summary>
        ''' Opens the workbook connection and keeps it open until Dispose. It then loads the
        ''' statistics sheet through the query held in resources and prepares the insert command, so
        ''' the adapter and table must exist before any row is written.
        ''' </summary>
        Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
            xlsConnection = New OleDbConnection(xlsConnectionString)
            xlsConnection.Open()
            ' The query text comes from resources. Fill uses the sheet's schema to create the
            ' DataTable columns, even when the sheet holds no rows, which later rows and the
            ' parameters' source columns rely on.
            taskStatisticsAdapter = New OleDbDataAdapter(My.Resources.TaskStatisticsResultsQuery, xlsConnection)
            taskStatisticsSet = New DataSet()
            taskStatisticsAdapter.Fill(taskStatisticsSet, My.Resources.TaskStatisticsResults)
            ' The DataSet was created empty just above, so the table that Fill added is the only
            ' one and sits at index 0.
            taskStatisticsTable = taskStatisticsSet.Tables(0)

            ' OLE DB binds parameters by position rather than by name, so the order of the Add
            ' calls below must match the order of the placeholders in the insert text.
            taskStatisticsAdapter.InsertCommand = New OleDbCommand(My.Resources.TaskStatisticsResultsInsert, xlsConnection)
            ' The fourth argument is the source column, so on Update each parameter takes its
            ' value from the column of the same name in the row being inserted.
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsTaskName, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsTaskName).IsNullable = True
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsTotalCount, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsTotalCount).IsNullable = True
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsAverageTime, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsAverageTime).IsNullable = True
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsAbsoluteMax, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsAbsoluteMax).IsNullable = True
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsAbsoluteMin, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsAbsoluteMin).IsNullable = True
            taskStatisticsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatisticsSuccessPercentage, OleDbType.VarChar, 1024, My.Resources.TaskStatisticsSuccessPercentage).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
            Get
                Return My.Resources.ProcessTextForStats
            End Get
        End Property

#Region "IDisposable Support"

        ''' <summary>
        ''' The disposedValue guard makes a second call do nothing. The flag is set even when
        ''' disposing is False, so a later call with True would then skip releasing the adapter,
        ''' connection, table and set.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not taskStatisticsAdapter Is Nothing Then
                        taskStatisticsAdapter.Dispose()
                        taskStatisticsAdapter = Nothing
                    End If
                    If Not xlsConnection Is Nothing Then
                        ' The connection is closed only when it is not already closed, and is then
                        ' disposed and cleared so it is never reused.
                        If xlsConnection.State <> ConnectionState.Closed Then
                            xlsConnection.Close()
                        End If
                        xlsConnection.Dispose()
                        xlsConnection = Nothing
                    End If
                    If Not taskStatisticsTable Is Nothing Then
                        taskStatisticsTable.Dispose()
                        taskStatisticsTable = Nothing
                    End If
                    If Not taskStatisticsSet Is Nothing Then
                        taskStatisticsSet.Dispose()
                        taskStatisticsSet = Nothing
                    End If
                End If

            End If
            Me.disposedValue = True
        End Sub

        ''' <summary>
        ''' Releases the held objects through Dispose(True) and then tells the GC not to run a
        ''' finalizer for this instance.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
            Get

            End Get
            Set(value As Long)

            End Set
        End Property

        ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
            Get

            End Get
        End Property
    End Class

    ''' <summary>
    ''' Writes task results to a single sheet. The connection is opened in OnPrepare and held until
    ''' Dispose, rows collect in taskResultTable, and OnEndPage writes them to the sheet.
    ''' </summary>
    Private Class TaskResultsSaveHandler
        Implements IActivityHandler, IDisposable

        ''' <summary>
        ''' Records that Dispose has already run, so repeated calls release nothing twice.
        ''' </summary>
        Dim disposedValue As Boolean = False
        Private _viewer As TaskActivityViewer
        Private xlsConnectionString As String
        ''' <summary>
        ''' Holds the sheet name that is put into both the SELECT and the INSERT text. It defaults
        ''' to the TaskResult resource unless the three-argument constructor supplies another name.
        ''' </summary>
        Dim _sheetBaseName As String
        Private xlsConnection As OleDbConnection
        Private taskResultAdapter As OleDbDataAdapter
        Private taskResultSet As DataSet
        Private taskResultTable As DataTable

        ''' <summary>
        ''' Only the values array is used, and the header, link, error and message arguments are
        ''' ignored. Until OnPrepare has created the table, incoming rows are dropped without error.
        ''' </summary>
        Public Sub AddRow(values() As Object, Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False, Optional message As String = "") Implements IActivityHandler.AddRow
            If Not (taskResultTable Is Nothing) Then
                _viewer.AddRow(taskResultTable, values)
            End If
        End Sub

        ''' <summary>
        ''' Turns off the marquee style on the viewer's status updater before rows start arriving.
        ''' </summary>
        Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
            _viewer.processStatusUpdater.MarqueeStyle = False
        End Sub

        Public Sub OnEnd() Implements IActivityHandler.OnEnd

        End Sub

        ''' <summary>
        ''' Reports 100 with the status message and switches back to the marquee style before
        ''' calling Update, so the bar keeps animating, with no percentage, while rows are written.
        ''' OnPrepare must have run first, because taskResultAdapter is used without a Nothing
        ''' check.
        ''' </summary>
        Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
            _viewer.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ProcessStatusMessageForStatusUpdate, 100)
            _viewer.processStatusUpdater.MarqueeStyle = True
            ' Update runs the InsertCommand for each row in the Added state. The table name passed
            ' here must match the one given to Fill, or the adapter will not find the filled
            ' table.
            taskResultAdapter.Update(taskResultSet, My.Resources.TaskResult)
        End Sub

        ''' <summary>
        ''' Same sequence as the statistics handler, except that the SELECT and INSERT text are
        ''' built around _sheetBaseName, so one class can serve differently named sheets.
        ''' </summary>
        Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
            xlsConnection = New OleDbConnection(xlsConnectionString)
            xlsConnection.Open()
            ' The SELECT is the SelectStatement resource, then the sheet name, then the FromClause
            ' resource, joined with no separators added here.
            taskResultAdapter = New OleDbDataAdapter([String].Concat(My.Resources.SelectStatement, _sheetBaseName, My.Resources.FromClause), xlsConnection)
            taskResultSet = New DataSet()
            taskResultAdapter.Fill(taskResultSet, My.Resources.TaskResult)
            taskResultTable = taskResultSet.Tables(0)

            ' Four parameters follow, and their order must match the placeholders in
            ' TaskResultInsertValues because binding is by position.
            taskResultAdapter.InsertCommand = New OleDbCommand([String].Concat(My.Resources.InsertStatement, _sheetBaseName, My.Resources.TaskResultInsertValues), xlsConnection)
            taskResultAdapter.InsertCommand.Parameters.Add(My.Resources.TaskHierarchy, OleDbType.VarChar, 1024, My.Resources.TaskHierarchy).IsNullable = True
            taskResultAdapter.InsertCommand.Parameters.Add(My.Resources.Task, OleDbType.VarChar, 1024, My.Resources.Task).IsNullable = True
            taskResultAdapter.InsertCommand.Parameters.Add(My.Resources.MessageColumnName, OleDbType.VarChar, 1024, My.Resources.MessageColumnName).IsNullable = True
            ' The parameter is named after ElementColumnName but reads its value from the
            ' ElementName column of the table.
            taskResultAdapter.InsertCommand.Parameters.Add(My.Resources.ElementColumnName, OleDbType.VarChar, 1024, My.Resources.ElementName).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
            Get
                Return My.Resources.ProcessText
            End Get
        End Property

#Region "IDisposable Support"
        ''' <summary>
        ''' Same guarded release as in the statistics handler: adapter, then connection (closed
        ''' first if open), then table, then DataSet.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not taskResultAdapter Is Nothing Then
                        taskResultAdapter.Dispose()
                        taskResultAdapter = Nothing
                    End If
                    If Not xlsConnection Is Nothing Then
                        If xlsConnection.State <> ConnectionState.Closed Then
                            xlsConnection.Close()
                        End If
                        xlsConnection.Dispose()
                        xlsConnection = Nothing
                    End If
                    If Not taskResultTable Is Nothing Then
                        taskResultTable.Dispose()
                        taskResultTable = Nothing
                    End If
                    If Not taskResultSet Is Nothing Then
                        taskResultSet.Dispose()
                        taskResultSet = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Uses the TaskResult resource as the sheet name, which is also the DataSet table name
        ''' passed to Fill and Update.
        ''' </summary>
        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
            _viewer = viewer
            Me.xlsConnectionString = xlsConnectionString
            _sheetBaseName = My.Resources.TaskResult
        End Sub

        ''' <summary>
        ''' Lets the caller choose the sheet to read and write, while the DataSet table name stays
        ''' the TaskResult resource.
        ''' </summary>
        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
            _viewer = viewer
            Me.xlsConnectionString = xlsConnectionString
            _sheetBaseName = sheetBaseName
        End Sub

        Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
            Get

            End Get
            Set(value As Long)

            End Set
        End Property

        ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
            Get

            End Get
        End Property
    End Class
    ''' <summary>
    ''' Writes detail rows across as many sheets as needed. Each OnBeginPage carves a page of up to
    ''' 65535 rows out of the remaining count, creates a new sheet for it, and opens a fresh
    ''' connection and adapter for that sheet. OnEndPage writes the rows and closes that connection.
    ''' </summary>
    Private Class TaskDetailsSaveHandler
        Implements IActivityHandler, IDisposable

        Dim disposedValue As Boolean = False
        Private _viewer As TaskActivityViewer
        Private xlsConnectionString As String
        Private connection As OleDbConnection
        Private xlsConnection As OleDbConnection
        Private rowCountCommand As OleDbCommand
        Private sheetCreateCommand As OleDbCommand
        ''' <summary>
        ''' Holds the number of rows not yet assigned to a page. The caller sets it through
        ''' TotalRowCount, and OnBeginPage lowers it by each page's size.
        ''' </summary>
        Private rowCount As Long
        Private activityFileResultAdapter As OleDbDataAdapter
        Private activityFileResultSet As DataSet
        Private activityFileResultTable As DataTable
        Private sheetName As String
        ''' <summary>
        ''' Counts the sheets created so far. It is used as the suffix of the next sheet name, with
        ''' 0 meaning no suffix.
        ''' </summary>
        Private sheetNumber As Integer = 0
        ''' <summary>
        ''' The initializer runs while rowCount is still 0, so PageRowCount reads 0 until the first
        ''' OnBeginPage.
        ''' </summary>
        Private maxRowCount As Integer = rowCount

        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
            _viewer = viewer
            Me.xlsConnectionString = xlsConnectionString
        End Sub

        Public Sub AddRow(values() As Object, Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False, Optional message As String = "") Implements IActivityHandler.AddRow
            If Not (activityFileResultTable Is Nothing) Then
                _viewer.AddRow(activityFileResultTable, values)
            End If
        End Sub

        ''' <summary>
        ''' Takes the next page from the remaining rows. With TotalRowCount 100000, the first call
        ''' gives a page of 65535 and leaves 34465, and the second gives a page of 34465 and leaves
        ''' 0. A further call would give a page of 0. In both branches the value stays within
        ''' Integer range.
        ''' </summary>
        Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
            If (rowCount >= 65535) Then
                maxRowCount = 65535
                rowCount -= 65535
            Else
                maxRowCount = rowCount
                rowCount = 0
            End If
            ' The marquee style is on while the sheet is created and loaded, since that work has
            ' no progress count, and it is turned off again at the end of this method.
            _viewer.processStatusUpdater.MarqueeStyle = True
            ' Creates the sheet before anything queries it. For the example above, the first page
            ' uses the base name and the second uses the base name followed by 1.
            sheetName = CreateResultSheet(xlsConnectionString, sheetNumber)
            sheetNumber += 1

            ' A new connection is opened for each page because OnEndPage closed and disposed the
            ' previous one. The previous page's adapter, set and table stay referenced until the
            ' assignments below replace them.
            xlsConnection = New OleDbConnection(xlsConnectionString)
            xlsConnection.Open()
            activityFileResultAdapter = New OleDbDataAdapter([String].Concat(My.Resources.SelectStatement, sheetName, My.Resources.FromClause), xlsConnection)
            activityFileResultSet = New DataSet()
            ' Filling the newly created sheet loads its column schema, so the DataTable has the
            ' columns the viewer's AddRow and the parameters' source columns expect.
            activityFileResultAdapter.Fill(activityFileResultSet, My.Resources.ActivityFileResults)
            activityFileResultTable = activityFileResultSet.Tables(0)

            ' Thirteen parameters follow. Their order must match the placeholders in
            ' ActivityFileResultInsertValues because OLE DB binds by position.
            activityFileResultAdapter.InsertCommand = New OleDbCommand([String].Concat(My.Resources.InsertStatement, sheetName, My.Resources.ActivityFileResultInsertValues), xlsConnection)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.Task, OleDbType.VarChar, 1024, My.Resources.Task)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.SubTask, OleDbType.VarChar, 1024, My.Resources.SubTask)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.TimeStamp, OleDbType.VarChar, 1024, My.Resources.TimeStamp)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.MessageColumnName, OleDbType.VarChar, 1024, My.Resources.MessageColumnName)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.SerialNumber, OleDbType.VarChar, 1024, My.Resources.SerialNumber)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.TaskHierarchy, OleDbType.VarChar, 1024, My.Resources.TaskHierarchy)
            ' From here on, parameter names differ from the table columns they read, so the
            ' SourceColumn is set separately to the column that holds the value.
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.Classification, OleDbType.VarChar, 1024).SourceColumn = My.Resources.ClassificationEntityColumnName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.DocumentEntity, OleDbType.VarChar, 1024).SourceColumn = My.Resources.DocEntityColumnName
            ' Execution time is sent as a Double and the file modified date as a Date. All other
            ' values are sent as VarChar text of up to 1024.
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.Time, OleDbType.Double).SourceColumn = My.Resources.ExecutionTime
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.ElementColumnName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.ElementName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.ElementDesign, OleDbType.VarChar, 1024).SourceColumn = My.Resources.DesignationColumnName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.FileName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.FileNameColumnName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.FileModifiedDate, OleDbType.Date).SourceColumn = My.Resources.FileModifiedDateColumnName
            ' Loading is done, so the marquee style is turned off before rows are added for this
            ' page.
            _viewer.processStatusUpdater.MarqueeStyle = False
        End Sub

        Public Sub OnEnd() Implements IActivityHandler.OnEnd
        End Sub

        ''' <summary>
        ''' Writes the page's rows to its sheet and then closes the page's connection. The next
        ''' OnBeginPage must run before AddRow or OnEndPage is called again.
        ''' </summary>
        Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
            _viewer.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ProcessStatusMessageForStatusUpdate, 100)
            _viewer.processStatusUpdater.MarqueeStyle = True
            activityFileResultAdapter.Update(activityFileResultSet, My.Resources.ActivityFileResults)
            ' Clearing the field after disposing keeps Dispose from closing the same connection a
            ' second time.
            If Not xlsConnection Is Nothing Then
                If xlsConnection.State <> ConnectionState.Closed Then
                    xlsConnection.Close()
                End If
                xlsConnection.Dispose()
                xlsConnection = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Has nothing to do here, because all connection and sheet setup happens per page in
        ''' OnBeginPage.
        ''' </summary>
        Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
        End Sub

        Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
            Get
            End Get
        End Property

#Region "IDisposable Support"
        ''' <summary>
        ''' Releases the last page's connection (closed first if open), then the adapter, the table
        ''' and the DataSet, under the same disposedValue guard as the other handlers.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not xlsConnection Is Nothing Then
                        If xlsConnection.State <> ConnectionState.Closed Then
                            xlsConnection.Close()
                        End If
                        xlsConnection.Dispose()
                        xlsConnection = Nothing
                    End If
                    If Not activityFileResultAdapter Is Nothing Then
                        activityFileResultAdapter.Dispose()
                        activityFileResultAdapter = Nothing
                    End If
                    If Not activityFileResultTable Is Nothing Then
                        activityFileResultTable.Dispose()
                        activityFileResultTable = Nothing
                    End If
                    If Not activityFileResultSet Is Nothing Then
                        activityFileResultSet.Dispose()
                        activityFileResultSet = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Builds the name of the sheet for the given page and has the viewer create it. The name
        ''' is returned for use in the SELECT and INSERT text. If CreateSheet reports False, an
        ''' empty string is returned. Exceptions are logged and rethrown, so OnBeginPage stops
        ''' before it opens a connection.
        ''' </summary>
        Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
            Dim sheetName As String
            Try
                ' IIf returns Object, and the & operator turns the page number into text. Page 0
                ' gives the bare ActivityResultBaseName, and page 2 gives that name followed by 2.
                sheetName = My.Resources.ActivityResultBaseName & IIf(sheetNumber = 0, "", sheetNumber)

                ' The CREATE text is the query resource, then the sheet name, then the column
                ' definitions, joined with no separators added here.
                Dim commandText As String = My.Resources.CreateSheetQuery + sheetName + My.Resources.CreateSheetColumnDef
                If Not _viewer.CreateSheet(xlsConnectionString, commandText) Then
                    sheetName = ""
                End If
            Catch ex As Exception
                ' The exception is logged and then rethrown to the caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.TaskActivityViewer, My.Resources.CreateResultSheet, ex.Message)
                Throw
            End Try
            Return sheetName
        End Function

        ''' <summary>
        ''' Setting this before the first OnBeginPage fixes how many rows will be paged. Reading it
        ''' later returns what is still left to page.
        ''' </summary>
        Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
            Get
                Return rowCount
            End Get
            Set(value As Long)
                rowCount = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the size of the current page, which OnBeginPage sets to at most 65535.
        ''' </summary>
        ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
            Get
                Return maxRowCount
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Pages detail rows in the same way as TaskDetailsSaveHandler, but uses its own sheet base
    ''' name, its own column definition for the CREATE text, its own DataSet table name and a
    ''' shorter set of insert parameters.
    ''' </summary>
    Private Class TaskDetailsSaveHandlerForX301
        Implements IActivityHandler, IDisposable

        Dim disposedValue As Boolean = False
        Private _viewer As TaskActivityViewer
        Private xlsConnectionString As String
        Private connection As OleDbConnection
        Private xlsConnection As OleDbConnection
        Private rowCountCommand As OleDbCommand
        Private sheetCreateCommand As OleDbCommand
        Private rowCount As Long
        Private activityFileResultAdapter As OleDbDataAdapter
        Private activityFileResultSet As DataSet
        Private activityFileResultTable As DataTable
        Private sheetName As String
        Private sheetNumber As Integer = 0
        Private maxRowCount As Integer = rowCount

        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
            _viewer = viewer
            Me.xlsConnectionString = xlsConnectionString
        End Sub

        Public Sub AddRow(values() As Object, Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False, Optional message As String = "") Implements IActivityHandler.AddRow
            If Not (activityFileResultTable Is Nothing) Then
                _viewer.AddRow(activityFileResultTable, values)
            End If
        End Sub

        ''' <summary>
        ''' Uses the same page arithmetic as the other detail handler: a page of 65535 while at
        ''' least that many rows remain, otherwise a page of all the rows left, which brings the
        ''' remainder to 0.
        ''' </summary>
        Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
            If (rowCount >= 65535) Then
                maxRowCount = 65535
                rowCount -= 65535
            Else
                maxRowCount = rowCount
                rowCount = 0
            End If
            _viewer.processStatusUpdater.MarqueeStyle = True
            sheetName = CreateResultSheet(xlsConnectionString, sheetNumber)
            sheetNumber += 1

            xlsConnection = New OleDbConnection(xlsConnectionString)
            xlsConnection.Open()
            activityFileResultAdapter = New OleDbDataAdapter([String].Concat(My.Resources.SelectStatement, sheetName, My.Resources.FromClause), xlsConnection)
            activityFileResultSet = New DataSet()
            ' This table name must be the same one passed to Update in OnEndPage, so that Update
            ' writes the table filled here.
            activityFileResultAdapter.Fill(activityFileResultSet, My.Resources.ActivityFileResultsForX301)
            activityFileResultTable = activityFileResultSet.Tables(0)

            ' Eight parameters follow, and their order must match the placeholders in
            ' ActivityFileResultForX301InsertValues.
            activityFileResultAdapter.InsertCommand = New OleDbCommand([String].Concat(My.Resources.InsertStatement, sheetName, My.Resources.ActivityFileResultForX301InsertValues), xlsConnection)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.Task, OleDbType.VarChar, 1024, My.Resources.Task)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.MessageColumnName, OleDbType.VarChar, 1024, My.Resources.MessageColumnName)
            ' Here Classification reads a column also named Classification, whereas the other
            ' detail handler maps it from ClassificationEntityColumnName.
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.Classification, OleDbType.VarChar, 1024, My.Resources.Classification)
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatusColumnName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.TaskStatusColumnValue
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.TaskStatusInfo, OleDbType.VarChar, 1024).SourceColumn = My.Resources.TaskStatusInfoValue
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.FileModifiedDate, OleDbType.Date).SourceColumn = My.Resources.FileModifiedDateColumnName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.ElementDesign, OleDbType.VarChar, 1024).SourceColumn = My.Resources.DesignationColumnName
            activityFileResultAdapter.InsertCommand.Parameters.Add(My.Resources.ElementColumnName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.ElementName

            _viewer.processStatusUpdater.MarqueeStyle = False
        End Sub

        Public Sub OnEnd() Implements IActivityHandler.OnEnd
        End Sub

        ''' <summary>
        ''' Writes the page's rows through the X301 table name and then closes the page's
        ''' connection, so each sheet gets its own connection.
        ''' </summary>
        Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
            _viewer.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ProcessStatusMessageForStatusUpdate, 100)
            _viewer.processStatusUpdater.MarqueeStyle = True
            activityFileResultAdapter.Update(activityFileResultSet, My.Resources.ActivityFileResultsForX301)
            If Not xlsConnection Is Nothing Then
                If xlsConnection.State <> ConnectionState.Closed Then
                    xlsConnection.Close()
                End If
                xlsConnection.Dispose()
                xlsConnection = Nothing
            End If
        End Sub

        Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
        End Sub

        Public ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
            Get
            End Get
        End Property

#Region "IDisposable Support"
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not xlsConnection Is Nothing Then
                        If xlsConnection.State <> ConnectionState.Closed Then
                            xlsConnection.Close()
                        End If
                        xlsConnection.Dispose()
                        xlsConnection = Nothing
                    End If
                    If Not activityFileResultAdapter Is Nothing Then
                        activityFileResultAdapter.Dispose()
                        activityFileResultAdapter = Nothing
                    End If
                    If Not activityFileResultTable Is Nothing Then
                        activityFileResultTable.Dispose()
                        activityFileResultTable = Nothing
                    End If
                    If Not activityFileResultSet Is Nothing Then
                        activityFileResultSet.Dispose()
                        activityFileResultSet = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Works like the other CreateResultSheet, but with the TaskResultDetailsBaseName prefix
        ''' and the X301 column definitions. It returns an empty string when CreateSheet reports
        ''' False.
        ''' </summary>
        Private Function CreateResultSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
            Dim sheetName As String
            Try
                sheetName = My.Resources.TaskResultDetailsBaseName & IIf(sheetNumber = 0, "", sheetNumber)

                Dim commandText As String = My.Resources.CreateSheetQuery + sheetName + My.Resources.CreateSheetColumnDefForX301
                If Not _viewer.CreateSheet(xlsConnectionString, commandText) Then
                    sheetName = ""
                End If
            Catch ex As Exception
                ' The failure is logged under the CreateResultSheet resource and rethrown
                ' unchanged to OnBeginPage.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.TaskActivityViewer, My.Resources.CreateResultSheet, ex.Message)
                Throw
            End Try
            Return sheetName
        End Function

        ''' <summary>
        ''' Holds the rows still to be paged, lowered by each OnBeginPage.
        ''' </summary>
        Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
            Get
                Return rowCount
            End Get
            Set(value As Long)
                rowCount = value
            End Set
        End Property

        ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
            Get
                Return maxRowCount
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Writes error rows in pages of up to 65535 rows, one new sheet per page. The sheet names come
    ''' from a base name that a constructor can replace.
    ''' </summary>
    Private Class TaskErrorSaveHandler
        Implements IActivityHandler, IDisposable

        Dim disposedValue As Boolean = False
        Private _viewer As TaskActivityViewer
        Private _xlsConnectionString As String
        ''' <summary>
        ''' Field initializers run before the constructor body, so the three-argument constructor's
        ''' sheetBaseName overrides this default.
        ''' </summary>
        Dim _sheetBaseName As String = My.Resources.TaskResultErrorBaseName
        Private connection As OleDbConnection
        Private xlsConnection As OleDbConnection
        Private rowCountCommand As OleDbCommand
        Private sheetCreateCommand As OleDbCommand
        Private rowCount As Long
        Private connectionStringBuilder As StringBuilder
        Private activityErrorsAdapter As OleDbDataAdapter
        Private activityErrorsSet As DataSet
        Private activityErrorsTable As DataTable
        Private sheetName As String
        Private sheetNumber As Integer = 0
        Private maxRowCount As Integer = rowCount

        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
            _viewer = viewer
            _xlsConnectionString = xlsConnectionString
        End Sub
        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
            _viewer = viewer
            _xlsConnectionString = xlsConnectionString
            _sheetBaseName = sheetBaseName
        End Sub

        ''' <summary>
        ''' Rows arriving before the first OnBeginPage are dropped, because the table does not exist
        ''' yet.
        ''' </summary>
        Public Sub AddRow(values() As Object, Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False, Optional message As String = "") Implements IActivityHandler.AddRow
            If Not (activityErrorsTable Is Nothing) Then
                _viewer.AddRow(activityErrorsTable, values)
            End If
        End Sub

        ''' <summary>
        ''' Same page split as the detail handlers. For example, with 70000 rows left, the first
        ''' page is 65535 and the second page is 4465.
        ''' </summary>
        Public Sub OnBeginPage() Implements IActivityHandler.OnBeginPage
            If (rowCount >= 65535) Then
                maxRowCount = 65535
                rowCount -= 65535
            Else
                maxRowCount = rowCount
                rowCount = 0
            End If
            _viewer.processStatusUpdater.MarqueeStyle = True
            ' Creates the error sheet for this page. The first page uses _sheetBaseName unchanged,
            ' and later pages add 1, 2 and so on.
            sheetName = CreateErrorSheet(_xlsConnectionString, sheetNumber)
            sheetNumber += 1

            xlsConnection = New OleDbConnection(_xlsConnectionString)
            xlsConnection.Open()
            activityErrorsAdapter = New OleDbDataAdapter([String].Concat(My.Resources.SelectStatement, sheetName, My.Resources.FromClause), xlsConnection)
            activityErrorsSet = New DataSet()
            activityErrorsAdapter.Fill(activityErrorsSet, My.Resources.ActivityFileErrors)
            activityErrorsTable = activityErrorsSet.Tables(0)

            ' Twelve parameters follow, bound by position in the order of the placeholders in
            ' ActivityFileErrorInsertValues. Execution time is not among them.
            activityErrorsAdapter.InsertCommand = New OleDbCommand([String].Concat(My.Resources.InsertStatement, sheetName, My.Resources.ActivityFileErrorInsertValues), xlsConnection)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.Task, OleDbType.VarChar, 1024, My.Resources.Task)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.SubTask, OleDbType.VarChar, 1024, My.Resources.SubTask)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.TimeStamp, OleDbType.VarChar, 1024, My.Resources.TimeStamp)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.MessageColumnName, OleDbType.VarChar, 1024, My.Resources.MessageColumnName)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.SerialNumber, OleDbType.VarChar, 1024, My.Resources.SerialNumber)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.TaskHierarchy, OleDbType.VarChar, 1024, My.Resources.TaskHierarchy)
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.Classification, OleDbType.VarChar, 1024).SourceColumn = My.Resources.ClassificationEntityColumnName
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.DocumentEntity, OleDbType.VarChar, 1024).SourceColumn = My.Resources.DocEntityColumnName
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.ElementColumnName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.ElementName
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.ElementDesign, OleDbType.VarChar, 1024).SourceColumn = My.Resources.DesignationColumnName
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.FileName, OleDbType.VarChar, 1024).SourceColumn = My.Resources.FileNameColumnName
            activityErrorsAdapter.InsertCommand.Parameters.Add(My.Resources.FileModifiedDate, OleDbType.Date).SourceColumn = My.Resources.FileModifiedDateColumnName
            _viewer.processStatusUpdater.MarqueeStyle = False
        End Sub

        Public Sub OnEnd() Implements IActivityHandler.OnEnd
        End Sub

        ''' <summary>
        ''' Writes the page's error rows while the marquee is shown, then closes the connection so
        ''' the next page can open its own.
        ''' </summary>
        Public Sub OnEndPage() Implements IActivityHandler.OnEndPage
            _viewer.processStatusUpdater.OnProcessStatusUpdate(My.Resources.ProcessStatusMessageForStatusUpdate, 100)
            _viewer.processStatusUpdater.MarqueeStyle = True
            activityErrorsAdapter.Update(activityErrorsSet, My.Resources.ActivityFileErrors)
            If Not xlsConnection Is Nothing Then
                If xlsConnection.State <> ConnectionState.Closed Then
                    xlsConnection.Close()
                End If
                xlsConnection.Dispose()
                xlsConnection = Nothing
            End If
        End Sub

        Public Sub OnPrepare() Implements IActivityHandler.OnPrepare
        End Sub

        ''' <summary>
        ''' Returns the size of the page set by the latest OnBeginPage.
        ''' </summary>
        ReadOnly Property PageRowCount As Long Implements IActivityHandler.PageRowCount
            Get
                Return maxRowCount
            End Get

        End Property

        ''' <summary>
        ''' Returns the errors-specific process text from resources.
        ''' </summary>
        ReadOnly Property ProcessText As String Implements IActivityHandler.ProcessText
            Get
                Return My.Resources.ProcessTextForErrors
            End Get
        End Property

        ''' <summary>
        ''' The caller sets the total number of error rows here before paging begins.
        ''' </summary>
        Property TotalRowCount As Long Implements IActivityHandler.TotalRowCount
            Get
                Return rowCount
            End Get
            Set(value As Long)
                rowCount = value
            End Set
        End Property

#Region "IDisposable Support"
        ''' <summary>
        ''' This class releases the adapter, table and DataSet first and closes the connection last.
        ''' The disposedValue guard makes repeated calls do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    If Not activityErrorsAdapter Is Nothing Then
                        activityErrorsAdapter.Dispose()
                        activityErrorsAdapter = Nothing
                    End If
                    If Not activityErrorsTable Is Nothing Then
                        activityErrorsTable.Dispose()
                        activityErrorsTable = Nothing
                    End If
                    If Not activityErrorsSet Is Nothing Then
                        activityErrorsSet.Dispose()
                        activityErrorsSet = Nothing
                    End If
                    If Not xlsConnection Is Nothing Then
                        If xlsConnection.State <> ConnectionState.Closed Then
                            xlsConnection.Close()
                        End If
                        xlsConnection.Dispose()
                        xlsConnection = Nothing
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

        ''' <summary>
        ''' Uses _sheetBaseName rather than a fixed resource, so the constructor's choice of name
        ''' reaches every page's sheet. Failures are logged and rethrown, as in the detail handlers.
        ''' </summary>
        Private Function CreateErrorSheet(ByVal xlsConnectionString As String, ByVal sheetNumber As Integer) As String
            Dim sheetName As String
            Try
                sheetName = Me._sheetBaseName & IIf(sheetNumber = 0, "", sheetNumber)

                ' Uses the error column definitions, which must match the columns the insert
                ' parameters read.
                Dim commandText As String = My.Resources.CreateSheetQuery + sheetName + My.Resources.CreateSheetErrorColumnDef
                If Not _viewer.CreateSheet(xlsConnectionString, commandText) Then
                    sheetName = ""
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.TaskActivityViewer, My.Resources.CreateResultSheet, ex.Message)
                Throw
            End Try
            Return sheetName
        End Function

    End Class
    Partial Private Class TaskErrorSaveHandlerForX301
        Implements IActivityHandler, IDisposable

        ''' <summary>
        ''' Records whether Dispose has run for this handler.
        ''' </summary>
        Dim disposedValue As Boolean = False
        Private _viewer As TaskActivityViewer
        Private _xlsConnectionString As String
        ''' <summary>
        ''' Defaults to the ResultDetailsForX301 resource. The three-argument constructor replaces
        ''' it, because field initializers run before the constructor body.
        ''' </summary>
        Dim _sheetBaseName As String = My.Resources.ResultDetailsForX301
        Private connection As OleDbConnection
        Private xlsConnection As OleDbConnection
        Private rowCountCommand As OleDbCommand
        Private sheetCreateCommand As OleDbCommand
        Private rowCount As Long
        Private connectionStringBuilder As StringBuilder
        Private activityErrorsAdapter As OleDbDataAdapter
        Private activityErrorsSet As DataSet
        Private activityErrorsTable As DataTable
        Private sheetName As String
        Private sheetNumber As Integer = 0
        Private maxRowCount As Integer = rowCount

        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String)
            _viewer = viewer
            _xlsConnectionString = xlsConnectionString
        End Sub
        Sub New(viewer As TaskActivityViewer, ByVal xlsConnectionString As String, ByVal sheetBaseName As String)
            _viewer = viewer
            _xlsConnectionString = xlsConnectionString
            _sheetBaseName = sheetBaseName
        End Sub

        ''' <summary>
        ''' Passes values to the viewer's AddRow only once activityErrorsTable exists. Until then,
        ''' rows are ignored, and the header, link, error and message arguments are never used.
        ''' </summary>
        Public Sub AddRow(values() As Object, Optional isHeader As Boolean = False, Optional isLinkRow As Boolean = False, Optional isError As Boolean = False, Optional message As String = "") Implements IActivityHandler.AddRow
            If Not (activityErrorsTable Is Nothing) Then
                _viewer.AddRow(activityErrorsTable, values)
            End If

        End Sub

    End Class
End Class
End Namespace
