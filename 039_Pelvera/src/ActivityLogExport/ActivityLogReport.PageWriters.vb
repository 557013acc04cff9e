' Writes report rows into existing tables of an OLE DB database, one table per page of at most
' 65,535 rows, through four nested writers that differ in table prefix, table name, insert text
' and bound columns. Each writer runs in order: TotalRowCount is set, then each page calls
' OnBeginPage, then AddRow where present, then OnEndPage, and Dispose comes last. OnBeginPage
' takes the page's share of the remaining count, finds the numbered table, opens a connection and
' loads it into a DataSet. OnEndPage inserts the added rows through the adapter and closes the
' connection.
Imports System.Data.OleDb
Imports ExportWizard
Imports Logging

Namespace ActivityLogExport
    Partial Public Class ActivityLogReport
        Inherits AppHost.ExportTaskBase

        ''' <summary>
        ''' Page writer for the user-column table set, with a fixed prefix from Strings2. Unlike the
        ''' other three writers it has no AddRow member, so its own methods only open, save and
        ''' close pages.
        ''' </summary>
        Private Class PageWriter
            Implements IDisposable
            ''' <summary>
            ''' Report that owns this writer; it supplies the Progress display and the TableExists
            ''' check used to pick each page's table.
            ''' </summary>
            Private owner As ActivityLogReport
            Private connectionString As String
            Private AccessConnection As OleDbConnection
            Private DataAdapter As OleDbDataAdapter
            Private DataSet As DataSet
            Private DataTable As DataTable
            ''' <summary>
            ''' Table for the current page as chosen by ResolvePageFileName; it is empty when the
            ''' numbered table was not found.
            ''' </summary>
            Private tableName As String
            ''' <summary>
            ''' Zero-based number of the next page. It starts at 0 and rises by one in each
            ''' OnBeginPage, and it selects the numeric suffix of the page table.
            ''' </summary>
            Private ItemIndex As Integer
            ''' <summary>
            ''' Rows allotted to the current page by OnBeginPage, never more than 65535.
            ''' </summary>
            Private pageRows As Integer
            ''' <summary>
            ''' Rows not yet allotted to any page. TotalRowCount sets it before the first page, and
            ''' each OnBeginPage subtracts that page's share.
            ''' </summary>
            Private totalRows As Long
            ''' <summary>
            ''' Set once Dispose(Boolean) has run, so later calls release nothing twice.
            ''' </summary>
            Private DisposedValue As Boolean = False

            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String)
                owner = reportOwner
                Me.connectionString = connectString
            End Sub

            ''' <summary>
            ''' Splits the remaining count into pages. For example, with TotalRowCount set to
            ''' 150000, the first call gives pageRows 65535 and leaves 84465, the second gives 65535
            ''' and leaves 18930, and the third gives 18930 and leaves 0. It then opens the page
            ''' table and prepares the insert command, so it must run before OnEndPage.
            ''' </summary>
            Public Sub OnBeginPage()
                ' A remainder of exactly 65535 takes this branch and leaves 0, so any further page
                ' gets pageRows 0.
                If (totalRows >= 65535) Then
                    pageRows = 65535
                    totalRows = totalRows - 65535
                Else
                    ' The remainder here is below 65535, so CInt cannot overflow.
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If
                owner.Progress.SetBusy(True)
                ' The name is resolved before ItemIndex is incremented, so the first page uses
                ' index 0 and therefore the unsuffixed table.
                tableName = ResolvePageFileName(connectionString, ItemIndex)
                ItemIndex = ItemIndex + 1
                ' A fresh connection is opened for every page, and OnEndPage closes and disposes
                ' it.
                AccessConnection = New OleDbConnection(connectionString)
                AccessConnection.Open()
                ' Fill loads the table's existing rows and schema. This gives DataTable the
                ' columns that the insert parameters below name as their SourceColumn.
                DataAdapter = New OleDbDataAdapter(Strings2.SelectStart & tableName & Strings2.SelectEnd, AccessConnection)
                DataSet = New DataSet()
                ' The table is filled under this name, and Update in OnEndPage must use the same
                ' name to find the rows to save.
                DataAdapter.Fill(DataSet, Strings2.UserTable)
                ' The DataSet is new, so the filled table is its only table and sits at index 0.
                DataTable = DataSet.Tables(0)
                ' Only an insert command is set, so Update can save only rows in the Added state.
                ' The adapter has no update or delete command for changed or removed rows.
                DataAdapter.InsertCommand = New OleDbCommand(Strings2.InsertStart & tableName & Strings2.InsertEnd, AccessConnection)
                ' OLE DB binds parameters by position, not by name, so the order of these Add
                ' calls must match the placeholder order in the insert text. VarChar values are
                ' sized at 1024.
                DataAdapter.InsertCommand.Parameters.Add(Strings2.NameParameter, OleDbType.VarChar, 1024, Strings2.NameColumn)
                DataAdapter.InsertCommand.Parameters.Add(Strings2.UserNameParameter, OleDbType.VarChar, 1024, Strings2.UserNameColumn)
                DataAdapter.InsertCommand.Parameters.Add(Strings2.UserMailParameter, OleDbType.VarChar, 1024, Strings2.UserMailColumn)
                DataAdapter.InsertCommand.Parameters.Add(Strings2.FirstNameParameter, OleDbType.VarChar, 1024, Strings2.FirstNameColumn)
                DataAdapter.InsertCommand.Parameters.Add(Strings2.LastNameParameter, OleDbType.VarChar, 1024, Strings2.LastNameColumn)
                DataAdapter.InsertCommand.Parameters.Add(Strings2.DomainNameParameter, OleDbType.VarChar, 1024, Strings2.DomainNameColumn)
                ' Adding the parameter and then setting SourceColumn has the same effect as the
                ' four-argument overload used above.
                DataAdapter.InsertCommand.Parameters.Add(Strings2.PasswordParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PasswordColumn
                DataAdapter.InsertCommand.Parameters.Add(Strings2.IsDomainUserParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.IsDomainUserColumn
                ' Id is bound as Double and takes no size argument.
                DataAdapter.InsertCommand.Parameters.Add(Strings2.IdParameter, OleDbType.Double).SourceColumn = Strings2.IdColumn
                DataAdapter.InsertCommand.Parameters.Add(Strings2.PropertiesParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PropertiesColumn
                DataAdapter.InsertCommand.Parameters.Add(Strings2.AccountLockedParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.AccountLockedColumn
                DataAdapter.InsertCommand.Parameters.Add(Strings2.StateParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.StateColumn
                ' LastModified is bound as a Date parameter.
                DataAdapter.InsertCommand.Parameters.Add(Strings2.LastModifiedParameter, OleDbType.Date).SourceColumn = Strings2.LastModifiedColumn
                ' Busy is cleared only after the table is loaded and the command is complete. An
                ' exception above leaves it set.
                owner.Progress.SetBusy(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            ''' <summary>
            ''' Saves the current page and closes its connection. It depends on OnBeginPage having
            ''' created DataAdapter and DataSet. The adapter and DataSet stay alive until the next
            ''' OnBeginPage replaces them or Dispose releases them.
            ''' </summary>
            Public Sub OnEndPage()
                ' The status is shown at 100 while the page is written out.
                owner.Progress.SetStatus(Strings2.SavingText, 100)
                owner.Progress.SetBusy(True)
                ' Update sends each row added since Fill through the insert command. Each
                ' parameter reads its value from the column named by its SourceColumn.
                DataAdapter.Update(DataSet, Strings2.UserTable)
                ' The null check lets this step run after the connection has already been cleared
                ' by Dispose.
                If (AccessConnection Is Nothing = False) Then
                    If (AccessConnection.State <> ConnectionState.Closed) Then
                        AccessConnection.Close()
                    End If
                    AccessConnection.Dispose()
                    AccessConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare()
            End Sub

            Public ReadOnly Property ProcessText() As String
                Get
                End Get
            End Property

            ''' <summary>
            ''' Releases the connection, adapter, table and DataSet at most once, guarded by
            ''' DisposedValue. This writer closes the connection first. When disposing is False,
            ''' nothing is released and only the flag is set.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.DisposedValue Then
                    If disposing Then
                        If (AccessConnection Is Nothing = False) Then
                            If (AccessConnection.State <> ConnectionState.Closed) Then
                                AccessConnection.Close()
                            End If
                            AccessConnection.Dispose()
                            AccessConnection = Nothing
                        End If
                        If (DataAdapter Is Nothing = False) Then
                            DataAdapter.Dispose()
                            DataAdapter = Nothing
                        End If
                        If (DataTable Is Nothing = False) Then
                            DataTable.Dispose()
                            DataTable = Nothing
                        End If
                        If (DataSet Is Nothing = False) Then
                            DataSet.Dispose()
                            DataSet = Nothing
                        End If
                    End If
                End If
                ' The flag is set even on the disposing False path, so a later Dispose(True)
                ' releases nothing.
                Me.DisposedValue = True
            End Sub

            ''' <summary>
            ''' Public entry point of IDisposable; it releases everything and then skips
            ''' finalization.
            ''' </summary>
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                ' SuppressFinalize tells the runtime not to run a finalizer for this instance,
                ' since its resources are already released.
                System.GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' Builds the candidate table name for a page index and asks the owner whether it
            ''' exists. It returns the name when it exists and an empty string when it does not. If
            ''' building the name or the check throws, the error is logged and whatever tableName
            ''' holds at that moment is returned.
            ''' </summary>
            Private Function ResolvePageFileName(ByVal ConnectString As String, ByVal index As Integer) As String
                Dim indexText As String
                Dim tableName As String
                Try
                    ' Index 0 yields the bare prefix. Index 2 yields the prefix followed by "2",
                    ' because IIf returns the Integer as Object and & converts it to text.
                    tableName = Strings2.UserTablePrefix & IIf(index = 0, "", index)
                    ' The existence query is the candidate name wrapped between the start and end
                    ' strings, and it is passed to TableExists.
                    indexText = Strings2.TableQueryStart & tableName & Strings2.UserTableQueryEnd
                    If Not owner.TableExists(ConnectString, indexText) Then
                        tableName = ""
                    End If
                Catch ex As Exception
                    ' The exception is logged rather than rethrown, so OnBeginPage continues with
                    ' the returned name.
                    LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.LogLocation, ex.Message)
                End Try
                Return tableName
            End Function

            ''' <summary>
            ''' Set before the first OnBeginPage. Reading it later returns only the rows not yet
            ''' allotted; in the 150000 example it reads 84465 after the first page.
            ''' </summary>
            Public Property TotalRowCount() As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Row share of the current page. It is stored as Integer and widened to Long here.
            ''' </summary>
            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return pageRows
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Page writer for the property table set. It uses the property prefix, table name and
        ''' insert text, and adds AddRow so rows reach the loaded table.
        ''' </summary>
        Private Class IPagedReportSink
            Implements IDisposable

            Private DisposedValue As Boolean = False
            Private ItemIndex As Integer = 0
            ''' <summary>
            ''' Field initializers run in declaration order, and totalRows is still 0 here, so
            ''' pageRows starts at 0 until OnBeginPage sets it.
            ''' </summary>
            Private pageRows As Integer = CInt(totalRows)
            Private totalRows As Long
            Private owner As ActivityLogReport
            Private connectionString As String
            Private AccessConnection As OleDbConnection
            Private DataAdapter As OleDbDataAdapter
            Private DataSet As DataSet
            Private DataTable As DataTable
            Private tableName As String

            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String)
                owner = reportOwner
                Me.connectionString = connectString
            End Sub

            ''' <summary>
            ''' Hands one row of values to the owner's AddFormattedRow for the current page table.
            ''' The header, link, error and message arguments are accepted but not used here.
            ''' </summary>
            Public Sub AddRow(ByVal values As Object(), Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
                ' Before OnBeginPage has loaded a table, DataTable is Nothing and the row is
                ' dropped without an error.
                If (DataTable Is Nothing = False) Then
                    owner.AddFormattedRow(DataTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Uses the same 65535-row split as the other writers. For example, a remaining 70000
            ''' gives 65535 now and 4465 on the next call.
            ''' </summary>
            Public Sub OnBeginPage()
                If totalRows >= 65535 Then
                    pageRows = 65535
                    totalRows = totalRows - 65535
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If
                owner.Progress.SetBusy(True)
                ' The table is resolved from the pre-increment index, so page one maps to the
                ' unsuffixed table.
                Me.tableName = ResolvePageFileName(connectionString, ItemIndex)
                ItemIndex = ItemIndex + 1
                AccessConnection = New OleDbConnection(connectionString)
                AccessConnection.Open()
                Me.DataAdapter = New OleDbDataAdapter(Strings2.SelectStart & Me.tableName & Strings2.SelectEnd, AccessConnection)
                Me.DataSet = New DataSet()
                ' PropertyTable is the DataSet name that OnEndPage passes to Update.
                Me.DataAdapter.Fill(DataSet, Strings2.PropertyTable)
                DataTable = DataSet.Tables(0)
                ' The insert text ends with PropertyInsertEnd, which PagedReportBuilder also uses.
                ' It must list eight placeholders in the order of the Add calls below.
                Me.DataAdapter.InsertCommand = New OleDbCommand(Strings2.InsertStart & Me.tableName & Strings2.PropertyInsertEnd, AccessConnection)
                ' This parameter order matches PagedReportBuilder's, and OLE DB matches values to
                ' placeholders by this order.
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.NameParameter, OleDbType.VarChar, 1024, Strings2.NameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.FirstNameParameter, OleDbType.VarChar, 1024, Strings2.FirstNameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LcidParameter, OleDbType.VarChar, 1024, Strings2.LcidColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LanguageParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.LanguageColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.DisplayValueParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.DisplayValueColumn
                ' LastModified is bound as Date in this writer.
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LastModifiedParameter, OleDbType.Date).SourceColumn = Strings2.LastModifiedColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.AccountLockedParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.AccountLockedColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.PropertiesParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PropertiesColumn
                owner.Progress.SetBusy(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            ''' <summary>
            ''' Requires an earlier OnBeginPage. It writes the added property rows and then closes
            ''' the page's connection.
            ''' </summary>
            Public Sub OnEndPage()
                owner.Progress.SetStatus(Strings2.SavingText, 100)
                owner.Progress.SetBusy(True)
                ' Only rows added through AddRow since Fill are in the Added state and reach the
                ' insert command.
                Me.DataAdapter.Update(DataSet, Strings2.PropertyTable)
                If (AccessConnection Is Nothing = False) Then
                    If (AccessConnection.State <> ConnectionState.Closed) Then
                        AccessConnection.Close()
                    End If
                    AccessConnection.Dispose()
                    AccessConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare()
            End Sub

            Public ReadOnly Property ProcessText() As String
                Get
                End Get
            End Property

            ''' <summary>
            ''' Same single-run release as the other writers, with the connection closed before the
            ''' adapter and data objects are disposed.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.DisposedValue Then
                    If disposing Then
                        If (AccessConnection Is Nothing = False) Then
                            If (AccessConnection.State <> ConnectionState.Closed) Then
                                AccessConnection.Close()
                            End If
                            AccessConnection.Dispose()
                            AccessConnection = Nothing
                        End If
                        If (Me.DataAdapter Is Nothing = False) Then
                            Me.DataAdapter.Dispose()
                            Me.DataAdapter = Nothing
                        End If
                        If (DataTable Is Nothing = False) Then
                            DataTable.Dispose()
                            DataTable = Nothing
                        End If
                        If (Me.DataSet Is Nothing = False) Then
                            Me.DataSet.Dispose()
                            Me.DataSet = Nothing
                        End If
                    End If
                End If
                Me.DisposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                System.GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' Same lookup as the user writer, but with the property prefix and
            ''' PropertyTableQueryEnd. The result is an empty string when the numbered table does
            ''' not exist.
            ''' </summary>
            Private Function ResolvePageFileName(ByVal ConnectString As String, ByVal index As Integer) As String
                Dim indexText As String
                Dim resolvedName As String
                Try
                    ' For index 0 the name is the bare prefix; for index 1 it is the prefix
                    ' followed by "1".
                    resolvedName = Strings2.PropertyTablePrefix & IIf(index = 0, "", index)
                    indexText = Strings2.TableQueryStart & resolvedName & Strings2.PropertyTableQueryEnd
                    If Not owner.TableExists(ConnectString, indexText) Then
                        resolvedName = ""
                    End If
                Catch ex As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.LogLocation, ex.Message)
                End Try
                Return resolvedName
            End Function

            Public Property TotalRowCount() As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return pageRows
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Page writer for the user list table set, with a table prefix that a constructor can
        ''' override. It binds the user columns without Id, and its Dispose closes the connection
        ''' last.
        ''' </summary>
        Private Class ListPageWriter
            Implements IDisposable

            Private DisposedValue As Boolean = False
            ''' <summary>
            ''' Default prefix. The three-argument constructor replaces it, because field
            ''' initializers run before the constructor body.
            ''' </summary>
            Private tablePrefix As String = Strings2.ListTablePrefix
            Private ItemIndex As Integer = 0
            Private pageRows As Integer = CInt(totalRows)
            Private totalRows As Long
            Private owner As ActivityLogReport
            Private connectionString As String
            Private AccessConnection As OleDbConnection
            Private DataAdapter As OleDbDataAdapter
            Private DataSet As DataSet
            Private DataTable As DataTable
            Private tableName As String

            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String)
                owner = reportOwner
                Me.connectionString = connectString
            End Sub

            ''' <summary>
            ''' Lets the caller direct pages to another numbered table family. For example, passing
            ''' a prefix P makes the pages go to P, P1, P2 and so on.
            ''' </summary>
            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String, ByVal prefix As String)
                owner = reportOwner
                Me.connectionString = connectString
                tablePrefix = prefix
            End Sub

            ''' <summary>
            ''' Appends a row through the owner only once OnBeginPage has loaded a table; before
            ''' that the row is ignored. The header, link, error and message arguments are not used.
            ''' </summary>
            Public Sub AddRow(ByVal values As Object(), Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
                If (DataTable Is Nothing = False) Then
                    owner.AddFormattedRow(DataTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Allots this page's rows, finds the numbered list table, opens a connection, loads
            ''' the table and builds a 12-parameter insert command.
            ''' </summary>
            Public Sub OnBeginPage()
                If totalRows >= 65535 Then
                    pageRows = 65535
                    totalRows = totalRows - 65535
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If
                owner.Progress.SetBusy(True)
                ' ResolveListFileName reads tablePrefix, so a prefix passed to the constructor
                ' also decides which tables are found.
                Me.tableName = ResolveListFileName(connectionString, ItemIndex)
                ItemIndex = ItemIndex + 1
                AccessConnection = New OleDbConnection(connectionString)
                AccessConnection.Open()
                Me.DataAdapter = New OleDbDataAdapter(Strings2.SelectStart & Me.tableName & Strings2.SelectEnd, AccessConnection)
                Me.DataSet = New DataSet()
                ' ListUserTable must match the name that OnEndPage passes to Update.
                Me.DataAdapter.Fill(DataSet, Strings2.ListUserTable)
                DataTable = DataSet.Tables(0)
                ' ListInsertEnd closes the insert text and must hold twelve placeholders in the
                ' order added below.
                Me.DataAdapter.InsertCommand = New OleDbCommand(Strings2.InsertStart & Me.tableName & Strings2.ListInsertEnd, AccessConnection)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.NameParameter, OleDbType.VarChar, 1024, Strings2.NameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.UserNameParameter, OleDbType.VarChar, 1024, Strings2.UserNameColumn)
                ' The parameter is named EmailParameter but reads from UserMailColumn, the same
                ' column that PageWriter's UserMailParameter uses.
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.EmailParameter, OleDbType.VarChar, 1024, Strings2.UserMailColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.FirstNameParameter, OleDbType.VarChar, 1024, Strings2.FirstNameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LastNameParameter, OleDbType.VarChar, 1024, Strings2.LastNameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.DomainNameParameter, OleDbType.VarChar, 1024, Strings2.DomainNameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.PasswordParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PasswordColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.IsDomainUserParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.IsDomainUserColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.PropertiesParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PropertiesColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.AccountLockedParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.AccountLockedColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.StateParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.StateColumn
                ' Last of the twelve bindings, bound as Date. Moving it changes which placeholder
                ' it fills, because binding is by position.
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LastModifiedParameter, OleDbType.Date).SourceColumn = Strings2.LastModifiedColumn
                owner.Progress.SetBusy(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            ''' <summary>
            ''' Saves the page loaded by the last OnBeginPage and releases its connection. It throws
            ''' if OnBeginPage was never called, since DataAdapter is then Nothing.
            ''' </summary>
            Public Sub OnEndPage()
                owner.Progress.SetStatus(Strings2.SavingText, 100)
                owner.Progress.SetBusy(True)
                ' The insert command runs once for each row appended via AddRow since the page was
                ' filled.
                Me.DataAdapter.Update(DataSet, Strings2.ListUserTable)
                If (AccessConnection Is Nothing = False) Then
                    If (AccessConnection.State <> ConnectionState.Closed) Then
                        AccessConnection.Close()
                    End If
                    AccessConnection.Dispose()
                    AccessConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare()
            End Sub

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return pageRows
                End Get
            End Property

            ''' <summary>
            ''' Returns the shared process text from Strings2. The same text is returned regardless
            ''' of page or prefix.
            ''' </summary>
            Public ReadOnly Property ProcessText() As String
                Get
                    Return Strings2.ProcessText
                End Get
            End Property

            ''' <summary>
            ''' Must be set before the first page. Afterwards it reports only the rows still waiting
            ''' for a page.
            ''' </summary>
            Public Property TotalRowCount() As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Runs the release only once. This writer disposes the adapter, DataTable and DataSet
            ''' first and closes the connection last, the reverse of PageWriter and
            ''' IPagedReportSink.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.DisposedValue Then
                    If disposing Then
                        If (Me.DataAdapter Is Nothing = False) Then
                            Me.DataAdapter.Dispose()
                            Me.DataAdapter = Nothing
                        End If
                        If (DataTable Is Nothing = False) Then
                            DataTable.Dispose()
                            DataTable = Nothing
                        End If
                        If (Me.DataSet Is Nothing = False) Then
                            Me.DataSet.Dispose()
                            Me.DataSet = Nothing
                        End If
                        If (AccessConnection Is Nothing = False) Then
                            If (AccessConnection.State <> ConnectionState.Closed) Then
                                AccessConnection.Close()
                            End If
                            AccessConnection.Dispose()
                            AccessConnection = Nothing
                        End If
                    End If
                End If
                Me.DisposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                System.GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' Builds the candidate name from the instance prefix and index and checks it with
            ''' ListTableQueryEnd. It returns an empty string when the table is missing, and on an
            ''' exception it logs the error and returns the candidate name.
            ''' </summary>
            Private Function ResolveListFileName(ByVal ConnectString As String, ByVal index As Integer) As String
                Dim indexText As String
                Dim resolvedName As String
                Try
                    ' With the default prefix, index 0 gives the bare prefix and index 3 gives the
                    ' prefix followed by "3".
                    resolvedName = Me.tablePrefix & IIf(index = 0, "", index)
                    indexText = Strings2.TableQueryStart & resolvedName & Strings2.ListTableQueryEnd
                    If Not owner.TableExists(ConnectString, indexText) Then
                        resolvedName = ""
                    End If
                Catch ex As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.LogLocation, ex.Message)
                End Try
                Return resolvedName
            End Function
        End Class

        ''' <summary>
        ''' Page writer for the totals table set. It uses the same insert ending and parameter order
        ''' as IPagedReportSink, but its default prefix and DataSet name differ.
        ''' </summary>
        Private Class PagedReportBuilder
            Implements IDisposable

            Private DisposedValue As Boolean = False
            ''' <summary>
            ''' Starts as TotalTablePrefix, and the three-argument constructor can replace it.
            ''' </summary>
            Private tablePrefix As String = Strings2.TotalTablePrefix
            Private ItemIndex As Integer = 0
            Private pageRows As Integer = CInt(totalRows)
            Private totalRows As Long
            Private owner As ActivityLogReport
            Private connectionString As String
            Private AccessConnection As OleDbConnection
            Private DataAdapter As OleDbDataAdapter
            Private DataSet As DataSet
            Private DataTable As DataTable
            Private tableName As String

            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String)
                owner = reportOwner
                Me.connectionString = connectString
            End Sub

            Public Sub New(ByVal reportOwner As ActivityLogReport, ByVal connectString As String, ByVal prefix As String)
                owner = reportOwner
                Me.connectionString = connectString
                tablePrefix = prefix
            End Sub

            ''' <summary>
            ''' Forwards the values to the owner's AddFormattedRow while a page table is loaded.
            ''' Otherwise the row is dropped without an error.
            ''' </summary>
            Public Sub AddRow(ByVal values As Object(), Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal message As String = "")
                If (DataTable Is Nothing = False) Then
                    owner.AddFormattedRow(DataTable, values)
                End If
            End Sub

            ''' <summary>
            ''' Allots up to 65535 rows to the page, resolves the totals table for the current index
            ''' and prepares an eight-parameter insert.
            ''' </summary>
            Public Sub OnBeginPage()
                If totalRows >= 65535 Then
                    pageRows = 65535
                    totalRows = totalRows - 65535
                Else
                    pageRows = CInt(totalRows)
                    totalRows = 0
                End If
                owner.Progress.SetBusy(True)
                ' The table is resolved before ItemIndex advances, so the first page uses the
                ' unsuffixed name built from tablePrefix.
                Me.tableName = ResolveTotalFileName(connectionString, ItemIndex)
                ItemIndex = ItemIndex + 1
                AccessConnection = New OleDbConnection(connectionString)
                AccessConnection.Open()
                Me.DataAdapter = New OleDbDataAdapter(Strings2.SelectStart & Me.tableName & Strings2.SelectEnd, AccessConnection)
                Me.DataSet = New DataSet()
                ' PropertyTotalTable is the DataSet name that must match the Update call in
                ' OnEndPage.
                Me.DataAdapter.Fill(DataSet, Strings2.PropertyTotalTable)
                DataTable = DataSet.Tables(0)
                ' The insert text ends with PropertyInsertEnd, the same ending that
                ' IPagedReportSink uses, with the page's own table name in front of it.
                Me.DataAdapter.InsertCommand = New OleDbCommand(Strings2.InsertStart & Me.tableName & Strings2.PropertyInsertEnd, AccessConnection)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.NameParameter, OleDbType.VarChar, 1024, Strings2.NameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.FirstNameParameter, OleDbType.VarChar, 1024, Strings2.FirstNameColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LcidParameter, OleDbType.VarChar, 1024, Strings2.LcidColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LanguageParameter, OleDbType.VarChar, 1024, Strings2.LanguageColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.DisplayValueParameter, OleDbType.VarChar, 1024, Strings2.DisplayValueColumn)
                ' Here LastModified is bound as VarChar of size 1024, unlike the Date binding in
                ' the other writers, so the provider receives this column as text.
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.LastModifiedParameter, OleDbType.VarChar, 1024, Strings2.LastModifiedColumn)
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.AccountLockedParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.AccountLockedColumn
                Me.DataAdapter.InsertCommand.Parameters.Add(Strings2.PropertiesParameter, OleDbType.VarChar, 1024).SourceColumn = Strings2.PropertiesColumn
                owner.Progress.SetBusy(False)
            End Sub

            Public Sub OnEnd()
            End Sub

            ''' <summary>
            ''' Inserts the rows added since OnBeginPage and then closes and disposes the
            ''' connection. The adapter and DataSet are kept until they are replaced or disposed.
            ''' </summary>
            Public Sub OnEndPage()
                owner.Progress.SetStatus(Strings2.SavingText, 100)
                owner.Progress.SetBusy(True)
                ' Update is given the same DataSet name that Fill used, so it finds the rows
                ' appended by AddRow.
                Me.DataAdapter.Update(DataSet, Strings2.PropertyTotalTable)
                If (AccessConnection Is Nothing = False) Then
                    If (AccessConnection.State <> ConnectionState.Closed) Then
                        AccessConnection.Close()
                    End If
                    AccessConnection.Dispose()
                    AccessConnection = Nothing
                End If
            End Sub

            Public Sub OnPrepare()
            End Sub

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return pageRows
                End Get
            End Property

            Public ReadOnly Property ProcessText() As String
                Get
                    Return Strings2.ProcessText
                End Get
            End Property

            Public Property TotalRowCount() As Long
                Get
                    Return totalRows
                End Get
                Set(ByVal value As Long)
                    totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Releases the adapter, DataTable, DataSet and finally the connection at most once.
            ''' With disposing False it only marks the writer as disposed.
            ''' </summary>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                If Not Me.DisposedValue Then
                    If disposing Then
                        If (Me.DataAdapter Is Nothing = False) Then
                            Me.DataAdapter.Dispose()
                            Me.DataAdapter = Nothing
                        End If
                        If (DataTable Is Nothing = False) Then
                            DataTable.Dispose()
                            DataTable = Nothing
                        End If
                        If (Me.DataSet Is Nothing = False) Then
                            Me.DataSet.Dispose()
                            Me.DataSet = Nothing
                        End If
                        If (AccessConnection Is Nothing = False) Then
                            If (AccessConnection.State <> ConnectionState.Closed) Then
                                AccessConnection.Close()
                            End If
                            AccessConnection.Dispose()
                            AccessConnection = Nothing
                        End If
                    End If
                End If
                Me.DisposedValue = True
            End Sub

            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                System.GC.SuppressFinalize(Me)
            End Sub

            ''' <summary>
            ''' Builds the candidate totals table name from the prefix and index and checks it with
            ''' TotalTableQueryEnd. A missing table gives an empty string; an exception is logged
            ''' and the candidate name is returned.
            ''' </summary>
            Private Function ResolveTotalFileName(ByVal ConnectString As String, ByVal index As Integer) As String
                Dim indexText As String
                Dim resolvedName As String
                Try
                    ' Index 0 gives the bare prefix; for later pages the index is appended as
                    ' text, such as the prefix followed by "1".
                    resolvedName = Me.tablePrefix & IIf(index = 0, "", index)
                    indexText = Strings2.TableQueryStart & resolvedName & Strings2.TotalTableQueryEnd
                    If Not owner.TableExists(ConnectString, indexText) Then
                        resolvedName = ""
                    End If
                Catch ex As Exception
                    LogManager.GetLogger().WriteToLog(Strings2.LogSource, Strings2.LogLocation, ex.Message)
                End Try
                Return resolvedName
            End Function
        End Class
    End Class

End Namespace
