' Opens file and folder links from the activity report's grids and tree grid, builds the HTML
' activity summary from the activity-log database, and streams rows into spreadsheet sheets
' through ReportWriter implementations. The click, Enter-key and cell-click handlers lead to two
' path launchers. These start paths that carry a given prefix or exist on disk, and report missing
' ones in a message box. BuildReportFromDatabase reads two counts and a reader, then
' WriteReportRows fills the shared strbuilder through the Write* helpers in a fixed order and puts
' the page into wbActivityDetails. The spreadsheet writers need OnPrepare, which calls
' AddSheetWithHeaders, before any AddRow, and OnEnd then closes the sheet elements left open
' there, while GridExporter forwards rows to the report form's grid and tree methods.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports App.Export.Forms
Imports AppEnvironment
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports ExportControls
Imports Logging
Imports WizardViews

Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase


    ''' <summary>
    ''' Registers a new sheet named strSheetName in the workbook at strFilename, then reopens the
    ''' file and starts a streamed write of that sheet with the header row already written. It
    ''' returns the open document and hands back the writer and shared string part through ByRef, so
    ''' the caller owns all three: it must write rows from row 2 on, end the two open elements,
    ''' close the writer and close the document.
    ''' </summary>
    Private Function AddSheetWithHeaders(ByRef writer As OpenXmlWriter, ByVal strFilename As String, ByVal lstCoulmnNames As List(Of String), _
                                    ByVal strSheetName As String, ByRef stringTablePart As SharedStringTablePart) As SpreadsheetDocument


        Dim cellTitle As Cell
        Dim spreadSheet As SpreadsheetDocument

        Dim worksheetPartId As String
        Dim rowHead As Row

        Dim targetPart As WorksheetPart
        Dim sheetss As Sheet
        Dim sheetsElement As Sheets
        Dim sheetId As UInt32
        Dim newworksheetPart As WorksheetPart
        Dim strColumnName As String
        Dim AddedSheetIndex As Integer
        Dim newSheet As Sheet
        Dim headerColumn As Cell

        ' The first handle only adds the part and the Sheet entry and saves the workbook; it is
        ' disposed before the second Open below, so the two never hold the file at once.
        Using document As SpreadsheetDocument = SpreadsheetDocument.Open(strFilename, True)

            newworksheetPart = document.WorkbookPart.AddNewPart(Of WorksheetPart)()

            sheetsElement = document.WorkbookPart.Workbook.GetFirstChild(Of Sheets)()
            sheetId = 1
            worksheetPartId = document.WorkbookPart.GetIdOfPart(newworksheetPart)
            ' Sheet ids must be unique, so the new id is one past the highest in use rather than
            ' the sheet count: with ids 1 and 3 present the new sheet gets 4. An empty Sheets
            ' element keeps the starting value 1.
            If sheetsElement.Elements(Of Sheet)().Count() > 0 Then
                sheetId = sheetsElement.Elements(Of Sheet)().Select(Function(s) s.SheetId.Value).Max() + 1
            End If

            newSheet = New Sheet
            newSheet.Name = strSheetName
            newSheet.SheetId = sheetId
            ' Id links the Sheet entry to the worksheet part by its relationship id, which is how
            ' GetPartById finds the part after reopening.
            newSheet.Id = worksheetPartId

            sheetss = newSheet

            sheetsElement.Append(New OpenXmlElement() {sheetss})


            document.WorkbookPart.Workbook.Save()

        End Using

        spreadSheet = SpreadsheetDocument.Open(strFilename, True)

        targetPart = spreadSheet.WorkbookPart.GetPartById(worksheetPartId)

        ' First throws when the workbook has no shared string part, so the file is expected to
        ' contain one; an existing part with no table gets an empty table here.
        stringTablePart = spreadSheet.WorkbookPart.GetPartsOfType(Of SharedStringTablePart)().First()
        If stringTablePart.SharedStringTable Is Nothing Then
            stringTablePart.SharedStringTable = New SharedStringTable()
        End If


        ' The writer streams straight into the worksheet part, replacing its content with what is
        ' written from here on.
        writer = OpenXmlWriter.Create(targetPart)

        writer.WriteStartElement(New Worksheet())
        writer.WriteStartElement(New SheetData())


        rowHead = New Row
        rowHead.RowIndex = 1
        writer.WriteStartElement(rowHead)

        ' Each column name becomes a shared-string cell with style index 1, in list order, so row
        ' 1 has exactly as many cells as lstCoulmnNames; an empty list writes an empty row 1.
        For Each strColumnName In lstCoulmnNames
            AddedSheetIndex = GetSharedStringIndex(strColumnName, stringTablePart.SharedStringTable)

            headerColumn = New Cell
            headerColumn.CellValue = New CellValue(AddedSheetIndex.ToString())
            headerColumn.DataType = CellValues.SharedString
            headerColumn.StyleIndex = 1


            cellTitle = headerColumn

            writer.WriteElement(cellTitle)

        Next

        ' Only the header Row is ended here; Worksheet and SheetData stay open for the data rows.
        writer.WriteEndElement()

        Return spreadSheet

    End Function


    ''' <summary>
    ''' Click carries no button information, so this relies on IsLeftMouseButtonClicked set by
    ''' TrackLeftButtonDown on the preceding mouse-down; right or middle clicks leave it False and
    ''' open nothing.
    ''' </summary>
    Private Sub OpenLinkOnClick(ByVal sender As Object, ByVal e As EventArgs)
        If IsLeftMouseButtonClicked Then
            OpenCurrentRowLink(CType(sender, DataGridView))
        End If
    End Sub

    Private Sub OpenLinkOnEnterKey(ByVal sender As Object, ByVal e As KeyEventArgs)

            ' Plain Enter only; with Alt, Ctrl or Shift held the key is left alone. Setting
            ' Handled marks the key as dealt with once the link has been opened.
            If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift Then
                OpenCurrentRowLink(CType(sender, DataGridView))
                e.Handled = True
            End If
    End Sub
    Private Sub TrackLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Recorded on every mouse-down so the following Click knows which button started it.
        IsLeftMouseButtonClicked = (e.Button = Windows.Forms.MouseButtons.Left)

    End Sub

    Private Sub OpenLinkCellOnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim grid As DataGridView
        Dim clickedColumn As DataGridViewColumn

        grid = DirectCast(sender, DataGridView)
        ' ColumnIndex is -1 for the row header cell, which has no column to look up.
        If e.ColumnIndex < 0 Then Return
        clickedColumn = grid.Columns(e.ColumnIndex)

        ' Only cells in a link column open anything, and the path is read from the current row
        ' rather than from the clicked cell.
        If TypeOf clickedColumn Is DataGridViewLinkColumn Then
            OpenCurrentRowLink(CType(sender, DataGridView))
        End If

    End Sub

    ''' <summary>
    ''' Tree-grid counterpart of OpenLinkCellOnClick: the same header and link-column checks, but
    ''' the path comes from the selected tree row via OpenLinkedPath.
    ''' </summary>
    Private Sub OpenLinkCellFromReportGrid(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim treeGrid As ContentTree
        Dim clickedColumn As DataGridViewColumn

        treeGrid = DirectCast(sender, ContentTree)
        If e.ColumnIndex < 0 Then Return
        clickedColumn = treeGrid.Columns(e.ColumnIndex)

        If TypeOf clickedColumn Is DataGridViewLinkColumn Then
            OpenLinkedPath(CType(sender, ContentTree))
        End If
    End Sub

    ''' <summary>
    ''' Opens the path in the selected tree row with its default shell handler. Paths with the CFS_S
    ''' prefix start without a disk check, other paths only when a file or folder exists there, and
    ''' a missing one gets an information box instead. Paths of 247 characters or more are skipped
    ''' without a message. Any failure, such as a null or non-string cell value, is logged rather
    ''' than shown.
    ''' </summary>
    Private Sub OpenLinkedPath(ByVal dgvTreeView As ContentTree)


        Dim selectedTreeGridRow As GridRow = Nothing

        Try

            selectedTreeGridRow = dgvTreeView.GetSelectedRow()

            If Not (selectedTreeGridRow Is Nothing) Then


                ' The column index is fixed at 5 here, unlike the DataGridView launcher, where the
                ' row's Tag gives the column.
                Dim strFilePath As String = CType(selectedTreeGridRow.GetCells()(5).Value, String)
                Dim pathLength As Integer

                pathLength = strFilePath.Length

                ' Example: a 260-character path fails this test and the method returns silently; a
                ' 100-character path goes on to the prefix and existence checks.
                If pathLength < 247 Then

                    ' The CFS_S prefix bypasses the existence check, so such paths go straight to
                    ' Process.Start.
                    If strFilePath.StartsWith(ReportStrings.CFS_S) Then

                        System.Diagnostics.Process.Start(strFilePath)

                    ElseIf ((File.Exists(strFilePath)) Or (Directory.Exists(strFilePath))) Then

                        System.Diagnostics.Process.Start(strFilePath)
                    Else

                        MessageBox.Show(ReportStrings.PATH_S + strFilePath + ReportStrings.PNFEM, ReportStrings.FNF_S, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End If

                End If

            End If

        Catch ex As Exception

            LogManager.Instance().WriteToLog(ReportStrings.ERROR_S, ReportStrings.OS_CF_ACTIVITYLINK, ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' When a band change hits a row that has a Tag and already has children, the old children are
    ''' cleared and the export for that row runs again, so the subtree is rebuilt rather than
    ''' appended to. The wait cursor is set in every case, and ResetCursorOnFinish puts it back when
    ''' the tree reports it has finished.
    ''' </summary>
    Private Sub StartReportOnBandChange(ByVal sender As Object, ByVal e As BandEventArgs)

        If Not (e.GetRow().Tag Is Nothing) Then
            If e.GetRow().GetChildRows().Count > 0 Then
                e.GetRow().GetChildRows().Clear()
                ' Redraws the dialog with the emptied subtree before the export refills it.
                ActivityDialog.Refresh()
                StartExport(e.GetRow())
            End If
        End If
        Cursor.Current = Cursors.WaitCursor
    End Sub

    Private Sub IgnoreExportEvent(ByVal sender As Object, ByVal e As ExportEventArgs)

    End Sub
    Private Sub ResetCursorOnFinish(ByVal sender As Object, ByVal e As TreeGridControls.TreeFinishedEventArgs)

        Cursor.Current = Cursors.Default

    End Sub

    Private Sub RunStatusUpdate(ByVal treeGridRow As GridRow)

        ' Assigning a WithEvents field attaches HandleStatusUpdate to the new instance through its
        ' Handles clause, and assigning Nothing detaches it. The field is cleared as soon as Start
        ' returns.
        processStatusUpdater1 = New StatusUpdater(False)
        processStatusUpdater1.Start(ActivityDialog, ReportStrings.LOADING_DETAIL, treeGridRow)
        processStatusUpdater1 = Nothing

    End Sub


    ''' <summary>
    ''' Shared by HandleStatusUpdate and the spreadsheet writer classes, which mark it busy,
    ''' completed or at 100 percent as work moves on.
    ''' </summary>
    Private WithEvents processStatusUpdater1 As StatusUpdater = New StatusUpdater(False)

    ''' <summary>
    ''' Dispatches on the finished task's command text. LOADING_DETAIL means the argument is a
    ''' GridRow whose detail export should now run, and LOADING_DETAILS marks the whole load
    ''' complete at 100 percent. Any other text only clears the busy flag.
    ''' </summary>
    Private Sub HandleStatusUpdate(ByVal sender As Object, ByVal e As ProgressEventArgs) Handles processStatusUpdater1.TaskCompleted
        processStatusUpdater1.SetBusy(False)
        Dim commandText As String = e.GetCommandText()

        If commandText = ReportStrings.LOADING_DETAIL Then

            StartExport(CType(e.GetArgument(), GridRow))

        ElseIf commandText = ReportStrings.LOADING_DETAILS Then

            processStatusUpdater1.SetCompleted(True)

            processStatusUpdater1.UpdateProgress(ReportStrings.LOAD_COMPLETE, 100)

        End If

    End Sub

    ''' <summary>
    ''' Builds a GridExporter bound to this row through its five-argument constructor, so AddSubNode
    ''' and the child branch of AddTreeGridRow have a target. It then passes the exporter to
    ''' ProcessNode with the check state of the four menu items, resetting intNodeCount first so
    ''' each run counts from zero.
    ''' </summary>
    Private Sub StartExport(ByVal treeGridRow As GridRow)

        Dim _CallOpsProgress As New GridExporter(Me, treeGridRow, ReportStrings.LOAD_COMPLETE, True, True)

        intNodeCount = 0
        ProcessNode(_CallOpsProgress, tsmCheck.Checked, tsmPresentation.Checked, tsmSolution.Checked, tsmSystem.Checked)


    End Sub


    ''' <summary>
    ''' Same launch rules as OpenLinkedPath, but for a plain DataGridView. The current row's Tag
    ''' holds the index of the column with the path, so a row without a Tag is ignored. Example: Tag
    ''' 2 reads the path from Cells(2); a non-numeric Tag makes CInt throw, and the error is logged.
    ''' </summary>
    Private Sub OpenCurrentRowLink(ByVal dgvObject As DataGridView)
        Dim selectedRow As DataGridViewRow = Nothing

        Try

            selectedRow = dgvObject.CurrentRow

            If Not selectedRow Is Nothing Then
                If Not selectedRow.Tag Is Nothing Then

                    Dim strFilePath As String = CStr(selectedRow.Cells(CInt(selectedRow.Tag)).Value)
                    Dim pathLength As Integer

                    pathLength = strFilePath.Length

                    If pathLength < 247 Then

                        If strFilePath.StartsWith(ReportStrings.CFS_S) Then

                            Process.Start(strFilePath)

                        ElseIf ((File.Exists(strFilePath)) Or (Directory.Exists(strFilePath))) Then

                            Process.Start(strFilePath)
                        Else

                            MessageBox.Show(ReportStrings.PATH_S + strFilePath + ReportStrings.PNFEM, ReportStrings.FNF_S, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If

                    End If


                End If

            End If
        Catch ex As Exception

            LogManager.Instance().WriteToLog(ReportStrings.ERROR_S, ReportStrings.OS_CF_ACTIVITYLINK, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The Write* helpers all append to the shared strbuilder, which WriteReportRows creates fresh;
    ''' together they form a page only in the order used there.
    ''' </summary>
    Private Sub WriteHtmlHeader()
        strbuilder.AppendLine(ReportStrings.STYLE_START)
        strbuilder.AppendLine(ReportStrings.DOCTYPE)
        strbuilder.AppendLine(ReportStrings.HTML_TYP)
        strbuilder.AppendLine(ReportStrings.HEAD_START)
        strbuilder.AppendLine(ReportStrings.HEADER_STYLE)
    End Sub

    ''' <summary>
    ''' The extra DBTS_TR line is written only when more than one entry was collected; one or zero
    ''' entries skip it.
    ''' </summary>
    Private Sub WriteSummaryHeader(ByVal hashSiteCount As Integer)
        strbuilder.AppendLine(ReportStrings.SUMMARY_DETAILS)
        strbuilder.AppendLine(ReportStrings.TITLE_CLS)
        strbuilder.AppendLine(ReportStrings.CON_TBL)
        If hashSiteCount > 1 Then
            strbuilder.AppendLine(ReportStrings.DBTS_TR)
        End If
        strbuilder.AppendLine(ReportStrings.EPC_BR)
    End Sub

    ''' <summary>
    ''' Writes the style block for the count table, putting hashSiteCount as text between
    ''' TABLE_TR_STYLE and SET_VALUE, then the remaining style groups from WriteReportFooter.
    ''' Example: 3 entries put the text 3 between those two strings.
    ''' </summary>
    Private Sub WriteCountSection(ByVal hashSiteCount As Integer)
        WriteSectionStart()
        strbuilder.AppendLine(ReportStrings.FILE_TYPE_STYLE)
        strbuilder.AppendLine(ReportStrings.CLR_BLACK_STYLE)
        strbuilder.AppendLine(ReportStrings.TABLE_STYLE)
        strbuilder.AppendLine(ReportStrings.TABLE_HEAD_STYLE)
        strbuilder.AppendLine(ReportStrings.TABLE_TR_STYLE + CStr(hashSiteCount) + ReportStrings.SET_VALUE)
        strbuilder.AppendLine("")
        WriteReportFooter()
    End Sub

    ''' <summary>
    ''' Appends three style groups, each closed by STYLE_BLOCK_END and separated by blank lines; the
    ''' document itself is closed later by WriteDocumentEnd and WriteClosing.
    ''' </summary>
    Private Sub WriteReportFooter()
        strbuilder.AppendLine(ReportStrings.COLOR_BLUE_STYLE)
        strbuilder.AppendLine(ReportStrings.NOHOVER_STYLE)
        strbuilder.AppendLine(ReportStrings.TD_TR_STYLE)
        strbuilder.AppendLine(ReportStrings.STYLE_BLOCK_END)
        strbuilder.AppendLine("")
        strbuilder.AppendLine(ReportStrings.FILE_TYPE_MIN_STYLE)
        strbuilder.AppendLine(ReportStrings.TABLEIMGS_STYLE)
        strbuilder.AppendLine(ReportStrings.TABLE_CELL_STYLE)
        strbuilder.AppendLine(ReportStrings.TD_TR_STYLE)
        strbuilder.AppendLine(ReportStrings.STYLE_BLOCK_END)
        strbuilder.AppendLine("")
        strbuilder.AppendLine(ReportStrings.LINK_STYLE)
        strbuilder.AppendLine(ReportStrings.LINK_HOVER_STYLE)
        strbuilder.AppendLine(ReportStrings.LINK_VISITED_STYLE)
        strbuilder.AppendLine(ReportStrings.STYLE_BLOCK_END)
    End Sub

    Private Sub WriteColumnHeaders()
        strbuilder.AppendLine(ReportStrings.TITLE_CLS)
        strbuilder.AppendLine(ReportStrings.FONT_FS)
    End Sub

    Private Sub WriteSectionBreak()
        strbuilder.AppendLine(ReportStrings.SECTION_BREAK)
    End Sub

    Private Sub WriteSeparator()
        strbuilder.AppendLine(ReportStrings.SEPARATOR_LINE)
    End Sub

    ''' <summary>
    ''' One row per dictionary entry, numbered from 0 in enumeration order, so the third entry gets
    ''' the number 2. Key and value pass through HtmlText, so characters such as &lt; or &amp; in
    ''' log text show as text rather than as markup.
    ''' </summary>
    Private Sub WriteKeyValueRows(ByVal lstData As Dictionary(Of String, String))

        Dim intCount As Integer = 0

        For Each item As KeyValuePair(Of String, String) In lstData
            strbuilder.AppendLine(ReportStrings.TABLE_ROWITEM + intCount.ToString() + ReportStrings.VALUE_ACTUAL + HtmlText(item.Key) + ReportStrings.SAMPLEV_ACTUAL + HtmlText(item.Value) + ReportStrings.TR_BR)
            intCount += 1
        Next


    End Sub

    ''' <summary>
    ''' The ampersand is replaced first; if done later, it would turn an already produced &amp;lt;
    ''' into &amp;amp;lt;. Example: a&lt;b &amp; 'c' becomes a&amp;lt;b &amp;amp;
    ''' &amp;#39;c&amp;#39;. Nothing yields an empty string.
    ''' </summary>
    Private Shared Function HtmlText(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&#39;")
    End Function

    Private Sub WriteSectionStart()
        strbuilder.AppendLine(ReportStrings.STXTHEADER_STYLE)
    End Sub

    Private Sub WriteDocumentEnd()
        strbuilder.AppendLine(ReportStrings.DOCUMENT_END)
    End Sub

    Private Sub WriteClosing()
        strbuilder.AppendLine(ReportStrings.CLOSING_TAGS)
    End Sub

    ''' <summary>
    ''' Opens the activity log database through OLE DB, runs two scalar counts and a detail query,
    ''' and hands the reader to WriteReportRows; when the second count is zero the browser shows
    ''' START_TS instead. Reader, command and connection are released in Finally whether or not a
    ''' step throws, and any error is logged.
    ''' </summary>
    Private Sub BuildReportFromDatabase()
        Dim conn As OleDbConnection = Nothing
        Dim connBuilder As StringBuilder
        Dim activityCount As Long = 0
        Dim dr As OleDbDataReader = Nothing
        Dim oCommand As OleDbCommand = Nothing

        Try
            ' The connection string is the provider prefix, then the database file under
            ' ActivityLogPath, then the password setting, joined in that order.
            connBuilder = New StringBuilder(ReportStrings.PROVIDER_ACCESS)
            connBuilder.Append(ActivityLogPath + ReportStrings.ACT_LOGV11)
            connBuilder.Append(ReportStrings.PWD_CFS)
            conn = New OleDbConnection(connBuilder.ToString())
            conn.Open()
            Dim skipCount As Long = 0
            ' One command object serves both scalar queries by swapping its text, and it is
            ' disposed before the detail command is created.
            Dim oCmd As New OleDbCommand

            oCmd.Connection = conn
            oCmd.CommandText = ReportStrings.SELECT_COUNT_MAPPEDUSERS
            ' The first scalar result caps how many detail rows WriteReportRows reads; the second
            ' only decides whether there is anything to report.
            skipCount = Convert.ToInt64(oCmd.ExecuteScalar())

            oCmd.CommandText = ReportStrings.SELECT_COUNT_MAPPING
            activityCount = Convert.ToInt64(oCmd.ExecuteScalar())
            oCmd.Dispose()
            oCommand = New OleDbCommand(ReportStrings.SELECT_LOG_MAPPING_DETAILS_CONTENTCONSISTENCY, conn)
            ' The reader is opened even when the count turns out to be zero; Finally closes it in
            ' both cases.
            dr = oCommand.ExecuteReader()

            If activityCount > 0 Then
                WriteReportRows(dr, activityCount, skipCount)
            Else
                wbActivityDetails.DocumentText = ReportStrings.START_TS
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ReportStrings.ERROR_S, ReportStrings.ERROR_ACTIVITY_DETAILS, ex.Message)
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
            If oCommand IsNot Nothing Then
                oCommand.Dispose()
                oCommand = Nothing
            End If
            If conn IsNot Nothing Then
                conn.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Turns up to skipCount reader rows into a key/value map and renders it as HTML into
    ''' wbActivityDetails. Only rows with a negative operation id produce entries, and a later row
    ''' with the same key replaces the earlier value, so the page shows each key once with its last
    ''' value.
    ''' </summary>
    Private Sub WriteReportRows(ByVal oReader As OleDbDataReader, ByVal totalCount As Long, ByVal skipCount As Long)
        ' A fresh builder on each call, so a second report never carries text from the first.
        strbuilder = New StringBuilder()

        Dim mrDicLog As Dictionary(Of String, String) = Nothing

        Try
            WriteHtmlHeader()
            Dim intOpsId As Integer = 0
            Dim intCount As Long = 0
            Dim totalLogCount As Long = 0

            If oReader IsNot Nothing Then
                ' retrieve column values by reading across the data reader
                mrDicLog = New Dictionary(Of String, String)
                ' AndAlso skips Read once the limit is reached, so no extra row is consumed.
                ' Example: skipCount 3 reads at most three rows, and skipCount 0 reads none,
                ' building the page from an empty map.
                Do While intCount < skipCount AndAlso oReader.Read()
                    Try
                        ' When the id column is DBNull, intOpsId is set to 0.
                        ' When the text does not parse, TryParse sets it to 0, and 0 is excluded
                        ' by the next test.
                        If Not oReader(ReportStrings.COLUMN_OPID) Is DBNull.Value Then
                            Integer.TryParse(CStr(oReader(ReportStrings.COLUMN_OPID)), intOpsId)
                        Else
                            intOpsId = 0
                        End If
                        ' Zero, from DBNull or unparsable text, and positive ids still count
                        ' toward the limit but add no entry.
                        If intOpsId < 0 Then
                            ' The key falls back to the source text when the target is DBNull, and
                            ' the value falls back to an empty string when the name is DBNull. If
                            ' both target and source are DBNull, CStr throws and the row goes to
                            ' the catch below.
                            Dim strSourceUrl As String = CStr(IIf(oReader(ReportStrings.TARGET_TEXT) Is DBNull.Value, oReader(ReportStrings.SOURCE_TEXT), oReader(ReportStrings.TARGET_TEXT)))
                            Dim strTargetUrl As String = CStr(IIf(oReader(ReportStrings.COLUMN_OPNAME) Is DBNull.Value, "", oReader(ReportStrings.COLUMN_OPNAME)))
                            ' Example: a row keyed A with name X, then a row keyed A with name Y,
                            ' leaves the single entry A with value Y.
                            If mrDicLog.Count > 0 Then
                                If mrDicLog.ContainsKey(strSourceUrl) Then
                                    mrDicLog(strSourceUrl) = strTargetUrl
                                Else
                                    mrDicLog.Add(strSourceUrl, strTargetUrl)
                                End If
                            Else
                                mrDicLog.Add(strSourceUrl, strTargetUrl)
                            End If

                            totalLogCount += 1

                        End If
                        ' Counting happens only after a row is processed without error, so a row
                        ' that throws does not count toward skipCount and one more row may be
                        ' read.
                        intCount += 1
                    Catch ex As Exception
                        LogManager.Instance().WriteToLog(ReportStrings.ERROR_S, ReportStrings.ERROR_ACTIVITY, ex.Message)
                    End Try
                Loop
            End If
            ' Sections are appended in page order: summary, column headers, one row per entry,
            ' break, separator, count and styles, then the closing tags. Both counts passed here
            ' are the number of distinct keys, not the number of rows read.
            WriteSummaryHeader(mrDicLog.Count)
            WriteColumnHeaders()
            WriteKeyValueRows(mrDicLog)
            WriteSectionBreak()
            WriteSeparator()
            WriteCountSection(mrDicLog.Count)
            WriteDocumentEnd()
            WriteClosing()
            If strbuilder IsNot Nothing Then
                ' Assigning DocumentText replaces whatever the browser showed before with the
                ' finished page.
                wbActivityDetails.DocumentText = strbuilder.ToString()
            End If
        Catch ex As Exception
            LogManager.Instance().WriteToLog(ReportStrings.ERROR_S, ReportStrings.OUTERERROR_ACTIVITYDETAILS, ex.Message)
        Finally
            If mrDicLog IsNot Nothing Then
                mrDicLog = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' ReportWriter that sends rows to the report form's grid or tree instead of a file. Each
    ''' constructor binds exactly one target, a DataGridView, a ContentTree or a single GridRow, and
    ''' leaves the other two Nothing, so only members that use the bound target work on a given
    ''' instance. TotalRowCount and PageRowCount read the same counter.
    ''' </summary>
    Private Class GridExporter
        Implements ReportWriter

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal lstView As DataGridView, ByVal text As String)
            mActivityLogx = activityForm
            mGridView = lstView
            ' Only the grid-bound instance tracks the mouse, to switch to a hand cursor over link
            ' cells.
            AddHandler mGridView.CellMouseEnter, AddressOf HandleCellMouseEnter
            mStrProcessText = text
        End Sub

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal lstView As ContentTree, ByVal text As String, ByVal IsTreeView As Boolean)
            mActivityLogx = activityForm
            mTreeView = lstView
            mTreeView.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            mStrProcessText = text

        End Sub

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal lstView As GridRow, ByVal text As String, ByVal IsTreeView As Boolean, ByVal doFix As Boolean)
            mActivityLogx = activityForm
            mTreeGridRow = lstView
            mStrProcessText = text

        End Sub

        ''' <summary>
        ''' Fills the bound ContentTree from the given connection string and processed-folder path,
        ''' so it needs the tree-bound constructor.
        ''' </summary>
        Public Sub AddTreeRootRow(ByVal connectionString As String, ByVal folderProcessedPath As String) Implements ReportWriter.AddTreeRootRow
            mActivityLogx.PopulateExportData(mTreeView, connectionString, folderProcessedPath)

        End Sub
        ''' <summary>
        ''' Adds nodes under the bound GridRow, so it needs the row-bound constructor, as used by
        ''' StartExport.
        ''' </summary>
        Public Sub AddSubNode() Implements ReportWriter.AddSubNode
            mActivityLogx.AddTreeNodes(mTreeGridRow)
        End Sub

        ''' <summary>
        ''' Link rows go to AddHighlightedGridRow with the link column index and the path-length
        ''' flag. Other rows go to AddGridRow with top-left alignment, where the header and error
        ''' flags apply; link rows do not pass those two flags.
        ''' </summary>
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False) Implements ReportWriter.AddRow
            If Not isLinkRow Then
                mActivityLogx.AddGridRow(mGridView, values, isHeader, isError, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft)
            Else
                mActivityLogx.AddHighlightedGridRow(mGridView, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit)
            End If
        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "") Implements ReportWriter.AddTreeGridRow
            ' values(0) is read late-bound: NODE_PROPERTY_NAME is fetched with NODE_PROPERTY_ARG
            ' and converted to Boolean to tell a child row from a top-level one. This throws if
            ' the object lacks that property or the value cannot convert to Boolean.
            Dim isChildNode As Boolean = CBool(CallByName(values(0), ReportStrings.NODE_PROPERTY_NAME, CallType.Get, ReportStrings.NODE_PROPERTY_ARG))
            If Not isChildNode Then
                If Not isLinkRow Then
                    mActivityLogx.AddTreeRow(mTreeView, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CInt(index), level)
                Else
                    mActivityLogx.AddTreeLinkRow(mTreeView, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CInt(index), level)
                End If
            Else
                ' Child rows are added under the bound GridRow; CShort throws OverflowException
                ' for an index outside -32768 to 32767.
                If Not isLinkRow Then
                    mActivityLogx.AddChildRow(mTreeGridRow, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CShort(index))
                Else
                    mActivityLogx.AddChildLinkRow(mTreeGridRow, values, isLinkRow, linkColumnIndex, isFilePathExceedsMaxLimit, CShort(index))
                End If
            End If


        End Sub

        Public Sub OnBeginPage() Implements ReportWriter.OnBeginPage

        End Sub

        Public Sub OnEnd() Implements ReportWriter.OnEnd
            NativeHandles.ResetHandle(IntPtr.Zero)
        End Sub

        Public Sub OnEndPage() Implements ReportWriter.OnEndPage
            ' Resets the single counter behind both TotalRowCount and PageRowCount, so the next
            ' page starts from zero.
            mnRowCount = 0
        End Sub

        Public ReadOnly Property ProcessText() As String Implements ReportWriter.ProcessText
            Get
                Return mStrProcessText
            End Get
        End Property

        Public Property TotalRowCount() As Long Implements ReportWriter.TotalRowCount
            Get
                Return mnRowCount
            End Get
            Set(ByVal value As Long)
                mnRowCount = value
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long Implements ReportWriter.PageRowCount
            Get
                Return mnRowCount
            End Get
        End Property

        ''' <summary>
        ''' Cells with a blue foreground are treated as links and get the hand cursor, and any other
        ''' cell gets the default one. For a header cell the index is -1, so the Rows or Cells
        ''' lookup throws and the empty catch leaves the cursor as it was.
        ''' </summary>
        Private Sub HandleCellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            Try
                If mGridView.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.Blue Then
                    mGridView.Cursor = Cursors.Hand
                    Return
                End If
                mGridView.Cursor = Cursors.Default
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' At most one of these three targets is set, by whichever constructor ran.
        ''' </summary>
        Private mGridView As DataGridView = Nothing
        Private mTreeView As ContentTree = Nothing
        Private mTreeGridRow As GridRow = Nothing
        Private mStrProcessText As String
        Private mnRowCount As Long
        ''' <summary>
        ''' The owning report form; every row and node call is forwarded to it.
        ''' </summary>
        Private mActivityLogx As ActivityLogReport

    End Class

    ''' <summary>
    ''' Streams rows into a new two-column sheet named COMP_ACTIVITY in an existing workbook file.
    ''' OnPrepare must come first: it creates the sheet, writes header row 1 and fills the writer,
    ''' document and string-part fields. Then AddRow runs once per data row, and OnEnd closes the
    ''' open sheet elements, the writer and the document. OnBeginPage and OnEndPage only drive the
    ''' form's status updater.
    ''' </summary>
    Private Class ExcelSheetWriter
        Implements ReportWriter, IDisposable

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal filePath As String)
            mActivityLogx = activityForm
            mStrFilePath = filePath
        End Sub
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False) Implements ReportWriter.AddRow
            ' The row number is passed to WriteRow as text and advanced after each row; since data
            ' starts on row 2, the third AddRow after OnPrepare writes row 4.
            mActivityLogx.WriteRow(mspWriter, values, CStr(mRowCount), mSharedStringTablePart)
            mRowCount += 1
        End Sub

        Public Sub OnBeginPage() Implements ReportWriter.OnBeginPage
            ' Marks the shared status updater as not completed while the page is written;
            ' OnEndPage later sets 100 percent and completed.
            mActivityLogx.processStatusUpdater1.SetCompleted(False)
        End Sub

        Public Sub OnEnd() Implements ReportWriter.OnEnd
            ' The two end elements close SheetData and then Worksheet, which AddSheetWithHeaders
            ' left open. Clearing the fields leaves nothing for a later Dispose to close twice.
            mspWriter.WriteEndElement()
            mspWriter.WriteEndElement()
            mspWriter.Close()
            mspWriter = Nothing
            mSpreadSheet.Close()
            mSpreadSheet = Nothing
        End Sub

        Public Sub OnEndPage() Implements ReportWriter.OnEndPage
            mActivityLogx.processStatusUpdater1.UpdateProgress(ReportStrings.EXPORT_COMPLETE, 100)
            mActivityLogx.processStatusUpdater1.SetCompleted(True)
        End Sub

        Public Sub OnPrepare() Implements ReportWriter.OnPrepare
            'Write headers here
            Dim lstColumnNames As New List(Of String)
            lstColumnNames.Add(ReportStrings.HEADER_OStatusTip)
            lstColumnNames.Add(ReportStrings.SERVERTASK_S)
            ' mspWriter and mSharedStringTablePart are passed ByRef and receive the writer and
            ' string part; the returned document is kept so OnEnd can close it.
            mSpreadSheet = mActivityLogx.AddSheetWithHeaders(mspWriter, mStrFilePath, lstColumnNames, ReportStrings.COMP_ACTIVITY, mSharedStringTablePart)
            mRowCount = 2
        End Sub

        Public ReadOnly Property ProcessText() As String Implements ReportWriter.ProcessText
            Get
                Return ReportStrings.WRITING_EXCEL
            End Get
        End Property

        ''' <summary>
        ''' Closes the writer and document only if they are still set, which after OnEnd they are
        ''' not. The flag is set even when disposing is False.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue AndAlso disposing Then
                If mspWriter IsNot Nothing Then
                    mspWriter.Close()
                    mspWriter = Nothing
                End If
                If mSpreadSheet IsNot Nothing Then
                    mSpreadSheet.Close()
                    mSpreadSheet = Nothing
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Property TotalRowCount() As Long Implements ReportWriter.TotalRowCount
            Get
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long Implements ReportWriter.PageRowCount
            Get
            End Get
        End Property

        Public Sub OnPrepareTreeView() Implements ReportWriter.OnPrepareTreeView

        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "") Implements ReportWriter.AddTreeGridRow

        End Sub

        Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String) Implements ReportWriter.AddTreeRootRow

        End Sub

        Public Sub AddSubNode() Implements ReportWriter.AddSubNode

        End Sub


        Private mStrFilePath As String = String.Empty
        Private disposedValue As Boolean = False
        Private mActivityLogx As ActivityLogReport
        Private mRowCount As Integer
        ''' <summary>
        ''' Set by OnPrepare through AddSheetWithHeaders; Nothing before OnPrepare and again after
        ''' OnEnd.
        ''' </summary>
        Private mspWriter As OpenXmlWriter
        Private mSpreadSheet As SpreadsheetDocument
        Private mSharedStringTablePart As SharedStringTablePart
    End Class

    ''' <summary>
    ''' Variant of ExcelSheetWriter with a third column, TARGET_TEXT, a sheet named
    ''' COMP_ACTIVITY_NO_LIMIT and its own progress text. The same order applies: OnPrepare before
    ''' AddRow, with OnEnd last. Its Dispose only sets the flag, so OnEnd is where the writer and
    ''' document get closed, and it keeps its field references afterwards.
    ''' </summary>
    Private Class ExcelHeaderSheetWriter
        Implements ReportWriter, IDisposable

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal filePath As String)
            mActivityLogx = activityForm
            mStrFilePath = filePath
        End Sub
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False) Implements ReportWriter.AddRow
            mActivityLogx.WriteRow(mspWriter, values, CStr(mRowCount), mSharedStringTablePart)
            mRowCount += 1
        End Sub

        Public Sub OnBeginPage() Implements ReportWriter.OnBeginPage
            mActivityLogx.processStatusUpdater1.SetCompleted(False)
        End Sub

        ''' <summary>
        ''' Closes SheetData, Worksheet, the writer and the document in that order; the writer is
        ''' closed before the document that owns its part.
        ''' </summary>
        Public Sub OnEnd() Implements ReportWriter.OnEnd
            mspWriter.WriteEndElement()
            mspWriter.WriteEndElement()
            mspWriter.Close()
            mSpreadSheet.Close()
        End Sub

        Public Sub OnEndPage() Implements ReportWriter.OnEndPage
            mActivityLogx.processStatusUpdater1.UpdateProgress(ReportStrings.SPLIT_COMPLETE, 100)
            mActivityLogx.processStatusUpdater1.SetCompleted(True)
        End Sub

        Public Sub OnPrepare() Implements ReportWriter.OnPrepare
            'Write headers here
            Dim lstColumnNames As New List(Of String)
            lstColumnNames.Add(ReportStrings.HEADER_OStatusTip)
            lstColumnNames.Add(ReportStrings.SERVERTASK_S)
            lstColumnNames.Add(ReportStrings.TARGET_TEXT)
            mSpreadSheet = mActivityLogx.AddSheetWithHeaders(mspWriter, mStrFilePath, lstColumnNames, ReportStrings.COMP_ACTIVITY_NO_LIMIT, mSharedStringTablePart)
            ' Data rows start on row 2, directly below the header row.
            mRowCount = 2
        End Sub

        Public ReadOnly Property ProcessText() As String Implements ReportWriter.ProcessText
            Get
                Return ReportStrings.SPLITTING_FILE
            End Get
        End Property

        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

        Public Property TotalRowCount() As Long Implements ReportWriter.TotalRowCount
            Get
            End Get
            Set(ByVal value As Long)
            End Set
        End Property

        Public ReadOnly Property PageRowCount() As Long Implements ReportWriter.PageRowCount
            Get
            End Get
        End Property

        Public Sub OnPrepareTreeView() Implements ReportWriter.OnPrepareTreeView

        End Sub

        Public Sub AddTreeGridRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsMaxLimit As Boolean = False, Optional ByVal index As Integer = 0, Optional ByVal level As String = "") Implements ReportWriter.AddTreeGridRow

        End Sub

        Public Sub AddTreeRootRow(ByVal ConnectionString As String, ByVal FolderProcessedPath As String) Implements ReportWriter.AddTreeRootRow

        End Sub

        Public Sub AddSubNode() Implements ReportWriter.AddSubNode

        End Sub


        Private disposedValue As Boolean = False
        Private mActivityLogx As ActivityLogReport
        Private mStrFilePath As String
        Private mRowCount As Integer
        Private mspWriter As OpenXmlWriter
        Private mSpreadSheet As SpreadsheetDocument
        Private mSharedStringTablePart As SharedStringTablePart
    End Class

    Partial Private Class PagedReportWriter
        Implements ReportWriter, IDisposable

        Public Sub New(ByVal activityForm As ActivityLogReport, ByVal filePath As String)
            mActivityLogx = activityForm
            mStrFilePath = filePath
        End Sub
        Public Sub AddRow(ByVal values() As Object, Optional ByVal isHeader As Boolean = False, Optional ByVal isLinkRow As Boolean = False, Optional ByVal isError As Boolean = False, Optional ByVal linkColumnIndex As Integer = 2, Optional ByVal isFilePathExceedsLimit As Boolean = False) Implements ReportWriter.AddRow
            mActivityLogx.WriteRow(mspWriter, values, CStr(mRowCount), mSharedStringTablePart)
            mRowCount += 1
        End Sub

        ''' <summary>
        ''' Takes the next page's size from the remaining total, at most 1048576 rows per page.
        ''' Example: 2,500,000 remaining gives pages of 1048576, 1048576 and 402848, leaving 0; a
        ''' remaining total of 0 gives a page of 0.
        ''' </summary>
        Public Sub OnBeginPage() Implements ReportWriter.OnBeginPage
            If mTotalrowcount >= 1048576 Then
                mPageCount = 1048576
                mTotalrowcount -= 1048576
            Else
                mPageCount = mTotalrowcount
                mTotalrowcount = 0
            End If
            mActivityLogx.processStatusUpdater1.SetCompleted(False)
        End Sub

        ''' <summary>
        ''' Same closing sequence as the other sheet writers, so the two elements opened by
        ''' AddSheetWithHeaders must still be open when this runs.
        ''' </summary>
        Public Sub OnEnd() Implements ReportWriter.OnEnd
            mspWriter.WriteEndElement()
            mspWriter.WriteEndElement()
            mspWriter.Close()
            mSpreadSheet.Close()
        End Sub

        Public Sub OnEndPage() Implements ReportWriter.OnEndPage
            mActivityLogx.processStatusUpdater1.UpdateProgress(ReportStrings.EXPORT_COMPLETE, 100)
            mActivityLogx.processStatusUpdater1.SetCompleted(True)
        End Sub


        Private disposedValue As Boolean = False
        Private mActivityLogx As ActivityLogReport
        Private mStrFilePath As String
        ''' <summary>
        ''' Rows not yet assigned to a page; each OnBeginPage reduces it by the size of the page it
        ''' starts.
        ''' </summary>
        Private mTotalrowcount As Long
        ''' <summary>
        ''' Row count of the current page, as set by OnBeginPage.
        ''' </summary>
        Private mPageCount As Long
        Private mspWriter As OpenXmlWriter
        Private mRowCount As Integer
        Private mSharedStringTablePart As SharedStringTablePart
        Private mSpreadSheet As SpreadsheetDocument
    End Class

End Class
End Namespace
