' Nested writer classes that take rows one at a time and deliver them somewhere. GridLoader
' forwards rows to a DataGridView through the exporter. The other classes collect rows in a
' DataTable filled from an OleDb source and push the new rows back with an OleDbDataAdapter
' insert. For ActivityLogWriter and NamedTableWriter the table is built in OnPrepare, and for the
' paged writers in OnBeginPage; this must happen first, because AddRow discards rows while no
' table exists and OnEndPage needs the adapter. The paged writers split TotalRowCount into pages
' of at most 65535 rows and open a new sheet for each page.
Imports System.Data.OleDb
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms
Imports ActivityLogExport.f

Namespace ActivityLogExport
Partial Public Class ActivityLogExporter

#Region "ProcessErrorLog"
    ''' <summary>
    ''' Row sink that draws rows on a DataGridView through the exporter's AddLinkRow and
    ''' AddStyledRow. One counter backs both TotalRowCount and PageRowCount, so they always read the
    ''' same value, and OnEndPage resets it to 0.
    ''' </summary>
    Private Class GridLoader
        Private _grid As DataGridView = Nothing
        Private _sText As String
        Private _count As Long
        Private _parent As ActivityLogExporter


        ''' <summary>
        ''' _sText is only echoed back by ProcessText.
        ''' </summary>
        Public Sub New(ByVal parent As ActivityLogExporter, ByVal v As DataGridView, ByVal sText As String)
            _parent = parent
            _grid = v
            _sText = sText
        End Sub

        ''' <summary>
        ''' Link rows go to AddLinkRow and ignore the header, error and message arguments. Other
        ''' rows go to AddStyledRow, which receives the header flag, the error flag converted
        ''' through CInt to the alignment type, TopLeft and the message.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            If isLinkRow = True Then
                _parent.AddLinkRow(_grid, values, True, 2)

            Else
                _parent.AddStyledRow(_grid, values, isHeader, CType(CInt(isError), DataGridViewContentAlignment), DataGridViewContentAlignment.TopLeft, message)
            End If
        End Sub

        Public Sub OnBeginPage()

        End Sub

        Public Sub OnEnd()
            ' Calls AppUtilities.ComHandles.Release with IntPtr.Zero when the run ends.
            AppUtilities.ComHandles.Release(IntPtr.Zero)
        End Sub

        Public Sub OnEndPage()
            ' Only the row counter is reset here; nothing is flushed, because rows were drawn as
            ' they were added.
            _count = 0
        End Sub

        Public ReadOnly Property ProcessText() As String
            Get
                Return _sText
            End Get
        End Property

        Public Property TotalRowCount() As Long
            Get
                Return _count
            End Get
            Set(ByVal Value As Long)
                _count = Value
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long
            Get
                Return _count
            End Get

        End Property

    End Class
#End Region

