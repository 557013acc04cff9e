' Fills the activity log exporter's summary grid with per-list usage statistics read from an XML
' activity log, followed by a totals row. PopulateActivityGrid loads the log file and selects the
' root's child elements whose identifier attribute matches the product-statistics value. It walks
' them twice: once to sum every counter and size into totals, then again to reparse each element
' and add one row per element. Whether folder transfers occur anywhere in the totals decides,
' before the second pass, if an extra column is inserted and every row gets a folder cell. The
' task type decides whether rows show sizes or file-count suffixes. A missing file or no matching
' element gives a single no-activity row, and exceptions are logged, with load, query and row
' errors also shown in the grid.
Imports Contracts
Imports Controls2
Imports TaskWizard
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Usage

Namespace MappingWizard
Partial Public Class ActivityLogExporter
    Inherits ProcessTaskBase

    ''' <summary>
    ''' Runs PrepareGrid, suspends grid updates and fills the grid, then reports progress per row
    ''' and finally at 100. The outer Finally ends the update and fits the grid even when a step
    ''' throws.
    ''' </summary>
    Private Sub PopulateActivityGrid()

        ' Declared before the outer Try so the Finally can reach it; it is still Nothing there
        ' only when the cast fails.
        Dim m_objGrid As DataGridView = Nothing

        Try
            ' DirectCast throws InvalidCastException when summaryControl is not a GridContainer. That
            ' exception goes to the outermost Catch, which only logs, so the grid gets no row at
            ' all.
            m_objGrid = DirectCast(summaryControl, GridContainer).ContentView
            ' PrepareGrid runs before any row or column is added, and the later column inserts at
            ' positions 3 and 2 and the value count of each row depend on the columns it leaves.
            PrepareGrid(m_objGrid)
            ' Paired with EndControlUpdate in the outer Finally, so every path that gets past this
            ' call also ends the update.
            GridHelper.BeginControlUpdate(m_objGrid)

            Try
                ' Plain concatenation with no separator added between ActivityLogPath and the Log_
                ' resource, so the separator, if one is needed, must already be part of one of
                ' them.
                Dim activityLogFileName As String = ActivityLogPath & ResourceStrings.Log_()

                ' When the file is absent no exception is raised and the grid gets only the
                ' no-activity row from the Else branch further down.
                If System.IO.File.Exists(activityLogFileName) = True Then

                    Dim readerSettings As New System.Xml.XmlReaderSettings()
                    ' Ignore skips a DOCTYPE instead of throwing as Prohibit would, and a Nothing
                    ' resolver means no external resource is fetched while the file is read.
                    readerSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
                    readerSettings.XmlResolver = Nothing
                    Dim activityLogXml As XElement
                    ' XElement.Load reads the whole tree into memory, so disposing the reader at
                    ' End Using does not affect the later queries. A malformed file throws here
                    ' and goes to the inner Catch, which logs it and shows the message as a row.
                    Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(activityLogFileName, readerSettings)
                        activityLogXml = XElement.Load(reader)
                    End Using

                    ' The query is deferred: it runs when Count is read and again at each ToList,
                    ' each time over the same in-memory tree, so both passes see the same elements
                    ' in the same order. Only direct children of the root are checked, and each
                    ' one must carry the identifier attribute, because reading Value of a missing
                    ' attribute throws when the query runs and sends control to the inner Catch.
                    Dim result As IEnumerable(Of XElement) = (From elements In activityLogXml.Elements Where elements.Attribute(ResourceStrings.IdentifierName_()).Value = ResourceStrings.ProductStat_())

                    'Totals
                    Dim UploadFileCount As Integer = 0
                    ' Running totals, filled by the first pass only. The size totals are Doubles
                    ' summed from the raw attribute values and turned into display strings only
                    ' after that pass ends.
                    Dim UploadRecordsFilesCount As Integer = 0
                    Dim UploadFileSizeSize As Double = 0
                    Dim UploadFileSize As String = String.Empty
                    Dim DownloadFileCount As Integer = 0
                    Dim DownloadRecordFilesCount As Integer = 0
                    Dim DownloadFileCount_Lib As Integer = 0
                    Dim DownloadRecordFilesCount_Lib As Integer = 0
                    Dim FolderUploadFileCount As Integer = 0
                    Dim FolderDownloadFileCount As Integer = 0
                    Dim UploadFileCount_Lib As Integer = 0
                    Dim UploadRecordsFilesCount_Lib As Integer = 0
                    Dim DownloadFileSizeSize As Double = 0
                    Dim UploadFileSizeSize_Lib As Double = 0
                    Dim DownloadFileSizeSize_Lib As Double = 0
                    Dim DownloadFileSize As String = String.Empty
                    Dim UploadFileSize_Lib As String = String.Empty
                    Dim DownloadFileSize_Lib As String = String.Empty

                    ' A query expression is never Nothing, so Count > 0 is the real test here. It
                    ' chooses between the two passes and the no-activity row, and it guarantees
                    ' Itemcount is at least 1 for the progress division below.
                    If result IsNot Nothing AndAlso result.Count > 0 Then

                        ' Index counts elements in the second pass and serves both as the
                        ' displayed row number and as the trigger for the one-time column insert.
                        Dim Index As Integer = 0
                        Dim Itemcount As Integer = result.Count

                        ' Built once, before either pass. It is inserted at most once, on the
                        ' first row of the second pass, and only when the folder totals are
                        ' non-zero.
                        Dim NewColumn As DataGridViewColumn = New DataGridViewColumn()
                        NewColumn.CellTemplate = New DataGridViewTextBoxCell()
                        NewColumn.Name = ResourceStrings.FileSize_File()
                        NewColumn.HeaderText = ResourceStrings.FileSize_()

                        ' First pass: only its additions to the totals are used after the loop.
                        For Each result_item As XElement In result.ToList()

                            ' Reset for each element, so a failure on one element cannot carry
                            ' values over from the previous one.
                            Dim UploadFileCount_Temp As Integer = 0
                            Dim UploadRecordsFilesCount_Temp As Integer = 0
                            Dim UploadFileSizeSize_Temp As Double = 0
                            Dim UploadFileSize_Temp As String = String.Empty
                            Dim DownloadFileCount_Temp As Integer = 0
                            Dim DownloadRecordFilesCount_Temp As Integer = 0
                            Dim UploadFileCount_Lib_Temp As Integer = 0
                            Dim UploadRecordsFilesCount_Lib_Temp As Integer = 0
                            Dim FolderUploadFileCount_Temp As Integer = 0
                            Dim FolderDownloadFileCount_Temp As Integer = 0
                            Dim DownloadFileCount_Lib_Temp As Integer = 0
                            Dim DownloadRecordFilesCount_Lib_Temp As Integer = 0
                            Dim DownloadFileSizeSize_Temp As Double = 0
                            Dim DownloadFileSizeSize_Lib_Temp As Double = 0
                            Dim UploadFileSizeSize_Lib_Temp As Double = 0
                            Dim DownloadFileSize_Temp As String = String.Empty
                            Dim UploadFileSize_Lib_Temp As String = String.Empty
                            Dim DownloadFileSize_Lib_Temp As String = String.Empty
                            Dim Listname As String = String.Empty

                            ' All parsing and all additions to the totals share this Try, and the
                            ' additions come last. An element with any missing or unparsable
                            ' attribute therefore adds nothing to any total, though it still gets
                            ' a row in the second pass.
                            Try
                                Listname = result_item.Attribute(ResourceStrings.Listname_()).Value
                                UploadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.UploadFileCount_()).Value)
                                UploadRecordsFilesCount_Temp = CInt(result_item.Attribute(ResourceStrings.RecordFiles_()).Value)
                                UploadFileSizeSize_Temp = CDbl(result_item.Attribute(ResourceStrings.UploadFileSize_()).Value)
                                ' The attribute value is multiplied by 1024 and passed to
                                ' ConvertSize as a string, e.g. 2.5 becomes "2560"; an exact 0.0
                                ' yields NA_ instead. IIf evaluates both arguments, so ConvertSize
                                ' is called even for zero and only the returned string differs.
                                UploadFileSize_Temp = CStr(IIf(UploadFileSizeSize_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize_Temp * 1024.0))))
                                ' Only the two download counts treat an empty attribute as 0. The
                                ' other counters go through CInt, which throws on an empty string
                                ' and abandons the rest of the element.
                                DownloadFileCount_Temp = If(String.IsNullOrEmpty(result_item.Attribute(ResourceStrings.DownloadFileCount_()).Value), 0, Convert.ToInt32(result_item.Attribute(ResourceStrings.DownloadFileCount_()).Value))
                                DownloadRecordFilesCount_Temp = If(String.IsNullOrEmpty(result_item.Attribute(ResourceStrings.DownloadRecordFile_Count()).Value), 0, Convert.ToInt32(result_item.Attribute(ResourceStrings.DownloadRecordFile_Count()).Value))
                                UploadFileCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.UploadFileCount_Lib()).Value)
                                DownloadFileCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.DownloadFileCount_Lib()).Value)
                                DownloadFileSizeSize_Temp = CDbl(result_item.Attribute(ResourceStrings.DownloadFileSize_Count()).Value)
                                UploadFileSizeSize_Lib_Temp = CDbl(result_item.Attribute(ResourceStrings.UploadFileSize_Lib()).Value)
                                DownloadFileSizeSize_Lib_Temp = CDbl(result_item.Attribute(ResourceStrings.DownloadFileSize_Count_Lib()).Value)
                                UploadRecordsFilesCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.RecordFiles_Lib()).Value)
                                DownloadRecordFilesCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.DownloadFileSize_Lib()).Value)
                                FolderUploadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.FolderUploadFileCount()).Value)
                                FolderDownloadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.FolderDownloadFileCount()).Value)
                                DownloadFileSize_Temp = CStr(IIf(DownloadFileSizeSize_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize_Temp * 1024.0))))
                                UploadFileSize_Lib_Temp = CStr(IIf(UploadFileSizeSize_Lib_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize_Lib_Temp * 1024.0))))
                                DownloadFileSize_Lib_Temp = CStr(IIf(DownloadFileSizeSize_Lib_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize_Lib_Temp * 1024.0))))

                                ' Reached only after every attribute of the element has parsed, so
                                ' the totals never hold part of an element.
                                UploadFileCount += UploadFileCount_Temp
                                UploadRecordsFilesCount += UploadRecordsFilesCount_Temp
                                UploadFileSizeSize += UploadFileSizeSize_Temp
                                DownloadFileCount += DownloadFileCount_Temp
                                DownloadRecordFilesCount += DownloadRecordFilesCount_Temp
                                DownloadFileCount_Lib += DownloadFileCount_Lib_Temp
                                DownloadRecordFilesCount_Lib += DownloadRecordFilesCount_Lib_Temp
                                UploadFileCount_Lib += UploadFileCount_Lib_Temp
                                UploadRecordsFilesCount_Lib += UploadRecordsFilesCount_Lib_Temp
                                DownloadFileSizeSize += DownloadFileSizeSize_Temp
                                UploadFileSizeSize_Lib += UploadFileSizeSize_Lib_Temp
                                DownloadFileSizeSize_Lib += DownloadFileSizeSize_Lib_Temp
                                FolderUploadFileCount += FolderUploadFileCount_Temp
                                FolderDownloadFileCount += FolderDownloadFileCount_Temp

                            Catch ex As Exception
                                ' Logs and continues with the next element, so one bad element
                                ' does not stop the pass.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ActivityLogWriter(), ResourceStrings.ActivityLog_View_Failure(), ex.Message)
                            End Try

                        Next

                        ' Same times-1024 and zero-to-NA_ rule as the per-element sizes, applied
                        ' to the sums. For example, element sizes 1.5 and 0.5 sum to 2.0, which is
                        ' passed on as "2048", and a total is NA_ only when its sum is exactly
                        ' 0.0.
                        UploadFileSize = CStr(IIf(UploadFileSizeSize.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize * 1024.0))))
                        DownloadFileSize = CStr(IIf(DownloadFileSizeSize.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize * 1024.0))))
                        UploadFileSize_Lib = CStr(IIf(UploadFileSizeSize_Lib.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize_Lib * 1024.0))))
                        DownloadFileSize_Lib = CStr(IIf(DownloadFileSizeSize_Lib.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize_Lib * 1024.0))))

                        ' Second pass: reparses every element to build its row. The totals are
                        ' already final, so the folder test below gives the same answer for every
                        ' row.
                        For Each result_item As XElement In result.ToList()

                            ' Fresh for each element. When parsing stops part way, fields read
                            ' before the failure keep their values and the rest stay 0 or empty.
                            ' For example, if the RecordFiles_ attribute is missing, the row shows
                            ' Listname and the upload file count, zeros elsewhere, and empty size
                            ' text rather than NA_.
                            Dim UploadFileCount_Temp As Integer = 0
                            Dim UploadRecordsFilesCount_Temp As Integer = 0
                            Dim UploadFileSizeSize_Temp As Double = 0
                            Dim UploadFileSize_Temp As String = String.Empty
                            Dim DownloadFileCount_Temp As Integer = 0
                            Dim DownloadRecordFilesCount_Temp As Integer = 0
                            Dim UploadFileCount_Lib_Temp As Integer = 0
                            Dim UploadRecordsFilesCount_Lib_Temp As Integer = 0
                            Dim DownloadFileCount_Lib_Temp As Integer = 0
                            Dim FolderUploadFileCount_Temp As Integer = 0
                            Dim FolderDownloadFileCount_Temp As Integer = 0
                            Dim DownloadRecordFilesCount_Lib_Temp As Integer = 0
                            Dim DownloadFileSizeSize_Temp As Double = 0
                            Dim DownloadFileSizeSize_Lib_Temp As Double = 0
                            Dim UploadFileSizeSize_Lib_Temp As Double = 0
                            Dim DownloadFileSize_Temp As String = String.Empty
                            Dim UploadFileSize_Lib_Temp As String = String.Empty
                            Dim DownloadFileSize_Lib_Temp As String = String.Empty
                            Dim Listname As String = String.Empty

                            Try
                                Listname = result_item.Attribute(ResourceStrings.Listname_()).Value
                                UploadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.UploadFileCount_()).Value)
                                UploadRecordsFilesCount_Temp = CInt(result_item.Attribute(ResourceStrings.RecordFiles_()).Value)
                                UploadFileSizeSize_Temp = CDbl(result_item.Attribute(ResourceStrings.UploadFileSize_()).Value)
                                FolderUploadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.FolderUploadFileCount()).Value)
                                FolderDownloadFileCount_Temp = CInt(result_item.Attribute(ResourceStrings.FolderDownloadFileCount()).Value)
                                UploadFileSize_Temp = CStr(IIf(UploadFileSizeSize_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize_Temp * 1024.0))))
                                DownloadFileCount_Temp = If(String.IsNullOrEmpty(result_item.Attribute(ResourceStrings.DownloadFileCount_()).Value), 0, Convert.ToInt32(result_item.Attribute(ResourceStrings.DownloadFileCount_()).Value))
                                DownloadRecordFilesCount_Temp = If(String.IsNullOrEmpty(result_item.Attribute(ResourceStrings.DownloadRecordFile_Count()).Value), 0, Convert.ToInt32(result_item.Attribute(ResourceStrings.DownloadRecordFile_Count()).Value))
                                UploadFileCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.UploadFileCount_Lib()).Value)
                                DownloadFileCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.DownloadFileCount_Lib()).Value)
                                DownloadFileSizeSize_Temp = CDbl(result_item.Attribute(ResourceStrings.DownloadFileSize_Count()).Value)
                                UploadFileSizeSize_Lib_Temp = CDbl(result_item.Attribute(ResourceStrings.UploadFileSize_Lib()).Value)
                                DownloadFileSizeSize_Lib_Temp = CDbl(result_item.Attribute(ResourceStrings.DownloadFileSize_Count_Lib()).Value)
                                UploadRecordsFilesCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.RecordFiles_Lib()).Value)
                                DownloadRecordFilesCount_Lib_Temp = CInt(result_item.Attribute(ResourceStrings.DownloadFileSize_Lib()).Value)
                                DownloadFileSize_Temp = CStr(IIf(DownloadFileSizeSize_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize_Temp * 1024.0))))
                                UploadFileSize_Lib_Temp = CStr(IIf(UploadFileSizeSize_Lib_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(UploadFileSizeSize_Lib_Temp * 1024.0))))
                                DownloadFileSize_Lib_Temp = CStr(IIf(DownloadFileSizeSize_Lib_Temp.Equals(0.0), ResourceStrings.NA_(), ProductStatisticsManager.ConvertSize(CStr(DownloadFileSizeSize_Lib_Temp * 1024.0))))

                            Catch ex As Exception
                                ' Logs and falls through, so the row is still added with whatever
                                ' was parsed and the numbering stays in step with the elements.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ActivityLogWriter(), ResourceStrings.ActivityLog_View_Failure(), ex.Message)
                            End Try

                            ' Incremented for every element, parsed or not, so the first iteration
                            ' always has Index = 1 and the row numbers run from 1 to Itemcount.
                            Index += 1

                            ' Tests the totals, not this element's folder counts, so either all
                            ' rows carry a folder cell or none do. An element with no folder
                            ' transfers still shows its zeros in that cell when another element
                            ' had some.
                            If FolderUploadFileCount > 0 Or FolderDownloadFileCount > 0 Then
                                ' True when TaskType is neither MyReports nor RecordAnnotations.
                                ' Those two task types get rows without the upload cell, with
                                ' FileCountSuffix_ in place of each colon and size.
                                If Not (TaskType = ResourceStrings.MyReports()) And Not (TaskType = ResourceStrings.RecordAnnotations()) Then
                                    If Index = 1 Then
                                        ' Runs on the first row only. Position 3 matches the
                                        ' folder cell, which is the fourth value of the rows added
                                        ' in this branch.
                                        m_objGrid.Columns.Insert(3, NewColumn)
                                    End If

                                    ' Six values: number and Listname; upload as
                                    ' records\files:size; download as files\records:size, in the
                                    ' opposite order; the folder cell as upload count,
                                    ' OpeningBrace_, download count and ClosingBrace_; then
                                    ' library download and library upload, each count\count:size.
                                    Me.AddRow(m_objGrid, New Object() {Index.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Space_() & Listname,
                                                                       UploadRecordsFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Temp,
                                                                       DownloadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Temp,
                                                                       String.Concat(CStr(FolderUploadFileCount_Temp), ResourceStrings.OpeningBrace_(), CStr(FolderDownloadFileCount_Temp), ResourceStrings.ClosingBrace_()),
                                                                       DownloadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Lib_Temp,
                                                                       UploadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Lib_Temp})
                                Else
                                    ' Position 2 here because these rows have no upload cell,
                                    ' which makes the folder cell their third value.
                                    If Index = 1 Then
                                        m_objGrid.Columns.Insert(2, NewColumn)
                                    End If
                                    ' Five values: the six-value layout above without the upload
                                    ' cell, with FileCountSuffix_ replacing each colon and size.
                                    Me.AddRow(m_objGrid, New Object() {Index.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Space_() & Listname,
                                                                       DownloadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                       String.Concat(CStr(FolderUploadFileCount_Temp), ResourceStrings.OpeningBrace_(), CStr(FolderDownloadFileCount_Temp), ResourceStrings.ClosingBrace_()),
                                                                       DownloadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                       UploadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_()})
                                End If
                            Else
                                ' No folder column in this branch, so the rows are the layouts
                                ' above without the folder cell: five values here and four in the
                                ' Else.
                                If Not (TaskType = ResourceStrings.MyReports()) And Not (TaskType = ResourceStrings.RecordAnnotations()) Then
                                    Me.AddRow(m_objGrid, New Object() {Index.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Space_() & Listname,
                                                                       UploadRecordsFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Temp,
                                                                       DownloadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Temp,
                                                                       DownloadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Lib_Temp,
                                                                       UploadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Lib_Temp})
                                Else
                                    Me.AddRow(m_objGrid, New Object() {Index.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Space_() & Listname,
                                                                       DownloadFileCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                       DownloadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                       UploadFileCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib_Temp.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_()})
                                End If
                            End If

                            ' / is floating-point division and CInt rounds the result. For
                            ' example, 1 of 3 reports 33 and 2 of 3 reports 67 (66.67 rounded).
                            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ProductStatistics_(), CInt((Index / Itemcount) * 100))
                        Next

                        ' The totals row follows the same four layouts as the data rows, using the
                        ' summed values and TotalUsage_Lib_Folder_I as its label.
                        If FolderUploadFileCount > 0 Or FolderDownloadFileCount > 0 Then
                            If Not (TaskType = ResourceStrings.MyReports()) And Not (TaskType = ResourceStrings.RecordAnnotations()) Then
                                ' The folder cell of the totals row uses OpeningBrace_Total where
                                ' data rows use OpeningBrace_.
                                Me.AddTotalRow(m_objGrid, New Object() {ResourceStrings.TotalUsage_Lib_Folder_I(),
                                                                        UploadRecordsFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize,
                                                                        DownloadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize,
                                                                        String.Concat(CStr(FolderUploadFileCount), ResourceStrings.OpeningBrace_Total(), CStr(FolderDownloadFileCount), ResourceStrings.ClosingBrace_()),
                                                                        DownloadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Lib,
                                                                        UploadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Lib})
                            Else
                                Me.AddTotalRow(m_objGrid, New Object() {ResourceStrings.TotalUsage_Lib_Folder_I(),
                                                                        DownloadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                        String.Concat(CStr(FolderUploadFileCount), ResourceStrings.OpeningBrace_Total(), CStr(FolderDownloadFileCount), ResourceStrings.ClosingBrace_()),
                                                                        DownloadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                        UploadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_()})
                            End If
                        Else
                            If Not (TaskType = ResourceStrings.MyReports()) And Not (TaskType = ResourceStrings.RecordAnnotations()) Then
                                Me.AddTotalRow(m_objGrid, New Object() {ResourceStrings.TotalUsage_Lib_Folder_I(),
                                                                        UploadRecordsFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize,
                                                                        DownloadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize,
                                                                        DownloadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & DownloadFileSize_Lib,
                                                                        UploadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Colon_() & UploadFileSize_Lib,
                                                                        ""})
                            Else
                                Me.AddTotalRow(m_objGrid, New Object() {ResourceStrings.TotalUsage_Lib_Folder_I(),
                                                                        DownloadFileCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                        DownloadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & DownloadRecordFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                        UploadFileCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.Backslash_() & UploadRecordsFilesCount_Lib.ToString(ResourceStrings.NumberFormat_()) & ResourceStrings.FileCountSuffix_(),
                                                                        ""})
                            End If
                        End If
                    Else
                        ' Reached when no element matches. A single formatted row with the
                        ' no-activity text is added, and no column is inserted and no totals row
                        ' is added.
                        Me.AddFormattedRow(m_objGrid, New Object() {ResourceStrings.NoActivityFound_()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                    End If

                Else
                    ' The same single no-activity row, here for a missing log file.
                    Me.AddFormattedRow(m_objGrid, New Object() {ResourceStrings.NoActivityFound_()}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
                End If

            Catch ex As Exception
                ' Catches failures in loading, querying and adding rows. Rows already added stay
                ' in the grid, and the message is appended below them as one more row.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ActivityLogWriter(), ResourceStrings.ActivityLog_View_Failure(), ex.Message)
                Me.AddFormattedRow(m_objGrid, New Object() {ex.Message}, True, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopLeft, "")
            End Try

            ' Sent on every path that gets past BeginControlUpdate, so progress ends at 100 even
            ' after no-activity or error rows.
            ProgressNotifier.OnProcessStatusUpdate(ResourceStrings.ProductStatistics_(), 100)

        Catch ex As Exception
            ' Also catches errors from PrepareGrid, BeginControlUpdate or the inner Catch itself,
            ' and only logs them without adding a row.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ActivityLogWriter(), ResourceStrings.ActivityLog_View_Failure(), ex.Message)
        Finally
            ' Runs on every path, so an update started by BeginControlUpdate is always ended.
            GridHelper.EndControlUpdate(m_objGrid)
            ' Runs after EndControlUpdate and also runs when filling the grid has failed.
            GridHelper.FitToContainer(IntPtr.Zero)
        End Try
    End Sub
End Class
End Namespace
