' Row writers for the activity log report. LibraryDataTable and CommonBatchLibraryDataTable need
' OnPrepare to run before AddRow: OnPrepare opens a connection and creates the DataTable, and rows
' added earlier are dropped. Added rows stay buffered in memory until OnEndPage pushes them to the
' database through the adapter's insert command. Each database writer holds its connection,
' adapter and DataSet until Dispose. ExportGridTarget instead forwards rows to a grid on the form.
Imports System.Data.OleDb
Imports ExportWizard

Namespace ActivityLogExport
Partial Public Class ActivityLogReport : Inherits AppHost.ExportTaskBase

    ''' <summary>
    ''' Sends rows to a grid on the form rather than to a database. A single counter serves as both
    ''' the total and the page row count.
    ''' </summary>
    Private Class ExportGridTarget
        Public Sub New(ByVal form As ActivityLogReport, ByVal grid As DataGridView, ByVal text As String)
            Me._Form = form
            Me._Grid = grid
            Me._ProcessText = text
        End Sub

        Public Sub AddRow(ByVal values() As Object, _
                          Optional ByVal isHeader As Boolean = False, _
                          Optional ByVal isLinkRow As Boolean = False, _
                          Optional ByVal isError As Boolean = False, _
                          Optional ByVal message As String = "")
            ' Link rows are added highlighted through the form with the fixed arguments True and
            ' 2. All other rows go through AddFormattedRow, top-left aligned, carrying the header
            ' flag and message.
            If isLinkRow Then
                Me._Form.AddHighlightedRow(Me._Grid, values, True, 2)
            Else
                Me._Form.AddFormattedRow(Me._Grid, values, isHeader, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, message)
            End If
        End Sub

        Public Sub OnBeginPage()
        End Sub

        Public Sub OnEnd()
            AppHost.GridHelper.EndUpdate(IntPtr.Zero)
        End Sub

        Public Sub OnEndPage()
            ' Clears the shared counter, so TotalRowCount also reads 0 after a page ends.
            Me._RowCount = 0L
        End Sub

        Public ReadOnly Property ProcessText As String
            Get
                Return Me._ProcessText
            End Get
        End Property

        Public Property TotalRowCount As Long
            Get
                Return Me._RowCount
            End Get
            Set(ByVal value As Long)
                Me._RowCount = value
            End Set
        End Property

        Public ReadOnly Property PageRowCount As Long
            Get
                Return Me._RowCount
            End Get
        End Property

        Private _Grid As DataGridView = Nothing
        Private _Form As ActivityLogReport
        Private _ProcessText As String
        Private _RowCount As Long
    End Class

    ''' <summary>
    ''' Buffers rows in a DataTable shaped by the library SELECT and inserts them in OnEndPage.
    ''' Until OnPrepare runs, _Table is Nothing, so AddRow discards rows. OnEndPage needs the
    ''' adapter that OnPrepare creates.
    ''' </summary>
    Private Class LibraryDataTable : Implements IDisposable, ReportBuilder
        Public Sub New(ByVal form As ActivityLogReport, ByVal sqlConnectionString As String)
            Me._Form = form
            Me._SqlConnectionString = sqlConnectionString
        End Sub

#Region " ReportBuilder Implementation "
        Public Sub AddRow(ByVal values() As Object, _
                          Optional ByVal isHeader As Boolean = False, _
                          Optional ByVal isLinkRow As Boolean = False, _
                          Optional ByVal isError As Boolean = False, _
                          Optional ByVal message As String = "") _
                       Implements ReportBuilder.AddRow
            If Me._Table Is Nothing Then Return
            Me._Form.XPlicaAddRowToDataTable(Me._Table, values)
        End Sub

        Public Sub OnBeginPage() Implements ReportBuilder.OnBeginPage
            ' Marks progress as not complete when a page starts; OnEndPage sets it complete again.
            Me._Form.ProgressReporter.SetCompleted(False)
        End Sub

        Public Sub OnEnd() Implements ReportBuilder.OnEnd
        End Sub

        Public Sub OnEndPage() Implements ReportBuilder.OnEndPage
            Me._Form.ProgressReporter.ReportProgress(Strings2.CreatingLibraryTableStatus(), 100)
            Me._Form.ProgressReporter.SetCompleted(True)
            ' Update sends only rows in the Added state through InsertCommand. Rows loaded by Fill
            ' are Unchanged, so they are not inserted again. The table name must match the one
            ' used in Fill.
            LibraryAdapter.Update(Me._sd, Strings2.LibraryTableName())
        End Sub

        Public Sub OnPrepare() Implements ReportBuilder.OnPrepare
            ' Opens a connection of its own from the string InsertRecordForMigrationDB passes in,
            ' separate from that method's command connection.
            Me._sqlConnection = New OleDbConnection(Me._SqlConnectionString)
            Me._sqlConnection.Open()
            LibraryAdapter = New OleDbDataAdapter(Strings2.LibrarySelectSql(), Me._sqlConnection)
            Me._sd = New DataSet()
            ' Fill gives the DataTable the SELECT's columns and any existing rows, so the
            ' positional values passed to AddRow must follow that column order.
            LibraryAdapter.Fill(Me._sd, Strings2.LibraryTableName())
            Me._Table = Me._sd.Tables(0)
            ' OleDb binds parameters by position, so these Add calls must stay in the order of the
            ' placeholders in the insert SQL. Each maps a nullable 1024-character VarChar to a
            ' source column of the DataTable.
            LibraryAdapter.InsertCommand = New OleDbCommand(Strings2.LibraryInsertSql(), Me._sqlConnection)
            LibraryAdapter.InsertCommand.Parameters.Add(Strings2.GuidParameterName(), OleDbType.VarChar, 1024, Strings2.IdColumnName()).IsNullable = True
            LibraryAdapter.InsertCommand.Parameters.Add(Strings2.LibraryUrlParameterName(), OleDbType.VarChar, 1024, Strings2.LibraryUrlColumnName()).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText As String Implements ReportBuilder.ProcessText
            Get
                Return Strings2.LibraryProcessText()
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Releases the adapter, connection, DataTable and DataSet once; later calls find
        ''' _disposedValue set and do nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    If LibraryAdapter IsNot Nothing Then
                        LibraryAdapter.Dispose()
                        LibraryAdapter = Nothing
                    End If
                    If Me._sqlConnection IsNot Nothing Then
                        If Me._sqlConnection.State <> ConnectionState.Closed Then
                            Me._sqlConnection.Close()
                        End If
                        Me._sqlConnection.Dispose()
                        Me._sqlConnection = Nothing
                    End If
                    If Me._Table IsNot Nothing Then
                        Me._Table.Dispose()
                        Me._Table = Nothing
                    End If
                    If Me._sd IsNot Nothing Then
                        Me._sd.Dispose()
                        Me._sd = Nothing
                    End If
                End If
            End If
            Me._disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Row counts are not tracked: the getter returns 0 and the setter ignores its value.
        ''' </summary>
        Public Property TotalRowCount As Long Implements ReportBuilder.TotalRowCount
            Get
                Return 0
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount As Long Implements ReportBuilder.PageRowCount
            Get
                Return 0
            End Get
        End Property

        Private LibraryAdapter As OleDbDataAdapter
        Private _sd As DataSet
        Private _Table As DataTable
        Private _sqlConnection As OleDbConnection
        Private _disposedValue As Boolean = False        ' To detect redundant calls
        Private _Form As ActivityLogReport
        Private _SqlConnectionString As String
    End Class

    ''' <summary>
    ''' Uses the same buffering as LibraryDataTable, but the target table name is configurable and
    ''' the insert writes four columns.
    ''' </summary>
    Private Class CommonBatchLibraryDataTable : Implements IDisposable, ReportBuilder
        Public Sub New(ByVal form As ActivityLogReport, ByVal sqlConnectionString As String)
            Me._Form = form
            Me._SqlConnectionString = sqlConnectionString
            ' Default table name when none is given. InsertRecordForMigrationDB uses it for
            ' BuildReport and passes Strings2.BatchTableName() for BuildComparisonReport.
            Me._LibraryDBName = Strings2.DefaultBatchLibraryTableName()
        End Sub

        Public Sub New(ByVal form As ActivityLogReport, ByVal sqlConnectionString As String, ByVal libraryBatchDBName As String)
            Me._Form = form
            Me._SqlConnectionString = sqlConnectionString
            Me._LibraryDBName = libraryBatchDBName
        End Sub

#Region " ReportBuilder Implementation "
        Public Sub AddRow(ByVal values() As Object, _
                          Optional ByVal isHeader As Boolean = False, _
                          Optional ByVal isLinkRow As Boolean = False, _
                          Optional ByVal isError As Boolean = False, _
                          Optional ByVal message As String = "") _
                       Implements ReportBuilder.AddRow
            If Me._Table Is Nothing Then Return
            Me._Form.XPlicaAddRowToDataTable(Me._Table, values)
        End Sub

        Public Sub OnBeginPage() Implements ReportBuilder.OnBeginPage
            Me._Form.ProgressReporter.SetCompleted(False)
        End Sub

        Public Sub OnEnd() Implements ReportBuilder.OnEnd
        End Sub

        Public Sub OnEndPage() Implements ReportBuilder.OnEndPage
            Me._Form.ProgressReporter.ReportProgress(Strings2.CreatingBatchLibraryTableStatus(), 100)
            Me._Form.ProgressReporter.SetCompleted(True)
            ' Uses the same DataSet table name as the Fill call in OnPrepare, since Update finds
            ' the table by that name.
            CommanLibraryAdapter.Update(Me._sd, Strings2.BatchLibraryDataSetName())
        End Sub

        Public Sub OnPrepare() Implements ReportBuilder.OnPrepare
            Me._sqlConnection = New OleDbConnection(Me._SqlConnectionString)
            Me._sqlConnection.Open()
            ' The table name is concatenated between fixed SQL fragments for both the SELECT and
            ' the INSERT. _LibraryDBName must therefore be a bare table name that those fragments
            ' accept.
            CommanLibraryAdapter = New OleDbDataAdapter(String.Concat(Strings2.BatchLibrarySelectStart(), Me._LibraryDBName, Strings2.BatchLibrarySelectEnd()), Me._sqlConnection)
            Me._sd = New DataSet
            CommanLibraryAdapter.Fill(Me._sd, Strings2.BatchLibraryDataSetName())
            Me._Table = Me._sd.Tables(0)
            CommanLibraryAdapter.InsertCommand = New OleDbCommand(String.Concat(Strings2.BatchLibraryInsertStart(), Me._LibraryDBName, Strings2.BatchLibraryInsertEnd()), Me._sqlConnection)
            ' These four positional parameters must stay in the order of the insert SQL's
            ' placeholders.
            CommanLibraryAdapter.InsertCommand.Parameters.Add(Strings2.GuidParameterName(), OleDbType.VarChar, 1024, Strings2.IdColumnName()).IsNullable = True
            CommanLibraryAdapter.InsertCommand.Parameters.Add(Strings2.SourceUrlParameterName(), OleDbType.VarChar, 1024, Strings2.SourceUrlColumnName()).IsNullable = True
            CommanLibraryAdapter.InsertCommand.Parameters.Add(Strings2.SourceExportPathParameterName(), OleDbType.VarChar, 1024, Strings2.SourceExportPathColumnName()).IsNullable = True
            CommanLibraryAdapter.InsertCommand.Parameters.Add(Strings2.TargetUrlParameterName(), OleDbType.VarChar, 1024, Strings2.TargetUrlColumnName()).IsNullable = True
        End Sub

        Public ReadOnly Property ProcessText As String Implements ReportBuilder.ProcessText
            Get
                Return Strings2.BatchLibraryProcessText()
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Same one-time release as LibraryDataTable: adapter, then connection, DataTable and
        ''' DataSet.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me._disposedValue Then
                If disposing Then
                    If CommanLibraryAdapter IsNot Nothing Then
                        CommanLibraryAdapter.Dispose()
                        CommanLibraryAdapter = Nothing
                    End If
                    If Me._sqlConnection IsNot Nothing Then
                        If Me._sqlConnection.State <> ConnectionState.Closed Then
                            Me._sqlConnection.Close()
                        End If
                        Me._sqlConnection.Dispose()
                        Me._sqlConnection = Nothing
                    End If
                    If Me._Table IsNot Nothing Then
                        Me._Table.Dispose()
                        Me._Table = Nothing
                    End If
                    If Me._sd IsNot Nothing Then
                        Me._sd.Dispose()
                        Me._sd = Nothing
                    End If
                End If
            End If
            Me._disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        ''' <summary>
        ''' Counts are not tracked here either: the getter returns 0 and the setter ignores its
        ''' value.
        ''' </summary>
        Public Property TotalRowCount As Long Implements ReportBuilder.TotalRowCount
            Get
                Return 0
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount As Long Implements ReportBuilder.PageRowCount
            Get
                Return 0
            End Get
        End Property

        Private CommanLibraryAdapter As OleDbDataAdapter
        Private _sd As DataSet
        Private _Table As DataTable
        Private _sqlConnection As OleDbConnection
        Private _disposedValue As Boolean = False        ' To detect redundant calls
        Private _Form As ActivityLogReport
        Private _SqlConnectionString As String
        Private _LibraryDBName As String
    End Class

    Partial Private Class PageWriter : Implements IDisposable, ReportBuilder
        ''' <summary>
        ''' Rows arriving while _Table is unset are skipped rather than raising an error.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, _
                          Optional ByVal isHeader As Boolean = False, _
                          Optional ByVal isLinkRow As Boolean = False, _
                          Optional ByVal isError As Boolean = False, _
                          Optional ByVal message As String = "") _
                       Implements ReportBuilder.AddRow
            If Me._Table IsNot Nothing Then
                Me._Form.XPlicaAddRowToDataTable(Me._Table, values)
            End If
        End Sub
    End Class

End Class
End Namespace
