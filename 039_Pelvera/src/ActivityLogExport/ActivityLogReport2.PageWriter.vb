' Splits a row total into pages of at most 65535 rows and writes each page into its own newly
' created table over an OleDb connection. TotalRowCount is set first. Each OnBeginPage takes the
' next page's share of rows, has the owning report create the table, and loads that table into a
' DataSet with a parameterised insert command. AddRow then appends rows to the in-memory table,
' and OnEndPage pushes them to the database and closes the connection. If a page's table cannot be
' created, rows for that page are dropped. PageCounter exposes the same row-count properties and a
' table-creating helper that uses a different SQL suffix.
Imports ExportWizard
Imports Logging

Namespace ActivityLogExport
    Partial Public Class ActivityLogReport2
        Inherits AppHost.ExportTaskBase

        Partial Private Class PageCounter : Implements IDisposable

            ''' <summary>
            ''' Builds the name from PageSheetPrefix, adding the page number from page 1 on, and
            ''' runs a create statement ending in PageTableSqlSuffix through the owner. It returns
            ''' "" if that command reports failure. An exception is only logged, and the name built
            ''' so far is returned.
            ''' </summary>
            Private Function ResolveRowValue(ByVal connString As String, ByVal pageNumber As Integer) As String
                Dim query As String
                Dim sheetName As String = Nothing

                Try
                    sheetName = Strings2.PageSheetPrefix & IIf(pageNumber = 0, "", pageNumber)
                    query = Strings2.CreateTableSqlPrefix & sheetName & Strings2.PageTableSqlSuffix
                    If Not (owner.TryExecuteCommand(connString, query)) Then
                        sheetName = ""
                    End If

                Catch es As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.ReportLogSource, Strings2.CreateSheetErrorText, es.Message)
                End Try

                Return sheetName
            End Function

            Public Property TotalRowCount() As Long
                Get
                    Return remainingRows
                End Get
                Set(ByVal value As Long)
                    remainingRows = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return rowsInPage
                End Get
            End Property

        End Class

        Private Class PageWriter : Implements IDisposable

            ''' <summary>
            ''' The report that runs the create-table commands, supplies AddDataRow and owns the
            ''' status display.
            ''' </summary>
            Private owner As ActivityLogReport2
            Private connectionString As String
            Private isDisposed As Boolean = False
            Private connection As OleDb.OleDbConnection
            Private sheetName As String = Strings2.DefaultSheetName
            ''' <summary>
            ''' Zero-based number of the next page; page 0 uses sheetName as it is, and later pages
            ''' append their number.
            ''' </summary>
            Private pageIndex As Integer = 0
            ''' <summary>
            ''' Rows not yet assigned to a page; each OnBeginPage subtracts the share it takes.
            ''' </summary>
            Private remainingRows As Long
            ''' <summary>
            ''' remainingRows is still 0 when this initialiser runs, so this starts at 0 until
            ''' OnBeginPage sets it.
            ''' </summary>
            Private rowsInPage As Integer = CInt(remainingRows)
            Private tableName As String
            Private pageAdapter As OleDb.OleDbDataAdapter
            ''' <summary>
            ''' In-memory table for the current page; it is Nothing when the page's table could not
            ''' be created, which makes AddRow drop rows.
            ''' </summary>
            Private pageTable As DataTable
            Private pageDataSet As DataSet

            Public Sub New(ByVal ownerReport As ActivityLogReport2, ByVal connString As String)
                owner = ownerReport
                connectionString = connString
            End Sub

            ''' <summary>
            ''' Uses sheetPrefix instead of DefaultSheetName as the base of every page's table name.
            ''' </summary>
            Public Sub New(ByVal ownerReport As ActivityLogReport2, ByVal connString As String, ByVal sheetPrefix As String)
                owner = ownerReport
                connectionString = connString
                sheetName = sheetPrefix
            End Sub

            ''' <summary>
            ''' Only values is used; the row goes into the current page's DataTable and reaches the
            ''' database at OnEndPage.
            ''' </summary>
            Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False)
                If (pageTable IsNot Nothing) Then
                    owner.AddDataRow(pageTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Must run before AddRow for each page. Example: with TotalRowCount 140000, three
            ''' calls give pages of 65535, 65535 and 8930 rows and leave remainingRows at 0; a
            ''' fourth call would give an empty page.
            ''' </summary>
            Public Sub OnBeginPage()

                ' A page takes at most 65535 rows; the last page takes the rows that remain.
                If (remainingRows >= 65535) Then
                    rowsInPage = 65535
                    remainingRows -= 65535
                Else
                    rowsInPage = CInt(remainingRows)
                    remainingRows = 0
                End If

                owner.StatusDisplay.SetBusy(True)

                ' The name is resolved before pageIndex moves on, so the first page gets the
                ' unnumbered name; an empty result means the table could not be created.
                tableName = ResolveSheetName(connectionString, pageIndex)
                pageIndex += 1

                ' Clearing the adapter and table makes AddRow ignore rows and OnEndPage skip the
                ' update; no connection is opened for this page.
                If (tableName = "") Then
                    pageTable = Nothing
                    pageAdapter = Nothing
                    owner.StatusDisplay.SetBusy(False)
                    Return
                End If

                connection = New System.Data.OleDb.OleDbConnection(connectionString)
                connection.Open()

                ' Filling from the new table gives the DataTable that table's columns, so rows
                ' added later match the insert parameters.
                pageAdapter = New System.Data.OleDb.OleDbDataAdapter(Strings2.SelectSqlPrefix & tableName & Strings2.SelectSqlSuffix, connection)

                pageDataSet = New System.Data.DataSet()

                pageAdapter.Fill(pageDataSet, Strings2.ReportTableName)

                pageTable = pageDataSet.Tables(0)

                ' OleDb binds parameters by position, so they must be added in the order the
                ' insert statement lists its placeholders. Each SourceColumn tells Update which
                ' DataTable column feeds that parameter. The last one is sent as a date, and the
                ' rest as text of up to 1024 characters.
                pageAdapter.InsertCommand = New System.Data.OleDb.OleDbCommand(Strings2.InsertSqlPrefix & tableName & Strings2.InsertSqlSuffix, connection)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter1, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn1)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter2, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn2)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter3, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn3)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter4, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn4)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter5, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn5)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter6, OleDb.OleDbType.VarChar, 1024, Strings2.InsertColumn6)
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter7, OleDb.OleDbType.VarChar, 1024).SourceColumn = Strings2.InsertColumn7
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter8, OleDb.OleDbType.VarChar, 1024).SourceColumn = Strings2.InsertColumn8
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter9, OleDb.OleDbType.VarChar, 1024).SourceColumn = Strings2.InsertColumn9
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter10, OleDb.OleDbType.VarChar, 1024).SourceColumn = Strings2.InsertColumn10
                pageAdapter.InsertCommand.Parameters.Add(Strings2.InsertParameter11, OleDb.OleDbType.Date).SourceColumn = Strings2.InsertColumn11

                owner.StatusDisplay.SetBusy(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            ''' <summary>
            ''' Update sends each row added since Fill through the insert command, using the same
            ''' table name that was given to Fill. The connection is then closed and released, so
            ''' the next OnBeginPage opens a fresh one.
            ''' </summary>
            Public Sub OnEndPage()
                owner.StatusDisplay.ShowProgress(Strings2.UpdatingStatusText, 100)
                owner.StatusDisplay.SetBusy(True)

                If (pageAdapter IsNot Nothing) Then
                    pageAdapter.Update(pageDataSet, Strings2.ReportTableName)
                End If

                If (connection IsNot Nothing) Then
                    If (connection.State <> ConnectionState.Closed) Then
                        connection.Close()
                    End If

                    connection.Dispose()
                    connection = Nothing
                End If
            End Sub

            Public Sub OnPrepare()
            End Sub

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return rowsInPage
                End Get
            End Property

            ReadOnly Property _
                ProcessText() As String
                Get
                    Return Strings2.WritingProcessText
                End Get
            End Property

            Public Property TotalRowCount() As Long
                Get
                    Return remainingRows
                End Get
                Set(ByVal value As Long)
                    remainingRows = value
                End Set
            End Property

            ''' <summary>
            ''' isDisposed is set on every call, so later calls do nothing; managed objects are
            ''' released only when disposing is True.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not (Me.isDisposed) Then
                    If (disposing) Then
                        If (pageAdapter IsNot Nothing) Then
                            pageAdapter.Dispose()
                            pageAdapter = Nothing
                        End If

                        If (pageTable IsNot Nothing) Then
                            pageTable.Dispose()
                            pageTable = Nothing
                        End If

                        If (pageDataSet IsNot Nothing) Then
                            pageDataSet.Dispose()
                            pageDataSet = Nothing
                        End If

                        If (connection IsNot Nothing) Then
                            If (connection.State <> ConnectionState.Closed) Then
                                connection.Close()
                            End If

                            connection.Dispose()
                            connection = Nothing
                        End If
                    End If
                End If
                Me.isDisposed = True
            End Sub

#Region " IDisposable Support "

            ' This code added by Visual Basic to correctly implement the disposable pattern.
            Public Sub Dispose() Implements IDisposable.Dispose
                ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
                Dispose(True)
                GC.SuppressFinalize(Me)
            End Sub

#End Region

            ''' <summary>
            ''' Example: with base P, pages 0, 1 and 2 give P, P1 and P2. The create statement runs
            ''' through the owner, and the result is "" if it reports failure. An exception is
            ''' logged, and the name built so far is returned.
            ''' </summary>
            Private Function ResolveSheetName(ByVal connString As String, ByVal pageNumber As Integer) As String
                Dim query As String
                Dim newSheetName As String = Nothing

                Try
                    newSheetName = sheetName & IIf(pageNumber = 0, "", pageNumber)
                    query = Strings2.CreateTableSqlPrefix & newSheetName & Strings2.CreateTableSqlSuffix
                    If Not (owner.TryExecuteCommand(connString, query)) Then
                        newSheetName = ""
                    End If

                Catch es As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.ReportLogSource, Strings2.CreateSheetErrorText, es.Message)
                End Try

                Return newSheetName
            End Function

        End Class
    End Class
End Namespace
