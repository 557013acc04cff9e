' Loads activity records from an OLE DB database opened with a password and streams them page by
' page into a NodeWriter. It also handles the form events that switch grid views, export
' activities and choose between a tree and a flat comment listing. The loader opens one
' connection, reads a row count and an open reader, then drives the writer through OnPrepare,
' repeated OnBeginPage/AddRow/OnEndPage pages and a final OnEnd, reporting progress and honouring
' cancel through processStatusUpdater1. The three view-type handlers share one rule: index 0 of
' the combo shows the Name column and sorts by Title, and any other index shows the Path column
' and sorts by Path. AuditViewIsAvailable uses the activity log XML and the export settings to
' decide whether LoadCommentsByTypeClicks builds a tree view or a flat grid.
Imports System.IO
Imports AdvancedSearchRuleWizard
Imports Logging
Imports ListServices
Imports TreeGrid
Imports ViewControls

Namespace ActivityExport
Partial Public Class ActivityLogView
    Inherits AppCore.TreeWriterBase

    ''' <summary>
    ''' Reads the whole activity table and writes it into e. Setup and paging are in separate Try
    ''' blocks, so a failed connect or query is only logged. In that case dataAvailable stays False
    ''' and tCount stays 0, and the writer still runs its prepare and end steps with a single
    ''' no-data row.
    ''' </summary>
    Private Sub ProcessLevelAccessLoadData(ByVal e As NodeWriter)
        Dim sqlconnection As OleDb.OleDbConnection = Nothing
        Dim dataReader As OleDb.OleDbDataReader = Nothing
        Dim mCommand As OleDb.OleDbCommand = Nothing
        Dim rowStart As Long
        Dim sqlcommand As OleDb.OleDbCommand = Nothing
        Dim builder As System.Text.StringBuilder
        Dim rowCount As Long
        Dim tCount As Long

        Dim dataAvailable As Boolean = False

        Dim password As String = StringResources.DatabasePassword()
        Try
            ' The connection string is built from the database file under ActivityLogPath and the
            ' password. The reader opened below depends on this connection staying open until the
            ' outer Finally.
            builder = New System.Text.StringBuilder(AppCore.SheetReader.GetConnectionString(ActivityLogPath & StringResources.DatabaseFileName(), password))
            sqlconnection = New OleDb.OleDbConnection(builder.ToString())
            sqlconnection.Open()

            tCount = 0

            sqlcommand = New OleDb.OleDbCommand()
            sqlcommand.Connection = sqlconnection
            sqlcommand.CommandText = StringResources.ActivityCountQuery()
            ' The row count comes from a separate scalar query. It sets TotalRowCount and gates
            ' the paging below, so a count of 0 produces the no-data row even if the select would
            ' return rows.
            tCount = Convert.ToInt64(sqlcommand.ExecuteScalar())

            mCommand = New OleDb.OleDbCommand(StringResources.ActivitySelectQuery(), sqlconnection)
            dataReader = mCommand.ExecuteReader()
            dataAvailable = True
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.LoadDataSource(), New Object() {StringResources.ErrorPrefix(), ex.Message})
        Finally
            ' Only the commands are released here. The reader and connection are kept for the
            ' paging loop and closed after OnEnd.
            If sqlcommand IsNot Nothing Then
                sqlcommand.Dispose()
                sqlcommand = Nothing
            End If
            If mCommand IsNot Nothing Then
                mCommand.Dispose()
                mCommand = Nothing
            End If
        End Try
        rowStart = 0
        rowCount = tCount
        Try
            e.TotalRowCount = tCount

            e.OnPrepare()
            processStatusUpdater1.SetProgressVisible(True)
            ' Paging runs only when setup succeeded and the count was positive. Otherwise one row
            ' holding NoDataText is written instead.
            If (dataAvailable And rowCount > 0 And dataReader IsNot Nothing) Then

                ' Section exporters get a column layout that depends on ExportPhysicalFile. Every
                ' other writer gets a fixed eight-column layout that includes the version.
                If TypeOf e Is SectionExporter Then

                    ' Each pass writes one page of at most PageRowCount rows between OnBeginPage
                    ' and OnEndPage. The loop repeats while TotalRowCount stays positive and
                    ' dataAvailable is set; a cancel request or an exception clears the flag.
                    Do While e.TotalRowCount > 0 And dataAvailable

                        Try
                            e.OnBeginPage()
                            rowStart = 0
                            rowCount = e.PageRowCount
                            ' rowStart is tested first, so once a page is full no further record
                            ' is taken from the reader, and the next page continues from the same
                            ' reader position.
                            While rowStart < rowCount AndAlso dataReader.Read()
                                If exportSettings.FileOptions.ExportPhysicalFile Then
                                    ' Physical-file layout has seven columns: Title, ObjectId,
                                    ' Url, Size, Modified, ModifiedBy, Status. Each DBNull becomes
                                    ' an empty string, so the cell shows blank.
                                    e.AddRow(New Object() {IIf(dataReader(StringResources.TitleColumn()) Is DBNull.Value, "", dataReader(StringResources.TitleColumn())),
                                         IIf(dataReader(StringResources.ObjectIdColumn()) Is DBNull.Value, "", dataReader(StringResources.ObjectIdColumn())),
                                            IIf(dataReader(StringResources.UrlColumn()) Is DBNull.Value, "", dataReader(StringResources.UrlColumn())),
                                                IIf(dataReader(StringResources.SizeColumn()) Is DBNull.Value, "", dataReader(StringResources.SizeColumn())),
                                                    IIf(dataReader(StringResources.ModifiedColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedColumn())),
                                                        IIf(dataReader(StringResources.ModifiedByColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedByColumn())),
                                                            IIf(dataReader(StringResources.StatusColumn()) Is DBNull.Value, "", dataReader(StringResources.StatusColumn()))},
                                                                False, False, False, 2, False)
                                Else
                                    ' Without physical export there are six columns, with Url
                                    ' first, then Title, and no ObjectId.
                                    e.AddRow(New Object() {IIf(dataReader(StringResources.UrlColumn()) Is DBNull.Value, "", dataReader(StringResources.UrlColumn())),
                                         IIf(dataReader(StringResources.TitleColumn()) Is DBNull.Value, "", dataReader(StringResources.TitleColumn())),
                                            IIf(dataReader(StringResources.SizeColumn()) Is DBNull.Value, "", dataReader(StringResources.SizeColumn())),
                                                IIf(dataReader(StringResources.ModifiedColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedColumn())),
                                                    IIf(dataReader(StringResources.ModifiedByColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedByColumn())),
                                                        IIf(dataReader(StringResources.StatusColumn()) Is DBNull.Value, "", dataReader(StringResources.StatusColumn()))},
                                                            False, False, False, 2, False)
                                End If
                                rowStart += 1
                                ' Progress is measured per page. rowStart / rowCount is a Double
                                ' division, so 25 rows of a 200-row page gives 12.5, which CInt
                                ' rounds to 12.
                                processStatusUpdater1.UpdateProgress(e.ProcessText, CInt((rowStart / rowCount) * 100))


                                ' Clearing the flag ends the paging loop after this page, Exit Try
                                ' leaves the current page, and the Finally still calls OnEndPage.
                                If (processStatusUpdater1.IsCancelRequested()) Then
                                    dataAvailable = False
                                    Exit Try
                                End If
                            End While

                        Catch ex As Exception
                            ' A read error ends paging for good. It is logged and shown to the
                            ' user over the updater's owner window, and the Finally still closes
                            ' the page.
                            dataAvailable = False
                            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.ReadDataSource(), New Object() {StringResources.ReadErrorPrefix(), ex.Message})
                            MessageBox.Show(CType(processStatusUpdater1.GetOwnerWindow(), IWin32Window), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.[Error])
                        Finally
                            ' OnEndPage runs after every page, including one stopped by an
                            ' exception.
                            e.OnEndPage()
                        End Try
                    Loop
                Else

                    Do While e.TotalRowCount > 0 And dataAvailable
                        Try

                            e.OnBeginPage()
                            rowStart = 0
                            rowCount = e.PageRowCount

                            While rowStart < rowCount AndAlso dataReader.Read()
                                ' Eight columns: Title, ObjectId, Url, Size, Version, Modified,
                                ' ModifiedBy, Status. A DBNull version shows DefaultVersionText
                                ' rather than a blank.
                                e.AddRow(New Object() {IIf(dataReader(StringResources.TitleColumn()) Is DBNull.Value, "", dataReader(StringResources.TitleColumn())),
                                  IIf(dataReader(StringResources.ObjectIdColumn()) Is DBNull.Value, "", dataReader(StringResources.ObjectIdColumn())),
                                     IIf(dataReader(StringResources.UrlColumn()) Is DBNull.Value, "", dataReader(StringResources.UrlColumn())),
                                         IIf(dataReader(StringResources.SizeColumn()) Is DBNull.Value, "", dataReader(StringResources.SizeColumn())),
                                             IIf(dataReader(StringResources.VersionColumn()) Is DBNull.Value, StringResources.DefaultVersionText(), dataReader(StringResources.VersionColumn())),
                                                 IIf(dataReader(StringResources.ModifiedColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedColumn())),
                                                     IIf(dataReader(StringResources.ModifiedByColumn()) Is DBNull.Value, "", dataReader(StringResources.ModifiedByColumn())),
                                                         IIf(dataReader(StringResources.StatusColumn()) Is DBNull.Value, "", dataReader(StringResources.StatusColumn()))},
                                                             False, False, False, 2, False)

                                rowStart += 1
                                processStatusUpdater1.UpdateProgress(e.ProcessText, CInt((rowStart / rowCount) * 100))


                                If (processStatusUpdater1.IsCancelRequested()) Then
                                    dataAvailable = False
                                    Exit Try
                                End If
                            End While

                        Catch ex As Exception
                            dataAvailable = False
                            ' This branch logs read errors under LoadDataSource, whereas the
                            ' section branch uses ReadDataSource.
                            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.LoadDataSource(), New Object() {StringResources.ReadErrorPrefix(), ex.Message})
                            MessageBox.Show(CType(processStatusUpdater1.GetOwnerWindow(), IWin32Window), ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.[Error])
                        Finally
                            e.OnEndPage()
                        End Try

                    Loop
                End If
            Else
                ' Single placeholder row, written when setup failed, the count was 0 or no reader
                ' exists.
                e.AddRow(New Object() {StringResources.NoDataText()}, False, False, False, 2, False)
            End If
            ' Reported as 100 percent whether paging finished, was cancelled or stopped on an
            ' error, because each of those leaves the loop normally.
            processStatusUpdater1.UpdateProgress(StringResources.ProcessingCompletedText(), 100)
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.LoadDataSource(), New Object() {StringResources.ReadErrorPrefix(), ex.Message})
        Finally
            ' OnEnd is called on every path, including a failed setup, before the reader and
            ' connection are released.
            e.OnEnd()
            If dataReader IsNot Nothing Then
                If Not dataReader.IsClosed Then
                    dataReader.Close()
                End If
                dataReader = Nothing
            End If
            If sqlconnection IsNot Nothing Then
                If sqlconnection.State <> System.Data.ConnectionState.Closed Then
                    sqlconnection.Close()
                End If
                sqlconnection.Dispose()
                sqlconnection = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box shows the range panel and reloads the activity log. Unchecking only hides
    ''' the panel and does not reload.
    ''' </summary>
    Private Sub DataProcessingRangeSelectedChanged(ByVal sender As Object, ByVal e As EventArgs)
        If cbDataProcessingRange.Checked = True Then
            pnlDataProcessingRange.Visible = True
            LoadActivityLog()
        Else
            pnlDataProcessingRange.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Index 0 of cmbViewType is the column view. The Columns.Count test skips the change while the
    ''' grid has no columns yet. A missing named column or a failed cast is caught and logged.
    ''' </summary>
    Private Sub ViewTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim dataGrid As DataGridView = CType(CType(ViewArea, ContentViewPanel).ContentView, DataGridView)
            Dim isColumnView As Boolean = cmbViewType.SelectedIndex = 0


            If dataGrid.Columns.Count > 0 Then
                If (isColumnView) Then
                    dataGrid.Columns(StringResources.PathColumn()).Visible = False
                    dataGrid.Columns(StringResources.NameColumn()).Visible = True
                    dataGrid.Sort(dataGrid.Columns(StringResources.TitleColumn()), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    dataGrid.Columns(StringResources.PathColumn()).Visible = True
                    dataGrid.Columns(StringResources.NameColumn()).Visible = False
                    dataGrid.Sort(dataGrid.Columns(StringResources.PathColumn()), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.ViewTypeSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same column/path switch as ViewTypeChanged to the same grid and combo, even when
    ''' the grid has no columns. Any exception, such as one from a column that does not exist, is
    ''' logged under the comments source.
    ''' </summary>
    Private Sub CommentsViewTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dataGrid As DataGridView = CType(CType(ViewArea, ContentViewPanel).ContentView, DataGridView)
            Dim isColumnView As Boolean = cmbViewType.SelectedIndex = 0

            If (isColumnView) Then
                dataGrid.Columns(StringResources.PathColumn()).Visible = False
                dataGrid.Columns(StringResources.NameColumn()).Visible = True
                dataGrid.Sort(dataGrid.Columns(StringResources.TitleColumn()), System.ComponentModel.ListSortDirection.Ascending)
            Else
                dataGrid.Columns(StringResources.PathColumn()).Visible = True
                dataGrid.Columns(StringResources.NameColumn()).Visible = False
                dataGrid.Sort(dataGrid.Columns(StringResources.PathColumn()), System.ComponentModel.ListSortDirection.Ascending)
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.CommentsViewTypeSource(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the column/path switch to the add-more-comments grid, driven by its own combo, and
    ''' logs failures under its own source.
    ''' </summary>
    Private Sub AddMoreCommentsViewTypeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim dataGrid As DataGridView = CType(CType(cvwAddMoreComments, ContentViewPanel).ContentView, DataGridView)
            Dim isColumnView As Boolean = cmbAddMoreCommentsViewType.SelectedIndex = 0


            If dataGrid.Columns.Count > 0 Then
                If (isColumnView And dataGrid.Columns.Count > 0) Then
                    dataGrid.Columns(StringResources.PathColumn()).Visible = False
                    dataGrid.Columns(StringResources.NameColumn()).Visible = True
                    dataGrid.Sort(dataGrid.Columns(StringResources.TitleColumn()), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    dataGrid.Columns(StringResources.PathColumn()).Visible = True
                    dataGrid.Columns(StringResources.NameColumn()).Visible = False
                    dataGrid.Sort(dataGrid.Columns(StringResources.PathColumn()), System.ComponentModel.ListSortDirection.Ascending)
                End If
            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.AddMoreCommentsViewTypeSource(), ex.Message)
        End Try
    End Sub

    Private Sub ExportActivities(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The export reads from the add-more-comments grid, not the main view area, and writes
        ' under ExportSheetName.
        Dim config As New GridRowWriter(Me, CType(CType(cvwAddMoreComments, ContentViewPanel).ContentView, DataGridView), StringResources.ExportSheetName())
        ExportPermissionActivities(config, chkIncludeDeleted.Checked, chkIncludeFileSystemObjects.Checked)
    End Sub

    ''' <summary>
    ''' Returns True only when the activity log XML exists, its activity table has at least one row
    ''' with a non-empty LogObjectId, and the export settings ask for physical files. Any other
    ''' outcome, including a read error, gives False.
    ''' </summary>
    Private Function AuditViewIsAvailable() As Boolean

        Dim dataAvailable As Boolean = False
        Dim fileName As String
        Dim physicalExport As Boolean = False
        fileName = String.Concat(ActivityLogPath, StringResources.ActivityLogFileName())

        Try
            ' Only this client's ValuesDataSet is used here, as the target of ReadXml.
            Dim database As New ListDataClient("", "", "", Nothing, False, False, "")

            If File.Exists(fileName) Then

                database.ValuesDataSet().ReadXml(fileName)

                ' If the XML has no table of this name, dt is Nothing and the loop below throws.
                ' The Catch logs it and dataAvailable stays False.
                Dim dt As DataTable = database.ValuesDataSet().Tables(StringResources.ActivityTableName())

                For Each dr As DataRow In dt.Rows
                    If Not String.IsNullOrEmpty(dr(StringResources.LogObjectIdColumn()).ToString) Then
                        dataAvailable = True
                    End If
                Next

                If dt IsNot Nothing Then
                    dt.Dispose()
                End If

                ' Read only inside the file check, so a missing log file leaves physicalExport
                ' False.
                physicalExport = exportSettings.FileOptions.ExportPhysicalFile

            End If
        Catch ex As Exception
            LogProvider.GetInstance().WriteToLog(StringResources.ProductName(), StringResources.AuditCacheSource(), ex.Message)
        End Try

        If dataAvailable = False OrElse physicalExport = False Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub LoadCommentsByTypeClicks(ByVal sender As Object, ByVal e As EventArgs)
        Dim fileName As String = String.Concat(ActivityLogPath, StringResources.ActivityCacheFileName())

        ' Cleared before either listing is built.
        dtCommentible = Nothing

        ' Both the cache file and AuditViewIsAvailable must hold for the tree listing grouped by
        ' type. Otherwise the flat grid listing by object is used, with the same four checkbox
        ' options.
        If File.Exists(fileName) AndAlso AuditViewIsAvailable() Then
            Dim p As New GridRowWriter(Me, CType(CType(ViewArea, ContentViewPanel).ContentTreeView, TreeGridView), StringResources.ModuleName(), True)
            LoadCommentsByTypeSettings(p, chkShowViewPermissions.Checked, chkShowObjects.Checked, chkShowSystemFolders.Checked, chkShowThumbnails.Checked)
        Else
            Dim p As New GridRowWriter(Me, CType(CType(ViewArea, ContentViewPanel).ContentView, DataGridView), StringResources.ModuleName())
            LoadCommentsByObjectSettings(p, chkShowViewPermissions.Checked, chkShowObjects.Checked, chkShowSystemFolders.Checked, chkShowThumbnails.Checked)
        End If
    End Sub

End Class
End Namespace
