' Builds paged query output for the activity log export and feeds it to a sortable list view
' through an adapter. ComposeRecordText forms a name from the temp table name and a row count,
' wraps it in a page query and asks the owning exporter to run it. OnEndPage then reports full
' progress, pushes the page query through the adapter and closes the connection. Row counts are
' exposed to callers. Dispose releases the adapter, stored procedure wrapper, query and
' connection, each only if it is still set.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application
Imports App.FieldMapping

Namespace ActivityLogExport
    Partial Public Class ActivityLogExporter
        Inherits AppUtilities.ExportJobBase

        '''<summary>
        ''' Page Data For Bind the Data into the Listview
        ''' </summary>
        ''' <remarks></remarks>
        Private Class PagedNamedTableWriter
            Implements IDisposable

#Region "Fields"
            Private currentPageRowCount As Long
            Private connection As DBConnection
            Private isDisposed As Boolean
            Private listViewAdapter As SortableListViewAdapter
            Private owner As ActivityLogExporter
            Private pageDataQuery As DBQuery
            Private listViewSP As SortableListViewSP
            Private tempTableName As String
            Private totalRows As Long
#End Region

#Region "Public and Private Methods"

            ''' <summary>
            ''' Has no body, so calling it changes no state.
            ''' </summary>
            Public Sub OnPrepare()

            End Sub

            Public Sub OnEndPage()
                ' Progress is set to 100 and switched to marquee style before the adapter update,
                ' so the bar shows ongoing activity while the list view is refilled.
                owner.ProgressStatus.OnProcessStatusUpdate(FormulaStrings.GetFormattingText(), 100)
                owner.ProgressStatus.MarqueeStyle = True

                'Updates the data
                Me.listViewAdapter.Update(Me.pageDataQuery, FormulaStrings.GetPageCommandText())

                ' The connection is set to Nothing after disposal, so a later Dispose call skips
                ' it instead of closing it again.
                If Me.connection IsNot Nothing Then
                    If connection.State <> ConnectionState.Closed Then
                        connection.Close()
                    End If

                    connection.Dispose()
                    connection = Nothing
                End If
            End Sub

            Public ReadOnly Property ProcessText() As String
                Get
                    Return FormulaStrings.GetRetrievingText()
                End Get
            End Property

            Public ReadOnly Property PageRowCount() As Long
                Get
                    Return Me.currentPageRowCount
                End Get
            End Property

            ''' <summary>
            ''' Gets or Sets the Total Row Count
            ''' </summary>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Property TotalRowCount() As Long
                Get
                    Return Me.totalRows
                End Get
                Set(ByVal value As Long)
                    Me.totalRows = value
                End Set
            End Property

            ''' <summary>
            ''' Releases all resources used by PagedNamedTableWriter
            ''' </summary>
            ''' <remarks></remarks>
            Protected Overridable Sub Dispose(ByVal disposing As Boolean)
                ' isDisposed makes repeated calls do nothing. It is set even when disposing is
                ' False, and in that case no managed resource is released.
                If Not isDisposed Then
                    If disposing Then
                        'Releases the managed resources

                        If Me.listViewAdapter IsNot Nothing Then
                            listViewAdapter.Dispose()
                            listViewAdapter = Nothing
                        End If

                        If Me.listViewSP IsNot Nothing Then
                            listViewSP.Dispose()
                            listViewSP = Nothing
                        End If

                        If Me.pageDataQuery IsNot Nothing Then
                            pageDataQuery.Dispose()
                            pageDataQuery = Nothing
                        End If

                        If Me.connection IsNot Nothing Then
                            If connection.State <> ConnectionState.Closed Then
                                connection.Close()
                            End If

                            connection.Dispose()
                            connection = Nothing
                        End If
                    End If
                End If

                isDisposed = True
            End Sub

            ''' <summary>
            ''' Releases all resources used by PagedNamedTableWriter
            ''' </summary>
            ''' <remarks></remarks>
            Public Sub Dispose() Implements IDisposable.Dispose
                Dispose(True)
                ' Dispose(True) has already released the managed resources, so the finalizer need
                ' not run.
                GC.SuppressFinalize(Me)
            End Sub

            Private Function ComposeRecordText(ByVal sortColumn As String, ByVal rowCount As Integer) As String
                Dim pageQuery As String
                Dim quoteTop As String = Nothing

                Try
                    ' IIf evaluates both branches and returns Object, hence CStr. A row count of
                    ' zero adds nothing: with tempTableName Rows, 50 gives Rows50 and 0 gives
                    ' Rows.
                    quoteTop = CStr(tempTableName & IIf(rowCount = 0, "", rowCount))

                    pageQuery = FormulaStrings.GetPageClauseText() & quoteTop & FormulaStrings.GetFromClauseText()
                    ' The owner runs the query with the sort column. If it reports failure, the
                    ' name is cleared, so callers get an empty string for a failed page.
                    If Not owner.ExecuteCommand(sortColumn, pageQuery) Then
                        quoteTop = ""
                    End If

                Catch ex As Exception
                    ' Exceptions are logged and not rethrown. The return value is then an empty
                    ' string, the same as a failed page.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(FormulaStrings.GetMessageCategory(), FormulaStrings.GetPageId(), ex.Message)
                    quoteTop = ""
                End Try

                ' Callers can treat an empty result as no page produced, whether the command
                ' failed or threw.
                Return quoteTop
            End Function

#End Region
        End Class
    End Class
End Namespace
