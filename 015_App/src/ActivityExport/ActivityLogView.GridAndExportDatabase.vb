' Builds and drives the activity-log tree grid and exports the log into an OleDb database.
' Expanding a tagged node clears its placeholder child and hands the node to StartExport, while
' PopulateRows fills a node from the child items read for the URL in its Tag. AddFolderRow and
' AddLeafRow share the fields m_sSiteUrl, m_sLastChildUrl, m_curlistrow and m_totalrowcount: the
' first call only records the site URL, and later calls add a row only when their URL resolves
' back to that site. Grid helpers marshal column and row changes through Invoke.
' CreateExportDatabase and TryExecuteCommand report through processStatusUpdater1, which
' ShowProgressDialog sets only while its status window runs.
Imports System.IO
Imports System.Text
Imports System.Data.OleDb
Imports Pelvera.SPListX
Imports AppCore
Imports TreeGrid
Imports AdvancedSearchRuleWizard

Namespace ActivityExport
Partial Public Class ActivityLogView
    Inherits TreeWriterBase

#Region "GridView"

    ''' <summary>
    ''' Compares value, ignoring case, against six prefixes from StringResources and returns True on
    ''' the first match. If value is Nothing, StartsWith throws NullReferenceException; that is
    ''' logged and the function returns False.
    ''' </summary>
    Private Function MatchesKnownPrefix(ByVal value As String) As Boolean

        Dim isLink As Boolean = False
        Try
            If value.StartsWith(StringResources.LinkPrefix1(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            ElseIf value.StartsWith(StringResources.LinkPrefix2(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            ElseIf value.StartsWith(StringResources.LinkPrefix3(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            ElseIf value.StartsWith(StringResources.LinkPrefix4(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            ElseIf value.StartsWith(StringResources.LinkPrefix5(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            ElseIf value.StartsWith(StringResources.LinkPrefix6(), StringComparison.InvariantCultureIgnoreCase) Then
                isLink = True
                Return isLink
            End If
            isLink = False
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.ActivityViewLogSource(), StringResources.MatchPrefixError(), ex.Message)
        End Try
        Return isLink
    End Function

    ''' <summary>
    ''' Loads a node's children once, from the URL held in its Tag. Each item is a string array:
    ''' index 11 is the level, 12 the child URL, 13 a has-children flag and 8 the value tested for a
    ''' known prefix. Level above 0 gives a bold, expandable node. Level 0 or below gives a leaf
    ''' row, added only when its prefix matches.
    ''' </summary>
    Private Sub PopulateRows(ByVal currentRow As TreeGridNode)

        If Not currentRow.Tag Is Nothing Then

            Dim childRow As TreeGridNode = Nothing
            Try
                ' All child folder rows added in this call share this one bold Font.
                Dim levelBoldFont As New Font(currentRow.DefaultCellStyle.Font, FontStyle.Bold)
                Dim parentUrl As String = currentRow.Tag.ToString()
                ' Removes the placeholder child (and any earlier rows) before the real children
                ' are added.
                currentRow.Nodes().Clear()
                For Each levelItem As String() In ActivityLogReader.ReadChildItems(parentUrl)
                    ' Convert.ToInt32 throws on a non-numeric level. The Catch then ends the loop,
                    ' and rows added before that item stay in the grid.
                    Dim level As Object = Convert.ToInt32(levelItem(11))
                    If level > 0 Then
                        childRow = currentRow.Nodes().Add(CType(levelItem, Object()))
                        childRow.Tag = levelItem(12)
                        childRow.DefaultCellStyle.Font = levelBoldFont
                        ' When the flag column equals ChildFlagValue, a single placeholder child
                        ' is added so the tree shows an expand glyph. OnNodeExpanding clears it
                        ' again before loading the real children.
                        If (String.Equals(StringResources.ChildFlagValue(), levelItem(13), StringComparison.InvariantCultureIgnoreCase)) Then
                            childRow.Nodes().Add(StringResources.PlaceholderCellText())
                        End If
                    Else
                        If (Me.MatchesKnownPrefix(levelItem(8))) Then
                            ' A Tag of Nothing marks the leaf as already loaded, so expanding it
                            ' never triggers a load.
                            currentRow.Nodes().Add(CType(levelItem, Object())).Tag = Nothing
                        End If
                    End If
                Next
            Catch ex As Exception
                Logging.LogProvider.GetInstance().WriteToLog(StringResources.ActivityViewLogSource(), StringResources.PopulateRowsError(), ex.Message)
            End Try
        End If
        ' Runs even after an exception or when Tag was already Nothing, so a node is never loaded
        ' a second time by a later expand.
        currentRow.Tag = Nothing
    End Sub

    Private Sub AddFolderRow(ByVal dgv As TreeGridNode, _
                         ByVal childdetail() As Object, _
                         ByVal bAddRibbon As Boolean, _
                        ByVal totalsubwebs As Integer, _
                        ByVal islastitem As Boolean, _
                        ByVal level As Short)
        ' Removes UrlMarker and trailing whitespace in place, so the caller's array is changed as
        ' well.
        childdetail(0) = childdetail(0).ToString().Replace(StringResources.UrlMarker(), "").TrimEnd()
        Dim lastRowUlr As String = String.Empty
        If Not String.IsNullOrEmpty(Me.m_sSiteUrl) Then
            Dim toCheckUrl As String = childdetail(0).ToString()
            Dim index As Integer = 0
            If level = 1 Then
                toCheckUrl = childdetail(0).ToString()
            Else
                ' A URL with no "/" makes LastIndexOf return -1, so Substring throws
                ' ArgumentOutOfRangeException. Nothing in this method catches it.
                index = toCheckUrl.LastIndexOf("/"c)
                toCheckUrl = toCheckUrl.Substring(0, index)
            End If

            ' In last-child mode, a URL that does not match is cut back one more segment, or two
            ' at level 0, before the site comparison.
            If String.Equals(Me.m_sLastChildUrl, StringResources.LastChildMarker()) Then
                If Not String.Equals(Me.m_sSiteUrl, toCheckUrl) Then
                    index = toCheckUrl.LastIndexOf("/"c)
                    toCheckUrl = toCheckUrl.Substring(0, index)
                    If level = 0 Then
                        index = toCheckUrl.LastIndexOf("/"c)
                        toCheckUrl = toCheckUrl.Substring(0, index)
                    End If
                End If
            End If

            If String.Equals(Me.m_sSiteUrl, toCheckUrl) Then
                index = (childdetail(0)).ToString().LastIndexOf("/"c)
                If level = 0 Then
                    ' Level-0 rows are kept only when column 5 contains m_uniquerecordtext. With
                    ' no m_lastlistitemurl, the row becomes a new counted top-level list row.
                    ' Otherwise it is nested, uncounted, under the current list row.
                    If childdetail(5).ToString().Contains(Me.m_uniquerecordtext.ToString()) Then
                        If String.IsNullOrEmpty(Me.m_lastlistitemurl) Then
                            Me.m_curlistrow = dgv.Nodes().Add(childdetail)
                            Me.m_curlistrow.ImageIndex = 5
                            Me.m_totalrowcount += 1
                        Else
                            If Not Me.m_curlistrow Is Nothing AndAlso level = 0 Then
                                Me.m_curlistrow.Nodes().Add(childdetail)
                            End If
                        End If
                    End If
                ElseIf level = 1 Then
                    ' A level-1 row needs both m_uniquerecordtext and m_lastlistitemurl. It
                    ' becomes m_curlistrow, so the level-0 rows that follow nest beneath it.
                    If Not String.IsNullOrEmpty(Me.m_uniquerecordtext) AndAlso Not String.IsNullOrEmpty(Me.m_lastlistitemurl) Then
                        childdetail(0) = childdetail(0).ToString().TrimEnd("/"c)
                        Me.m_curlistrow = dgv.Nodes().Add(childdetail)
                        Dim boldFont As New Font(dgv.DefaultCellStyle.Font, FontStyle.Bold)
                        Me.m_curlistrow.DefaultCellStyle.Font = boldFont
                        Me.m_curlistrow.ImageIndex = 5
                        Me.m_totalrowcount += 1
                    End If
                End If
            End If
        Else
            Me.m_sSiteUrl = childdetail(0).ToString().TrimEnd("/"c)
        End If
        ' Recorded on every call, including the first call and calls whose row was not added.
        Me.m_sLastAddedUrl = CStr(childdetail(0))
    End Sub

    ''' <summary>
    ''' Uses the same site matching as AddFolderRow, but always drops the last URL segment first. A
    ''' level-0 match adds a plain row directly under dgv and counts it. Any other level adds an
    ''' uncounted bold parent row, with a child row built from the same values. The first call only
    ''' records m_sSiteUrl. Neither m_curlistrow nor m_sLastAddedUrl is touched.
    ''' </summary>
    Private Sub AddLeafRow(ByVal dgv As TreeGridNode, _
                         ByVal childdetail() As Object, _
                         ByVal bAddRibbon As Boolean, _
                         ByVal totalsubwebs As Integer, _
                         ByVal islastitem As Boolean, _
                         ByVal level As Short)
        childdetail(0) = childdetail(0).ToString().Replace(StringResources.UrlMarker(), "").TrimEnd()

        If Not String.IsNullOrEmpty(Me.m_sSiteUrl) Then
            Dim toCheckUrl As String = CStr(childdetail(0))
            Dim index As Integer = toCheckUrl.LastIndexOf("/"c)
            toCheckUrl = toCheckUrl.Substring(0, index)
            If String.Equals(Me.m_sLastChildUrl, StringResources.LastChildMarker()) Then
                If Not String.Equals(Me.m_sSiteUrl, toCheckUrl) Then
                    index = toCheckUrl.LastIndexOf("/"c)
                    toCheckUrl = toCheckUrl.Substring(0, index)

                    If level = 0 Then
                        index = toCheckUrl.LastIndexOf("/"c)
                        toCheckUrl = toCheckUrl.Substring(0, index)
                    End If
                End If
            End If

            If String.Equals(Me.m_sSiteUrl, toCheckUrl) Then
                If level = 0 Then
                    dgv.Nodes().Add(childdetail)
                    Me.m_totalrowcount += 1
                Else
                    Dim parentrow As TreeGridNode = dgv.Nodes().Add(childdetail)
                    Dim boldFont As New Font(dgv.DefaultCellStyle.Font, FontStyle.Bold)
                    parentrow.DefaultCellStyle.Font = boldFont
                    parentrow.Nodes().Add(childdetail)
                End If
            End If
        Else
            Me.m_sSiteUrl = childdetail(0).ToString().TrimEnd("/"c)
        End If
    End Sub

    ''' <summary>
    ''' Builds the row on the calling thread, then inserts or appends it on the grid's UI thread
    ''' through Invoke. With the default index 0, the row goes to the top of a non-empty grid. In an
    ''' empty grid it is appended.
    ''' </summary>
    Private Sub InsertRow(ByVal gridview As DataGridView, ByVal rowitem() As Object, Optional ByVal insertRowIndex As Integer = 0, Optional ByVal boldtext As Boolean = False, Optional ByVal textalignment As DataGridViewContentAlignment = DataGridViewContentAlignment.TopLeft)
        Dim dgvrow As New DataGridViewRow()
        dgvrow.CreateCells(gridview, rowitem)
        If boldtext Then
            dgvrow.DefaultCellStyle.Font = New Font(gridview.DefaultCellStyle.Font, FontStyle.Bold)
        End If
        dgvrow.DefaultCellStyle.Alignment = textalignment

        If insertRowIndex < gridview.Rows.Count Then
            gridview.Invoke(New InsertRowDelegate(AddressOf gridview.Rows.Insert), New Object() {insertRowIndex, dgvrow})
        Else
            gridview.Invoke(New AddRowDelegate(AddressOf gridview.Rows.Add), New Object() {dgvrow})
        End If
    End Sub

    ''' <summary>
    ''' Rows.Clear is marshalled to the grid's UI thread, so this can be called from a worker
    ''' thread.
    ''' </summary>
    Private Sub ClearRows(ByVal gridview As DataGridView)
        gridview.Invoke(New ClearRowsDelegate(AddressOf gridview.Rows.Clear))
    End Sub

    ''' <summary>
    ''' Clears all top-level tree nodes on the control's UI thread.
    ''' </summary>
    Private Sub ClearRowsOnControl(ByVal dgvDetails As TreeGridView)
        dgvDetails.Invoke(New ClearRowsDelegate(AddressOf dgvDetails.Nodes().Clear))
    End Sub

    ''' <summary>
    ''' Unlike ClearRowsOnControl, this does not go through Invoke.
    ''' </summary>
    Private Sub ClearChildRows(ByVal dgvFields As TreeGridNode)
        dgvFields.Nodes().Clear()
    End Sub

    ''' <summary>
    ''' Setting Fill and then None sizes the columns to share the width once, then leaves those
    ''' widths fixed so the user can resize them afterwards.
    ''' </summary>
    Private Sub RefreshColumnLayout(ByVal gvFields As DataGridView)
        gvFields.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        gvFields.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        NativeMethods.ResizeColumns(gvFields)
    End Sub

    Private Sub AddVisibleColumn(ByVal dgvDetails As TreeGridView, ByVal columnname As String, ByVal headertext As String, ByVal fieldtype As Type, Optional ByVal visibility As Boolean = True)
        ' Columns.Add(name, header) runs on the UI thread and returns the new column index, boxed
        ' by Invoke. ValueType and Visible are then set directly, without Invoke.
        Dim colIndex As Integer = CInt(dgvDetails.Invoke(New AddColumnDelegate(AddressOf dgvDetails.Columns.Add), New Object() {columnname, headertext}))
        dgvDetails.Columns(colIndex).ValueType = fieldtype
        dgvDetails.Columns(colIndex).Visible = visibility
    End Sub

    Private Sub AddColumn(ByVal gvFields As DataGridView, ByVal columnname As String, ByVal headertext As String, ByVal fieldtype As Type)
        Dim colIndex As Integer = CInt(gvFields.Invoke(New AddColumnDelegate(AddressOf gvFields.Columns.Add), New Object() {columnname, headertext}))
        gvFields.Columns(colIndex).ValueType = fieldtype
    End Sub

    Private Sub AddLinkColumn(ByVal dgvDetails As DataGridView, ByVal columnname As String, ByVal headertext As String, ByVal fieldtype As Type)
        Dim linkcol As New DataGridViewLinkColumn()
        linkcol.Name = columnname
        linkcol.HeaderText = headertext

        ' Only the Add call goes through Invoke; the column's name and header were set before it
        ' joins the grid.
        Dim columnIndex As Integer = CInt(dgvDetails.Invoke(New AddLinkColumnDelegate(AddressOf dgvDetails.Columns.Add), New Object() {linkcol}))
        dgvDetails.Columns(columnIndex).ValueType = fieldtype
    End Sub

    ''' <summary>
    ''' Intercepts links clicked in the activity-log browser. A path matching either of a pair of
    ''' paths cancels the navigation and runs an action. The items-to-export path loads settings
    ''' from the activity log file and shows the item viewer. The metadata path opens the metadata
    ''' export folder in the shell if it exists. The batch path shows the batch file's items or
    ''' warns that the file is missing. The publish path shows the publish dialog.
    ''' </summary>
    Private Sub OnBrowserNavigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs)
        Dim tsDefault As Pelvera.SPListX.Exporting.Model.TaskSettings = Nothing
        Try
            ' Only the path part of the URL is compared, case-sensitively, so any host or query
            ' string is ignored.
            If e.Url.AbsolutePath = StringResources.ItemsToExportPath() OrElse e.Url.AbsolutePath = StringResources.ItemsToExportAltPath() Then
                e.Cancel = True
                Using rec As New SearchRuleEditor.MetadataViewerDialog
                tsDefault = Pelvera.SPListX.Exporting.Model.TaskSettings.Load(Me.TaskName, Me.TaskType, Me.ActivityLogPath & StringResources.ActivityLogFileSuffix())
                tsDefault.EnableSearchCache(True)

                ' Search tasks that search by CAML read items through the CAML reader; all other
                ' tasks use the pagewise reader. `And` does not short-circuit, so SearchOptions is
                ' read for every task type.
                If tsDefault.GetTaskType() = StringResources.SearchTaskType() And tsDefault.SearchOptions.SearchBy = Exporting.Model.SearchOptions.SearchOptionsType.CAML Then
                    rec.PagewiseReader = tsDefault.GetCamlReader()
                Else
                    rec.PagewiseReader = tsDefault.GetPagewiseReader()
                End If
                rec.PrepareRecordCountByItself = True
                rec.TaskType = tsDefault.GetTaskType()
                rec.settingname = tsDefault.GetSettingName()
                rec.ItemsToExportMode = True
                ' The owner window is read by late binding from the property named
                ' OwnerPropertyName on m_viewHost.View.
                rec.ShowDialog(CType(CallByName(m_viewHost.View, StringResources.OwnerPropertyName(), CallType.Get), IWin32Window))
                End Using
            ElseIf e.Url.AbsolutePath = StringResources.MetadataFolderPath() OrElse e.Url.AbsolutePath = StringResources.MetadataFolderAltPath() Then
                e.Cancel = True
                Using rec As New SearchRuleEditor.MetadataViewerDialog
                tsDefault = Pelvera.SPListX.Exporting.Model.TaskSettings.Load(Me.TaskName, Me.TaskType, AppPaths.SettingsFile())
                tsDefault.EnableSearchCache(True)
                If Directory.Exists(tsDefault.Metadata.MetadataFileExportPath) Then
                    Process.Start(tsDefault.Metadata.MetadataFileExportPath)
                End If
                End Using

            ElseIf e.Url.AbsolutePath = StringResources.BatchItemsPath() OrElse e.Url.AbsolutePath = StringResources.BatchItemsAltPath() Then
                e.Cancel = True
                Using rec As New SearchRuleEditor.MetadataViewerDialog
                tsDefault = Pelvera.SPListX.Exporting.Model.TaskSettings.Load(Me.TaskName, Me.TaskType, AppPaths.SettingsFile())
                tsDefault.EnableSearchCache(True)
                ' The batch file name and sheet are copied from the batch options onto the reader
                ' before the viewer is shown.
                If File.Exists(tsDefault.BatchOptions.BatchFileName) Then
                    tsDefault.GetPagewiseReader().FileName = tsDefault.BatchOptions.BatchFileName
                    tsDefault.GetPagewiseReader().SheetName = tsDefault.BatchOptions.BatchSheetName
                    rec.PagewiseReader = tsDefault.GetPagewiseReader()
                    rec.PrepareRecordCountByItself = True
                    rec.ItemsToExportMode = True
                    rec.TaskType = tsDefault.GetTaskType()
                    rec.ShowDialog(CType(m_viewHost, IWin32Window))
                Else
                    MessageBox.Show(String.Format(StringResources.BatchFileMissingFormat(), tsDefault.BatchOptions.BatchFileName), StringResources.BatchFileMissingCaption(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                End Using
            ElseIf e.Url.AbsolutePath = StringResources.PublishPath() OrElse e.Url.AbsolutePath = StringResources.PublishAltPath() Then
                e.Cancel = True
                Using objPublish As New SearchRuleEditor.PublishDialog(String.Empty)
                    objPublish.ShowDialog(CType(m_viewHost, IWin32Window))
                End Using
            End If
        Catch ex As Exception
            ' Navigation has already been cancelled when an exception is logged here, so the
            ' browser stays on its current page.
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.NavigationLogSource(), StringResources.NavigationError(), ex.Message)
        Finally
            tsDefault = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Copies the embedded LogTemplateResource to fileName, overwriting any existing file. Only
    ''' AppPaths.TempFolder is created beforehand, not the target file's own folder. If the resource
    ''' is not found, the stream is Nothing and the first Read throws after fileName has already
    ''' been created. That leaves an empty file behind, and the error is logged.
    ''' </summary>
    Private Sub ExtractResourceToFile(ByVal fileName As String)
        Dim fs As FileStream = Nothing
        Dim stream As Stream = Nothing
        Try
            If Not Directory.Exists(AppPaths.TempFolder()) Then
                Directory.CreateDirectory(AppPaths.TempFolder())
            End If
            stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(StringResources.LogTemplateResource())
            fs = New FileStream(fileName, FileMode.Create, FileAccess.ReadWrite)
            Dim bw As BinaryWriter = New BinaryWriter(fs)
            If Not bw Is Nothing Then
                ' A VB upper bound of 4096 gives a 4097-byte buffer. Only count bytes are written
                ' on each pass.
                Dim buffer(4096) As Byte
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)

                While count > 0
                    bw.Write(buffer, 0, count)
                    Array.Clear(buffer, 0, buffer.Length)
                    count = stream.Read(buffer, 0, buffer.Length)
                End While
            End If

            If Not bw Is Nothing Then
                bw.Flush()
                ' Closing the BinaryWriter also closes fs. The later fs.Close in Finally has no
                ' further effect on an already closed stream.
                bw.Close()
                bw = Nothing
            End If
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.ResourceLogSource(), StringResources.ExtractResourceError(), ex.Message)
        Finally
            If Not fs Is Nothing Then
                fs.Close()
                fs = Nothing
            End If

            If Not stream Is Nothing Then
                stream.Flush()
                stream.Close()
                stream = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Recreates the database file from scratch, then exports each section whose key in
    ''' dicselection is True, in a fixed order. A section runs its create command where one is
    ''' given, then passes the connection string to a writer that is disposed in Finally. Every key
    ''' must be present: a missing key throws KeyNotFoundException. That is logged and shown, and
    ''' sections already exported stay in the file.
    ''' </summary>
    Private Sub CreateExportDatabase(ByVal filename As String, ByVal dicselection As Dictionary(Of String, Boolean))
        Dim connString As StringBuilder
        Dim command As OleDbCommand = Nothing
        Dim openConn As OleDbConnection = Nothing

        Try
            processStatusUpdater1.UpdateStatus(StringResources.CreatingDatabaseStatus(), 0)
            If File.Exists(filename) Then
                File.Delete(filename)
            End If
            ' The connection string is ConnectionStringPrefix, then the file name, then
            ' ConnectionStringSuffix. The same string goes to every writer, so each writer opens
            ' its own connection.
            connString = New StringBuilder(StringResources.ConnectionStringPrefix())
            connString.Append(filename)
            connString.Append(StringResources.ConnectionStringSuffix())

            openConn = New OleDbConnection(connString.ToString())
            openConn.Open()
            command = New OleDbCommand()
            command.Connection = openConn
            If dicselection(StringResources.TasksKey()) Then
                command.CommandText = StringResources.CreateTasksTableCommand()
                command.ExecuteNonQuery()
                Dim task As New AccessTableWriter(Me, connString.ToString())
                Try
                    ExportTasks(task)
                Finally
                    task.Dispose()
                End Try
            End If

            If dicselection(StringResources.RecycleBinKey()) Then
                command.CommandText = StringResources.CreateRecycleBinTableCommand()
                command.ExecuteNonQuery()
                Dim task As New ExportSummaryWriter(Me, connString.ToString())
                Try
                    ExportRecycleBin(task)
                Finally
                    task.Dispose()
                End Try
            End If

            If dicselection(StringResources.GlobalKey()) Then
                command.CommandText = StringResources.CreateGlobalTableCommand()
                command.ExecuteNonQuery()
                Dim task As New ExportDetailWriter(Me, connString.ToString())
                Try
                    ExportGlobal(task)
                Finally
                    task.Dispose()
                End Try
            End If

            ' No create command is issued here for web applications, site collections, sites or
            ' lists; only the writer is handed the connection string.
            If dicselection(StringResources.WebApplicationsKey()) Then
                Dim task As New SectionExporter(Me, connString.ToString())
                Try
                    ExportWebApplications(task, True, True)
                Finally
                    task.Dispose()
                End Try
            End If
            If dicselection(StringResources.SiteCollectionsKey()) Then
                Dim task As New ExportSheetWriter(Me, connString.ToString(), StringResources.SiteCollectionsTableName())
                Try
                    ExportSiteCollections(task)
                Finally
                    task.Dispose()
                End Try
            End If
            If dicselection(StringResources.SitesKey()) Then
                Dim task As New PagedAccessWriter(Me, connString.ToString())
                Try
                    ExportSites(task, True, True, True, True)
                Finally
                    task.Dispose()
                End Try
            End If
            If dicselection(StringResources.ListsKey()) Then
                Dim task As New ExportSectionWriter(Me, connString.ToString(), StringResources.ListsTableName())
                Try
                    ExportLists(task, True, True)
                Finally
                    task.Dispose()
                End Try
            End If
            If dicselection(StringResources.LogFileKey()) Then
                Dim saveLogFile As String = filename
                ' Example: for "report" plus DatabaseExtension, the extension is stripped
                ' (ignoring case) and LogFileExtension appended, giving "report" plus
                ' LogFileExtension. A name without that ending keeps its full text and gets
                ' LogFileExtension added.
                If saveLogFile.EndsWith(StringResources.DatabaseExtension(), StringComparison.OrdinalIgnoreCase) Then saveLogFile = saveLogFile.Substring(0, saveLogFile.Length - StringResources.DatabaseExtension().Length)
                saveLogFile &= StringResources.LogFileExtension()
                Me.ExtractResourceToFile(saveLogFile)
            End If

            If dicselection(StringResources.ActivityLogKey()) Then
                processStatusUpdater1.UpdateStatus(StringResources.SavingActivityLogStatus(), 0)
                Dim dtlog As New ActivityLogSaver(Me.TaskName, Me.TaskType, CType(m_viewHost.ContentView, WebBrowser), Me.ActivityLogPath & StringResources.ActivityLogFileSuffix(), True)
                ' Replace is case-sensitive and changes every occurrence of the extension in the
                ' path, unlike the EndsWith check above.
                dtlog.FileName = filename.Replace(StringResources.DatabaseExtension(), StringResources.ActivityLogExtension())
                dtlog.Save()
            End If

            ' The status moves straight from 0 to 100; there are no intermediate steps.
            processStatusUpdater1.UpdateStatus(StringResources.CreatingDatabaseStatus(), 100)
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.DatabaseLogSource(), StringResources.CreateDatabaseError(), StringResources.CreateDatabaseErrorDetail(), ex.Message)
            MessageBox.Show(CType(processStatusUpdater1.GetOwnerWindow(), IWin32Window), ex.Message, StringResources.CreateDatabaseCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not command Is Nothing Then
                command.Dispose()
                command = Nothing
            End If

            If Not openConn Is Nothing Then
                If Not openConn.State = ConnectionState.Closed Then
                    openConn.Close()
                End If
                openConn.Dispose()
                openConn = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Opens a fresh connection, runs strQuery as a non-query and closes the connection. It returns
    ''' False only if opening or executing throws, after logging the query and showing the error.
    ''' Both TaskType branches run the query the same way.
    ''' </summary>
    Private Function TryExecuteCommand(ByVal strConnString As String, ByVal strQuery As String) As Boolean
        Dim cmd As OleDbCommand = Nothing
        Dim cnn As OleDbConnection = Nothing
        Dim blnIsValidQuery As Boolean = True

        Try
            processStatusUpdater1.UpdateStatus(StringResources.ExecutingQueryStatus(), 0)
            cnn = New OleDbConnection(strConnString)
            cnn.Open()
            cmd = New OleDbCommand()
            cmd.Connection = cnn

            If Me.TaskType = StringResources.SearchTaskType() Then
                cmd.CommandText = strQuery
                cmd.ExecuteNonQuery()
            Else
                cmd.CommandText = strQuery
                cmd.ExecuteNonQuery()
            End If
            blnIsValidQuery = True

        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.DatabaseLogSource(), StringResources.ExecuteQueryError(), strQuery, ex.Message)
            MessageBox.Show(CType(processStatusUpdater1.GetOwnerWindow(), IWin32Window), ex.Message, StringResources.ExecuteQueryCaption(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            blnIsValidQuery = False
        Finally
            If Not cmd Is Nothing Then
                cmd.Dispose()
                cmd = Nothing
            End If

            If Not cnn Is Nothing Then
                If Not cnn.State = ConnectionState.Closed Then
                    cnn.Close()
                End If
                cnn.Dispose()
                cnn = Nothing
            End If
        End Try
        Return blnIsValidQuery
    End Function

    ''' <summary>
    ''' The ItemArray assignment throws ArgumentException if rowdata has more values than the table
    ''' has columns.
    ''' </summary>
    Private Sub AddDataRow(ByVal dtdata As System.Data.DataTable, ByVal rowdata() As Object)
        Dim toadddatarow As System.Data.DataRow = dtdata.NewRow()
        toadddatarow.ItemArray = rowdata
        dtdata.Rows.Add(toadddatarow)
    End Sub

    Private Sub OnGridClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A click opens the item only when the last mouse-down was the left button, so
        ' right-clicks do not open it.
        If Me.m_bmouseleftbuttonclicked Then
            Me.OpenSelectedItem(CType(sender, DataGridView))
        End If
    End Sub

    Private Sub OnGridKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only a plain Enter, with no Alt, Control or Shift, opens the item. Marking the key as
        ' handled stops the grid's own Enter handling.
        If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
            Me.OpenSelectedItem(CType(sender, DataGridView))
            e.Handled = True
        End If
    End Sub

    Private Sub OnGridMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Set on every mouse-down and read by OnGridClick.
        Me.m_bmouseleftbuttonclicked = (e.Button = Windows.Forms.MouseButtons.Left)
    End Sub

    Private Sub OnCellClickOpenLink(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        ' A ColumnIndex of -1 is a row-header click and is ignored.
        If e.ColumnIndex < 0 Then Return
        Dim dgvc As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        If TypeOf dgvc Is DataGridViewLinkColumn Then
            Me.OpenSelectedItem(CType(sender, DataGridView))
        End If
    End Sub

    ''' <summary>
    ''' The tree-grid counterpart of OnCellClickOpenLink: clicking a link column opens the current
    ''' node's linked file or address.
    ''' </summary>
    Private Sub OnCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim dgv As TreeGridView = CType(sender, TreeGridView)
        If e.ColumnIndex < 0 Then Return
        Dim dgvc As DataGridViewColumn = dgv.Columns(e.ColumnIndex)
        If TypeOf dgvc Is DataGridViewLinkColumn Then
            Me.OpenLinkedFile(CType(sender, TreeGridView))
        End If
    End Sub

    ''' <summary>
    ''' Opens the target in cell 5 of the current node. Targets of 247 characters or more are
    ''' skipped without any message. A value starting with WebLinkPrefix is launched directly.
    ''' Anything else is launched only if it exists as a file or a folder; otherwise a not-found
    ''' message is shown.
    ''' </summary>
    Private Sub OpenLinkedFile(ByVal dgvDetails As TreeGridView)
        Dim currentRow As TreeGridNode = Nothing
        Try
            currentRow = dgvDetails.CurrentNode()
            If Not currentRow Is Nothing Then
                Dim itemlink As String = CStr(currentRow.NodeCells()(5).Value)
                Dim length As Integer = itemlink.Length
                If length < 247 Then
                    If itemlink.StartsWith(StringResources.WebLinkPrefix()) Then
                        Process.Start(itemlink)
                    Else
                        If File.Exists(itemlink) Or Directory.Exists(itemlink) Then
                            Process.Start(itemlink)
                        Else
                            MessageBox.Show(StringResources.FileNotFoundPrefix() & itemlink & StringResources.FileNotFoundSuffix(), StringResources.FileNotFoundCaption(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(StringResources.ActivityViewLogSource(), StringResources.OpenLinkError(), ex.Message)
        End Try
    End Sub

    Private Sub OnNodeExpanding(ByVal sender As Object, ByVal e As ExpandingEventArgs)
        ' Only nodes still tagged with a URL, and holding their placeholder child, are loaded. The
        ' placeholder is cleared and the dialog repainted before StartExport fills the node.
        If Not e.Node().Tag Is Nothing Then
            If e.Node().Nodes().Count > 0 Then
                e.Node().Nodes().Clear()
                Me.ActivityDialog.Refresh()

                Me.StartExport(e.Node())
            End If
        End If
        ' The wait cursor is set on every expansion; OnNodeExpanded puts the default cursor back.
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub OnNodeBeforeExpand(ByVal sender As Object, ByVal e As BeforeExpandEventArgs)
    End Sub

    Private Sub OnNodeExpanded(ByVal sender As Object, ByVal e As ExpandedEventArgs)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' processStatusUpdater1 holds a value only for the duration of the ShowStatus call, and
    ''' CreateExportDatabase and TryExecuteCommand read that same field.
    ''' </summary>
    Private Sub ShowProgressDialog(ByVal currentRow As TreeGridNode)
        Me.processStatusUpdater1 = New WizardViews.ProcessStatusUpdater(False)
        Me.processStatusUpdater1.ShowStatus(Me.ActivityDialog, StringResources.LoadingStatus(), currentRow)
        Me.processStatusUpdater1 = Nothing
    End Sub
#End Region

End Class
End Namespace