#Region "ProcessErrorLog"
    ''' <summary>
    ''' Appends rows to the table read by ActivitySelectQuery and inserts them back with
    ''' ActivityInsertQuery. The connection opened in OnPrepare stays open until Dispose, and
    ''' OnEndPage may run several times over the same adapter.
    ''' </summary>
    Private Class ActivityLogWriter
        Implements IDisposable
        Private _parent As ActivityLogExporter
        Private _Datatableinstance As DataTable
        Private _ConnectionString As String
        Private _connection As OleDbConnection
        Private _dataAdapter As OleDbDataAdapter
        Private _dataset As DataSet


        ''' <summary>
        ''' Set by Dispose(Boolean) even when disposing is False, so later calls do nothing.
        ''' </summary>
        Private _disposed As Boolean = False
        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String)
            _parent = parent
            _ConnectionString = _connstr

        End Sub

        ''' <summary>
        ''' Rows added before OnPrepare are silently dropped. After it, each row is added in the
        ''' Added state and waits for OnEndPage. Only the values array is used; the other parameters
        ''' match GridLoader.AddRow.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            If _Datatableinstance IsNot Nothing Then
                _parent.AddDataRow(_Datatableinstance, values)
            End If
        End Sub

        ''' <summary>
        ''' Switches the progress display from marquee to a measured bar while rows are added.
        ''' </summary>
        Public Sub OnBeginPage()
            _parent.UpdateHost.MarqueeStyle = False
        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            _parent.UpdateHost.OnProcessStatusUpdate(ResourceStrings.SheetUpdatedStatus, 100)
            _parent.UpdateHost.MarqueeStyle = True

            ' Update runs InsertCommand once for each row added since the last Update. Rows loaded
            ' by Fill are Unchanged and are not sent, and inserted rows are accepted after a
            ' successful Update, so a second OnEndPage does not repeat them. Calling this before
            ' OnPrepare throws, because the adapter does not exist yet.
            _dataAdapter.Update(_dataset, ResourceStrings.ActivityTableName)

        End Sub

        Public Sub OnPrepare()
            _connection = New OleDbConnection(_ConnectionString)
            _connection.Open()
            ' Fill loads the existing rows and the schema into a table named ActivityTableName;
            ' Tables(0) is that table, since the dataset is new.
            _dataAdapter = New OleDbDataAdapter(ResourceStrings.ActivitySelectQuery, _connection)
            _dataset = New DataSet
            _dataAdapter.Fill(_dataset, ResourceStrings.ActivityTableName)
            _Datatableinstance = _dataset.Tables(0)

            _dataAdapter.InsertCommand = New OleDbCommand(ResourceStrings.ActivityInsertQuery, _connection)
            ' OleDb binds parameters by position, so the title and result parameters must appear
            ' in the same order as the placeholders in ActivityInsertQuery. Each reads from its
            ' named source column, up to 1024 characters, and accepts nulls.
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.TitleParameter, OleDbType.VarChar, 1024, ResourceStrings.TitleColumn).IsNullable = True
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ResultParameter, OleDbType.VarChar, 1024, ResourceStrings.ResultColumn).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText() As String
            Get
                Return ResourceStrings.ActivityProcessText
            End Get
        End Property
#Region "IDisposable"

        ''' <summary>
        ''' Releases the adapter, then the connection (closing it if it is open), then the table and
        ''' the dataset. With disposing False nothing is released, but the object is still marked as
        ''' disposed.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not _disposed Then
                If disposing Then
                    If Not _dataAdapter Is Nothing Then
                        _dataAdapter.Dispose()
                        _dataAdapter = Nothing
                    End If
                    If Not _connection Is Nothing Then
                        If _connection.State <> ConnectionState.Closed Then _connection.Close()
                        _connection.Dispose()
                        _connection = Nothing
                    End If
                    If Not _Datatableinstance Is Nothing Then
                        _Datatableinstance.Dispose()
                        _Datatableinstance = Nothing
                    End If
                    If Not _dataset Is Nothing Then
                        _dataset.Dispose()
                        _dataset = Nothing
                    End If
                End If
            End If
            _disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region
        ''' <summary>
        ''' The empty accessors make the getter return 0 and the setter discard its value.
        ''' </summary>
        Public Property TotalRowCount() As Long
            Get

            End Get
            Set(ByVal value As Long)

            End Set
        End Property

        ''' <summary>
        ''' Always returns 0, since the getter has no Return.
        ''' </summary>
        Public ReadOnly Property PageRowCount() As Long
            Get

            End Get
        End Property


    End Class
#End Region

#Region "ExcelOperationProcessAdapter"

    'Exporting the process adapter for Excel Operation..
    Private Class NamedTableWriter
        Implements IDisposable
        ''' <summary>
        ''' Follows the same flow as ActivityLogWriter, but the select and insert are built around
        ''' the sheet name in _sheet, and the insert takes title, value and user parameters.
        ''' </summary>
        Private _parent As ActivityLogExporter
        Private _Datatableinstance As DataTable
        Private _Connectionstr As String
        Private _connection As OleDbConnection
        Private _dataAdapter As OleDbDataAdapter
        Private _dataset As DataSet
        Private _disposed As Boolean = False
        ''' <summary>
        ''' The sheet name sits between SelectPrefix and SelectSuffix and between InsertPrefix and
        ''' NamedInsertSuffix. It defaults to DefaultSheetName when the two-argument constructor is
        ''' used.
        ''' </summary>
        Dim _sheet As String

        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String)
            _parent = parent
            _Connectionstr = _connstr
            _sheet = ResourceStrings.DefaultSheetName

        End Sub

        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String, ByVal sheet As String)
            _parent = parent
            _Connectionstr = _connstr
            _sheet = sheet
        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            If _Datatableinstance IsNot Nothing Then
                _parent.AddDataRow(_Datatableinstance, values)
            End If
        End Sub

        Public Sub OnBeginPage()
            _parent.UpdateHost.MarqueeStyle = False

        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            _parent.UpdateHost.OnProcessStatusUpdate(ResourceStrings.NamedSheetUpdatedStatus, 100)
            _parent.UpdateHost.MarqueeStyle = True
            ' The table name must match the one used by Fill in OnPrepare so that Update finds the
            ' added rows.
            _dataAdapter.Update(_dataset, ResourceStrings.LogSheetName)

        End Sub

        Public Sub OnPrepare()
            _connection = New OleDbConnection(_Connectionstr)
            _connection.Open()
            ' The sheet name is joined directly into the command text, so it must be valid in that
            ' position for the provider.
            _dataAdapter = New OleDbDataAdapter(ResourceStrings.SelectPrefix & _sheet & ResourceStrings.SelectSuffix, _connection)
            _dataset = New DataSet
            _dataAdapter.Fill(_dataset, ResourceStrings.LogSheetName)
            _Datatableinstance = _dataset.Tables(0)

            _dataAdapter.InsertCommand = New OleDbCommand(ResourceStrings.InsertPrefix & _sheet & ResourceStrings.NamedInsertSuffix, _connection)
            ' Three positional parameters in the order title, value, user; this order must match
            ' the placeholders in the insert text.
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.TitleParameter, OleDbType.VarChar, 1024, ResourceStrings.TitleColumn).IsNullable = True
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ValueParameter, OleDbType.VarChar, 1024, ResourceStrings.ValueColumn).IsNullable = True
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.UserParameter, OleDbType.VarChar, 1024, ResourceStrings.UserColumn).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText() As String
            Get
                Return ResourceStrings.ExportingStatus
            End Get
        End Property
#Region "IDisposable"

        ''' <summary>
        ''' Uses the same release order and disposed-flag handling as ActivityLogWriter.
        ''' </summary>
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not _disposed Then
                If disposing Then
                    If Not _dataAdapter Is Nothing Then
                        _dataAdapter.Dispose()
                        _dataAdapter = Nothing
                    End If
                    If Not _connection Is Nothing Then
                        If _connection.State <> ConnectionState.Closed Then _connection.Close()
                        _connection.Dispose()
                        _connection = Nothing
                    End If
                    If Not _Datatableinstance Is Nothing Then
                        _Datatableinstance.Dispose()
                        _Datatableinstance = Nothing
                    End If
                    If Not _dataset Is Nothing Then
                        _dataset.Dispose()
                        _dataset = Nothing
                    End If
                End If
            End If
            _disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region
        ''' <summary>
        ''' The getter returns 0 and the setter discards its value.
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


    End Class
#End Region

#Region "ExcelProcessAdapter"

    'Exporting the process adapter for Excel Operation..
    Private Class PagedReportWriter
        Implements IDisposable
        ''' <summary>
        ''' Writes each page to a newly created sheet. OnBeginPage takes the next slice of
        ''' TotalRowCount, creates the sheet through GetXValue, opens a connection and prepares the
        ''' adapter. Rows then collect through AddRow, and OnEndPage inserts them and closes that
        ''' page's connection. TotalRowCount must be set before the first OnBeginPage.
        ''' </summary>
        Private _parent As ActivityLogExporter
        Private _Datatableinstance As DataTable
        Private _connectionstring As String
        Private _dataConnection As OleDbConnection
        Private _connection As OleDbConnection
        Private _dataAdapter As OleDbDataAdapter
        Private _dataset As DataSet
        Private _disposed As Boolean = False
        ''' <summary>
        ''' Number of sheets created so far, also passed to GetXValue as the index, so sheet names
        ''' run without a suffix, then 1, 2 and so on.
        ''' </summary>
        Private _newcount As Integer = 0
        ''' <summary>
        ''' Rows still to be paged; each OnBeginPage reduces it.
        ''' </summary>
        Private _listcount As Long
        ''' <summary>
        ''' Initialized from _listcount while it is still 0, so PageRowCount reads 0 until the first
        ''' OnBeginPage.
        ''' </summary>
        Private _pageSize As Integer = CType(_listcount, Int32)
        Private _splitsheet As String
        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String)
            _parent = parent
            _connectionstring = _connstr

        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            If _Datatableinstance IsNot Nothing Then
                _parent.AddDataRow(_Datatableinstance, values)
            End If
        End Sub

        Public Sub OnBeginPage()

            ' With TotalRowCount 70000, the first page gets 65535 and leaves 4465, and the second
            ' gets 4465 and leaves 0. A third call would get a page size of 0.
            If _listcount >= 65535 Then
                _pageSize = 65535
                _listcount = CType(_listcount - 65535, Int64)
            Else
                _pageSize = CType(_listcount, Int32)
                _listcount = 0
            End If
            _parent.UpdateHost.MarqueeStyle = True
            ' The sheet is created before the connection below is opened; GetXValue goes through
            ' ExecuteCommand, which opens and closes its own connection.
            _splitsheet = GetXValue(_connectionstring, _newcount)
            _newcount = _newcount + 1
            _connection = New OleDbConnection(_connectionstring)
            _connection.Open()
            _dataAdapter = New OleDbDataAdapter(ResourceStrings.SelectPrefix & _splitsheet & ResourceStrings.SelectSuffix, _connection)
            _dataset = New DataSet
            ' Filling from the new sheet gives the table the sheet's column layout, so AddRow
            ' values must line up with those columns by position.
            _dataAdapter.Fill(_dataset, ResourceStrings.PagedTableName)
            _Datatableinstance = _dataset.Tables(0)

            _dataAdapter.InsertCommand = New OleDbCommand(ResourceStrings.InsertPrefix & _splitsheet & ResourceStrings.PagedInsertSuffix, _connection)
            ' Seven positional parameters, whose order must match the placeholders in the insert
            ' text. IdParameter gets its source column through the Add overload and the rest
            ' through SourceColumn. The error title and created date parameters read the
            ' ErrorTitleHeader and CreatedDateHeader columns.
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.IdParameter, OleDbType.VarChar, 1024, ResourceStrings.IdColumn)
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ActivityParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.ActivityColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ErrorTitleParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.ErrorTitleHeader
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.UserParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.UserColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.MessageParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.MessageColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.CreatedDateParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.CreatedDateHeader
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.DetailsParameter, OleDbType.Date).SourceColumn = ResourceStrings.DetailsColumn
            ' The progress bar leaves marquee mode only after the sheet and the adapter are ready.
            _parent.UpdateHost.MarqueeStyle = False

        End Sub

        Public Sub OnEnd()

        End Sub

        Public Sub OnEndPage()
            _parent.UpdateHost.OnProcessStatusUpdate(ResourceStrings.SheetUpdatedStatus, 100)
            _parent.UpdateHost.MarqueeStyle = True
            ' Update inserts this page's added rows into the page's sheet. The connection opened
            ' in OnBeginPage is then closed, so the next page can open its own.
            _dataAdapter.Update(_dataset, ResourceStrings.PagedTableName)
            If Not _connection Is Nothing Then
                If _connection.State <> ConnectionState.Closed Then _connection.Close()
                _connection.Dispose()
                _connection = Nothing
            End If
        End Sub

        Public Sub OnPrepare()

        End Sub

        ''' <summary>
        ''' Returns Nothing, since the getter has no Return.
        ''' </summary>
        Public ReadOnly Property ProcessText() As String
            Get

            End Get
        End Property
#Region "IDisposable"

        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            If Not _disposed Then
                If disposing Then
                    ' _connection is normally closed by OnEndPage; one still open is closed here.
                    If Not _connection Is Nothing Then
                        If _connection.State <> ConnectionState.Closed Then _connection.Close()
                        _connection.Dispose()
                        _connection = Nothing
                    End If
                    If Not _dataConnection Is Nothing Then
                        If _dataConnection.State <> ConnectionState.Closed Then _dataConnection.Close()
                        _dataConnection.Dispose()
                        _dataConnection = Nothing
                    End If
                    If Not _dataAdapter Is Nothing Then
                        _dataAdapter.Dispose()
                        _dataAdapter = Nothing
                    End If
                    If Not _Datatableinstance Is Nothing Then
                        _Datatableinstance.Dispose()
                        _Datatableinstance = Nothing
                    End If
                    If Not _dataset Is Nothing Then
                        _dataset.Dispose()
                        _dataset = Nothing
                    End If
                End If
            End If
            _disposed = True
        End Sub

        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.
            ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)

        End Sub

#End Region

        ''' <summary>
        ''' Builds the sheet name from the page index (ActivityLogSheet for 0, otherwise
        ''' ActivityLogSheet followed by the index, matching the naming in ExportRecords) and runs
        ''' the create statement for it. Returns the name on success and an empty string if
        ''' ExecuteCommand reports failure. Other exceptions are logged, and the name built so far
        ''' is returned.
        ''' </summary>
        Private Function GetXValue(ByVal connectionString As String, ByVal index As Integer) As String
            Dim sqlText As String
            Dim sheetName As String = Nothing
            Try
                sheetName = CStr(ResourceStrings.ActivityLogSheet & IIf(index = 0, "", index))
                sqlText = ResourceStrings.CreateSheetPrefix & sheetName & ResourceStrings.CreateSheetSuffix
                If Not _parent.ExecuteCommand(connectionString, sqlText) Then
                    sheetName = ""
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.DatabaseCategory, ResourceStrings.CreateSheetFailed, ex.Message)
            End Try
            Return sheetName
        End Function

        Public Property TotalRowCount() As Long
            Get
                Return _listcount
            End Get
            Set(ByVal value As Long)
                _listcount = value
            End Set
        End Property

        ''' <summary>
        ''' Size of the page started by the latest OnBeginPage, at most 65535.
        ''' </summary>
        Public ReadOnly Property PageRowCount() As Long
            Get
                Return _pageSize
            End Get
        End Property

    End Class

#End Region

#Region "ExcelOperationProcessAdapter for page"
    'Exporting the process adapter for Excel Operation on page basis.

    Partial Private Class PagedNamedTableWriter
        Implements IDisposable
        ''' <summary>
        ''' Pages rows like PagedReportWriter, with the same 65535-row split and seven positional
        ''' insert parameters. Each page's sheet name comes from ComposeRecordText, and the table is
        ''' named PagedNamedTableName.
        ''' </summary>
        Private _parent As ActivityLogExporter
        Private _Datatableinstance As DataTable
        Private _connectionstring As String
        Private _connection As OleDbConnection
        Private _dataAdapter As OleDbDataAdapter
        Private _dataset As DataSet
        Private _disposed As Boolean = False
        ''' <summary>
        ''' Defaults to DefaultPagedSheetName unless the three-argument constructor supplies a name.
        ''' </summary>
        Private _sheetname As String = ResourceStrings.DefaultPagedSheetName
        Private _newcount As Integer = 0
        Private _listcount As Int64
        ''' <summary>
        ''' Starts at 0, because _listcount is still 0 when this initializer runs.
        ''' </summary>
        Private _pageSize As Integer = CType(_listcount, Int32)
        Private _splitsheet As String
        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String)
            _parent = parent
            _connectionstring = _connstr

        End Sub
        Public Sub New(ByVal parent As ActivityLogExporter, ByVal _connstr As String, ByVal sheetname As String)
            _parent = parent
            _connectionstring = _connstr
            _sheetname = sheetname

        End Sub

        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
            If _Datatableinstance IsNot Nothing Then
                _parent.AddDataRow(_Datatableinstance, values)
            End If
        End Sub

        Public Sub OnBeginPage()

            ' Same split as PagedReportWriter: the remaining count drops by up to 65535 per page,
            ' and a call with nothing left gives a page size of 0.
            If _listcount >= 65535 Then
                _pageSize = 65535
                _listcount = CType(_listcount - 65535, Int64)
            Else
                _pageSize = CType(_listcount, Int32)
                _listcount = 0
            End If
            _parent.UpdateHost.MarqueeStyle = True
            ' ComposeRecordText receives the connection string and the running page index, which
            ' increments after each call.
            _splitsheet = ComposeRecordText(_connectionstring, _newcount)
            _newcount = _newcount + 1
            _connection = New OleDbConnection(_connectionstring)
            _connection.Open()
            _dataAdapter = New OleDbDataAdapter(ResourceStrings.SelectPrefix & _splitsheet & ResourceStrings.SelectSuffix, _connection)
            _dataset = New DataSet
            ' Filling under PagedNamedTableName gives the table the sheet's columns, which AddRow
            ' values must match by position.
            _dataAdapter.Fill(_dataset, ResourceStrings.PagedNamedTableName)
            _Datatableinstance = _dataset.Tables(0)

            _dataAdapter.InsertCommand = New OleDbCommand(ResourceStrings.InsertPrefix & _splitsheet & ResourceStrings.PagedNamedInsertSuffix, _connection)
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.IdParameter, OleDbType.VarChar, 1024, ResourceStrings.IdColumn)
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ActivityParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.ActivityColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.ErrorTitleParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.ErrorTitleHeader
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.UserParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.UserColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.MessageParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.MessageColumn
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.CreatedDateParameter, OleDbType.VarChar, 1024).SourceColumn = ResourceStrings.CreatedDateHeader
            _dataAdapter.InsertCommand.Parameters.Add(ResourceStrings.DetailsParameter, OleDbType.Date).SourceColumn = ResourceStrings.DetailsColumn
            _parent.UpdateHost.MarqueeStyle = False

        End Sub

        Public Sub OnEnd()

        End Sub


    End Class

#End Region

End Class
End Namespace
