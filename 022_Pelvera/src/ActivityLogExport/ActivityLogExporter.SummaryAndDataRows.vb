' Builds two parts of an activity-log export report through a ReportWriter: a summary read from
' XML result files in the activity log folder, and data rows read from a status database over OLE
' DB. WriteSummaryRows loads a task result and library export settings into a SharePointSession's
' datasets, then writes a job section and, per exported library, its content-type and
' associated-column rows. WriteDataRows runs five count queries, fills four count labels, builds a
' select query whose extra columns follow its style flags, and streams rows page by page for a
' PagedReportWriter or in one pass otherwise. Each method calls OnPrepare before its first AddRow,
' reports progress through UpdateHost and logs failures to ErrorLog instead of throwing.
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.Windows.Application.Logging
Imports LibrarySettingsSchema = Pelvera.DocKIT.AllList.Updating.Schema.LibrarySettings

Namespace ActivityLogExport
Partial Public Class ActivityLogExporter : Inherits AppUtilities.ExportJobBase

    ''' <summary>
    ''' Writes the summary section. It reads two optional XML files from ActivityLogPath into a
    ''' session's datasets, then writes job rows from the single TaskProcessDetails row and, for
    ''' each export library pair, rows from the Library, ContentType, ExternalContentType and
    ''' AssociatedField tables. Failures while loading become a report row, failures on single rows
    ''' are logged and skipped, and anything else is logged by the outer Catch while OnEnd still
    ''' runs in Finally.
    ''' </summary>
    Private Sub WriteSummaryRows(ByVal e As ReportWriter)
        ' Set only when the task result file exists and ReadXml succeeds. It gates the whole job
        ' and list output, so a settings file without a task result file still yields only the
        ' NoJobRecordsFound row.
        Dim bResultLoaded As Boolean = False
        Dim oSession As SharePointSession = Nothing

        Dim strExportResultDetailsXmlFile As String
        Dim strProcessResultFile As String

        Try
            ' OnPrepare has to come before any AddRow; it is paired with the OnEnd in the Finally
            ' block.
            e.OnPrepare()

            Try
                ' Created with empty strings and anonymous authentication. Here it only holds the
                ' NewProcessResult and LibrayExportSettings datasets that the two files are read
                ' into.
                oSession = New SharePointSession("", "", Nothing, Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode.Anonymous)

                ' The path is joined by plain concatenation, so any directory separator has to
                ' come from ActivityLogPath or from the resource file name.
                strExportResultDetailsXmlFile = String.Concat(ActivityLogPath, ResourceStrings.TaskResultFileName)
                If System.IO.File.Exists(strExportResultDetailsXmlFile) Then
                    ' If ReadXml throws, bResultLoaded stays False and the settings file below is
                    ' never read.
                    oSession.NewProcessResult.ReadXml(strExportResultDetailsXmlFile)
                    bResultLoaded = True
                End If

                strProcessResultFile = String.Concat(ActivityLogPath, ResourceStrings.ProcessResultFileName)
                If System.IO.File.Exists(strProcessResultFile) Then
                    ' The settings file is read whether or not the task result file existed; if it
                    ' is absent, this read is simply skipped.
                    oSession.LibrayExportSettings.ReadXml(strProcessResultFile)
                End If

            Catch ex As Exception
                ' A load failure is logged and also written into the report as its first row, so
                ' the reader of the report sees why sections are missing.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReportErrorLogCollectionName, ResourceStrings.ReportErrorLogCategoryDescription, ex.Message)
                e.AddRow(New Object() {ex.Message}, True, False, False, "")
            End Try

            If bResultLoaded Then


                Dim oTaskProcessStatistics As Schema.ExportProcessResult.ListProcessStatisticsDataTable = oSession.NewProcessResult.ListProcessStatistics
                Dim oTaskProcessDetails As Schema.ExportProcessResult.TaskProcessDetailsDataTable = oSession.NewProcessResult.TaskProcessDetails
                Dim oTaskProcessDetailsRow As Schema.ExportProcessResult.TaskProcessDetailsRow = Nothing

                ' The job section is written only when there is exactly one details row. Zero or
                ' several rows skip it, but the list section below still runs.
                If oTaskProcessDetails.Rows.Count = 1 Then

                    oTaskProcessDetailsRow = CType(oTaskProcessDetails.Rows(0), Schema.ExportProcessResult.TaskProcessDetailsRow)

                    If oTaskProcessDetailsRow IsNot Nothing Then

                        Dim bDoesContainExtractionError As Boolean = oTaskProcessDetailsRow.DoesContainExtractionError
                        Dim nTotalTaskErrorCount As Integer = oTaskProcessDetailsRow.TotalTaskErrorCount
                        Dim strDoesMetadataFileExist As String = String.Empty
                        If Not oTaskProcessDetailsRow.IsDoesMetadataFileExistNull Then
                            strDoesMetadataFileExist = oTaskProcessDetailsRow.DoesMetadataFileExist
                        End If
                        ' DoesMetadataFileExist is stored as text. Only an exact match with
                        ' ResourceStrings.TrueText counts as true; a null column becomes an empty
                        ' string and therefore False, which hides the extraction rows below.
                        Dim bDoesMetadataFileExist As Boolean = CBool(IIf(strDoesMetadataFileExist = ResourceStrings.TrueText, True, False))

                        ' Section title row, then a header row whose first cell is left empty so
                        ' that the labels and values line up under the data columns.
                        e.AddRow(New Object() {ResourceStrings.JobSection}, True, False, False, "")
                        e.AddRow(New Object() {"", ResourceStrings.JobDetails, ResourceStrings.ValueHeader}, True, False, False, "")

                        ' Both user names default to NotApplicable, and the source name is
                        ' replaced only when its column is not null.
                        Dim strSourceDomainUserName As String = ResourceStrings.NotApplicable
                        Dim strTargetDomainUserName As String = ResourceStrings.NotApplicable
                        If Not oTaskProcessDetailsRow.IsSourceDomainUserNameNull Then
                            strSourceDomainUserName = oTaskProcessDetailsRow.SourceDomainUserName
                        End If

                        e.AddRow(New Object() {"", ResourceStrings.SPCredentialFor, strSourceDomainUserName}, False, False, False, "")

                        Dim strDoesBatchFileExist As String
                        If TaskType = ResourceStrings.BatchTaskType Then
                            strDoesBatchFileExist = String.Empty
                            If Not oTaskProcessDetailsRow.IsDoesBatchFileExistNull Then
                                strDoesBatchFileExist = oTaskProcessDetailsRow.DoesBatchFileExist
                            End If
                        End If

                        ' The raw metadata text is shown, so an empty cell here means the column
                        ' was null.
                        e.AddRow(New Object() {"", ResourceStrings.DoesMetadataFileExist, strDoesMetadataFileExist}, False, False, False, "")

                        ' Pre-extraction error rows appear only when the metadata file exists.
                        ' When an error was recorded, the row points at ActivityLogPath plus
                        ' TaskExportLogFileName and uses different row flags from the
                        ' NoErrorLogFile case.
                        If bDoesMetadataFileExist Then
                            e.AddRow(New Object() {"", ResourceStrings.PreExtractionError, IIf(bDoesContainExtractionError, ResourceStrings.YesText, ResourceStrings.NoText)}, False, False, False, "")
                            If bDoesContainExtractionError Then
                                e.AddRow(New Object() {"", ResourceStrings.ErrorLogFile, String.Concat(ActivityLogPath, ResourceStrings.TaskExportLogFileName)}, True, True, False, "")
                            Else
                                e.AddRow(New Object() {"", ResourceStrings.ErrorLogFile, ResourceStrings.NoErrorLogFile}, False, False, False, "")
                            End If

                        End If

                        ' A blank row separates the job section from the list section.
                        e.AddRow(New Object() {""}, False, False, False, "")

                    End If

                End If

                If oSession.LibrayExportSettings IsNot Nothing Then
                    Dim oExportLibraryPairs As LibrarySettingsSchema.ExportLibraryPairDataTable = oSession.LibrayExportSettings.ExportLibraryPair
                    Dim oExportLibraryPairsRow As LibrarySettingsSchema.ExportLibraryPairRow
                    Dim nExportLibraryPairIndex As Integer
                    Dim nExportLibraryPairsCount As Integer
                    ' The pair total decides only whether the ListSection header is written; the
                    ' loop below walks the rows itself.
                    Dim nExportLibraryPairTotal As Integer = oExportLibraryPairs.Rows.Count
                    Dim oLibraries As LibrarySettingsSchema.LibraryDataTable = oSession.LibrayExportSettings.Library
                    Dim oContentTypes As LibrarySettingsSchema.ContentTypeDataTable = oSession.LibrayExportSettings.ContentType
                    Dim oLibraryColumnSchema As LibrarySettingsSchema.LibraryColumnDataTable = oSession.LibrayExportSettings.LibraryColumn
                    Dim oAssociatedFieldSchema As LibrarySettingsSchema.AssociatedFieldDataTable = oSession.LibrayExportSettings.AssociatedField
                    Dim oExternalContentTypeSchema As LibrarySettingsSchema.ExternalContentTypeDataTable = oSession.LibrayExportSettings.ExternalContentType

                    nExportLibraryPairsCount = 1

                    If nExportLibraryPairTotal > 0 Then
                        e.AddRow(New Object() {ResourceStrings.ListSection, "", ""}, True, False, False, "")
                    End If
                    Dim sLibraryName As String
                    Dim oLibraryRow As LibrarySettingsSchema.LibraryRow
                    Dim nIndex As Integer
                    ' For each export pair, the library is found by DestinationName through
                    ' Rows.Find, which needs a primary key on the Library table. Pairs whose
                    ' destination has no Library row are skipped without any output.
                    For Each oExportLibraryPairsRow In oExportLibraryPairs.Rows
                        nIndex = oExportLibraryPairsRow.ExportIndex
                        sLibraryName = oExportLibraryPairsRow.DestinationName
                        oLibraryRow = CType(oLibraries.Rows.Find(sLibraryName), LibrarySettingsSchema.LibraryRow)
                        If oLibraryRow Is Nothing Then Continue For
                        ' The visible number comes from the ExportIndex column, not from the loop
                        ' position. For example, pairs with ExportIndex 0 and 2 are shown as "1"
                        ' and "3" followed by ListSection2, and a skipped pair leaves a gap.
                        nExportLibraryPairsCount = nIndex + 1
                        e.AddRow(New Object() {String.Concat(CStr(nExportLibraryPairsCount), ResourceStrings.ListSection2), sLibraryName, oExportLibraryPairsRow.Remarks}, True, False, False, "")

                        ' External content types are filtered on this pair's ExportIndex, while
                        ' the library's content types are filtered on its Name. Both values are
                        ' quoted by StringFormat.Quotes, and both result sets are sorted by name.
                        Dim oExternalContentTypeRows() As DataRow = oExternalContentTypeSchema.Select(ResourceStrings.ExportIndexEqu & Pelvera.Windows.Application.Text.StringFormat.Quotes(nIndex), ResourceStrings.NameColumn)
                        Dim oContentTypeRows() As DataRow = oContentTypes.Select(ResourceStrings.SourceNameEqu & Pelvera.Windows.Application.Text.StringFormat.Quotes(oLibraryRow.Name), ResourceStrings.NameColumn)

                        ' The content-type block, headers included, is written only when the pair
                        ' has external content types; an empty set writes nothing.
                        If oExternalContentTypeRows.Length > 0 Then
                            Dim sExternalContentTypeRowType As String
                            Dim sContentTypeRowExist As String = ResourceStrings.DefaultExistStatus
                            Dim oExternalContentTypesAvailabilty As New List(Of String)
                            Dim oExternalContentTypeRow As LibrarySettingsSchema.ExternalContentTypeRow
                            Dim oContentTypeRow As LibrarySettingsSchema.ContentTypeRow

                            e.AddRow(New Object() {ResourceStrings.ContentTypesSection, ResourceStrings.ContentTypesGroupHeader}, True, False, False, "")
                            e.AddRow(New Object() {"", ResourceStrings.NameColumn, ResourceStrings.ExistsHeader}, True, False, False, "")

                            ' Library content-type names are lower-cased so the lookup below
                            ' ignores case; "Document" and "document" both count as existing.
                            For Each oContentTypeRow In oContentTypeRows
                                oExternalContentTypesAvailabilty.Add(oContentTypeRow.Name.ToLowerInvariant)
                            Next

                            For Each oExternalContentTypeRow In oExternalContentTypeRows
                                ' Each row has its own Try, so one bad row is logged and skipped
                                ' while the rest are still written.
                                Try
                                    sContentTypeRowExist = CStr(IIf(oExternalContentTypesAvailabilty.Contains(oExternalContentTypeRow.Name.ToLowerInvariant), ResourceStrings.TrueText, ResourceStrings.FalseText))
                                    sExternalContentTypeRowType = String.Empty

                                    ' Only Type 0 and Type 2 get a label. Any other value leaves
                                    ' the fourth cell empty.
                                    Select Case oExternalContentTypeRow.Type
                                        Case 0
                                            sExternalContentTypeRowType = ResourceStrings.ListBelongsToWeb
                                        Case 2
                                            sExternalContentTypeRowType = ResourceStrings.ListBelongsToSite
                                    End Select

                                    e.AddRow(New Object() {"", oExternalContentTypeRow.Name, sContentTypeRowExist, sExternalContentTypeRowType}, False, False, False, "")
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReportErrorLogCollectionName, ResourceStrings.ReportErrorLogCategoryDescription, ex.Message)
                                End Try
                            Next
                        End If

                        ' Associated fields for the same ExportIndex are sorted by the
                        ' SourceNameAsc order clause. Their block is written only when at least
                        ' one row matches.
                        Dim oAssociatedFieldRows() As DataRow = oAssociatedFieldSchema.Select(ResourceStrings.ExportIndexEqu & Pelvera.Windows.Application.Text.StringFormat.Quotes(nIndex), ResourceStrings.SourceNameAsc)
                        Dim oAssociatedFieldRow As LibrarySettingsSchema.AssociatedFieldRow
                        Dim bRequired As Boolean = False

                        If oAssociatedFieldRows.Length > 0 Then
                            e.AddRow(New Object() {ResourceStrings.AssociatedColumnSection, ResourceStrings.AssociatedColumnGroupHeader}, True, False, False, "")
                            e.AddRow(New Object() {"", ResourceStrings.ColumnNameHeader, ResourceStrings.ExistsHeader}, True, False, False, "")

                            bRequired = True
                            Dim bColumnRequired As Boolean = False
                            Dim bHasMultipleLookupValues As Boolean = False
                            Dim eSourceType As ProcessManagement.SourceType = ProcessManagement.SourceType.None
                            Dim strLibColumnName As String

                            For Each oAssociatedFieldRow In oAssociatedFieldRows
                                Try
                                    bColumnRequired = oAssociatedFieldRow.Required
                                    eSourceType = CType(oAssociatedFieldRow.SourceType, ProcessManagement.SourceType)
                                    strLibColumnName = oAssociatedFieldRow.Name
                                    ' A non-empty Type gives Name, the separator, Type and End_.
                                    ' An empty Type falls back to SourceColumnName and
                                    ' SourceColumnType closed by EmptyParanthesis. In both cases
                                    ' the Exists value is written as stored.
                                    If oAssociatedFieldRow.Type <> String.Empty Then
                                        strLibColumnName = String.Concat(strLibColumnName, ResourceStrings.LibColumnNameLibColumnType, oAssociatedFieldRow.Type, ResourceStrings.End_)
                                        e.AddRow(New Object() {"", strLibColumnName, oAssociatedFieldRow.Exists}, False, False, False, "")
                                    Else
                                        e.AddRow(New Object() {"", String.Concat(oAssociatedFieldRow.SourceColumnName, ResourceStrings.LibColumnNameLibColumnType, oAssociatedFieldRow.SourceColumnType, ResourceStrings.EmptyParanthesis), oAssociatedFieldRow.Exists}, False, False, False, "")
                                    End If
                                Catch ex As Exception
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReportErrorLogCollectionName, ResourceStrings.ReportErrorLogCategoryDescription, ex.Message)
                                End Try
                            Next
                        End If

                    Next
                End If

            Else
                ' Reached when the task result file is missing or failed to load. The list section
                ' is not attempted in that case.
                e.AddRow(New Object() {ResourceStrings.NoJobRecordsFound}, True, False, False, "")
            End If

            ' The page is closed and progress is forced to 100 only when nothing escaped to the
            ' outer Catch; OnEnd still runs in Finally either way.
            e.OnEndPage()
            UpdateHost.OnProcessStatusUpdate(e.ProcessText, 100)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ReportErrorLogCollectionName, ResourceStrings.ReportErrorLogCategoryDescription, ex.Message)
        Finally
            oSession = Nothing
            e.OnEnd()
        End Try
    End Sub


    ''' <summary>
    ''' Writes the detail rows from the status database. Each optional flag, when True, appends one
    ''' styling column to the select query. Counting and opening the reader happen in a first Try,
    ''' and rows are written in a second Try. The reader and connection stay open between the two
    ''' and are closed in the last Finally.
    ''' </summary>
    Private Sub WriteDataRows(ByVal e As ReportWriter, Optional ByVal bIncludeForeColor As Boolean = True, Optional ByVal bIncludeBackColor As Boolean = True, Optional ByVal bIncludeHorizontalLine As Boolean = True, Optional ByVal bIncludeVerticalLine As Boolean = True)
        Dim oConnection As OleDb.OleDbConnection
        Dim oReader As OleDb.OleDbDataReader
        Dim oCountCommand As OleDb.OleDbCommand
        Dim oReaderCommand As OleDb.OleDbCommand
        Dim nTotalCount As Long
        Dim nSuccessCount As Long
        Dim nErrorCount As Long
        Dim nUpdateCount As Long
        Dim nResumeCount As Long
        Dim strQuery As String
        Dim sbConnectionString As System.Text.StringBuilder

        ' True only after the connection opened, every count query ran and the reader was created.
        ' Without it, the second block writes the NoJobRecordsFound row instead of data.
        Dim bReadSuccess As Boolean = False

        Dim strStatusFileKey As String = ResourceStrings.StatusFileKey
        strQuery = ""
        Try
            ' The connection string is built from the status file path under ActivityLogPath and
            ' StatusFileKey.
            sbConnectionString = New System.Text.StringBuilder(AppUtilities.ConnectionStrings.BuildOleDbConnectionString(String.Concat(ActivityLogPath, ResourceStrings.StatusFileName), strStatusFileKey))
            oConnection = New OleDb.OleDbConnection(sbConnectionString.ToString)
            oConnection.Open()

            nTotalCount = 0
            oCountCommand = New OleDb.OleDbCommand
            oCountCommand.Connection = oConnection
            oCountCommand.CommandText = ResourceStrings.CountTotal
            ' One command object is reused by swapping CommandText for each count. A query with no
            ' result returns Nothing, which Convert.ToInt64 turns into 0. The total becomes the
            ' writer's TotalRowCount and the limit of the non-paged loop.
            nTotalCount = Convert.ToInt64(oCountCommand.ExecuteScalar())

            oCountCommand.CommandText = ResourceStrings.CountSuccess
            nSuccessCount = Convert.ToInt64(oCountCommand.ExecuteScalar())

            oCountCommand.CommandText = ResourceStrings.CountError2
            nErrorCount = Convert.ToInt64(oCountCommand.ExecuteScalar())

            oCountCommand.CommandText = ResourceStrings.CountUpdate
            nUpdateCount = Convert.ToInt64(oCountCommand.ExecuteScalar())

            oCountCommand.CommandText = ResourceStrings.CountResume
            nResumeCount = Convert.ToInt64(oCountCommand.ExecuteScalar())

            ' Each label shows the count followed by its resource suffix; for example, 12
            ' successes display "12" followed by ResourceStrings.Success.
            SuccessCountLabel.Text = String.Concat(CStr(nSuccessCount), ResourceStrings.Success)
            ErrorCountLabel.Text = String.Concat(CStr(nErrorCount), ResourceStrings.Error2)
            UpdateCountLabel.Text = String.Concat(CStr(nUpdateCount), ResourceStrings.Update)
            ResumeCountLabel.Text = String.Concat(CStr(nResumeCount), ResourceStrings.ResumeText)

            Dim strBackColor, strForeColor, strHorizontalLine, strVerticalLine As String

            strBackColor = String.Empty
            strForeColor = String.Empty
            strHorizontalLine = String.Empty
            strVerticalLine = String.Empty

            ' Each flag makes its matching string either the resource column name or empty. Only
            ' non-empty strings are appended to the query below.
            If bIncludeBackColor Then
                strBackColor = ResourceStrings.BackColor_
            Else
                strBackColor = ""
            End If
            If bIncludeForeColor Then
                strForeColor = ResourceStrings.ForeColor_
            Else
                strForeColor = ""
            End If
            If bIncludeHorizontalLine Then
                strHorizontalLine = ResourceStrings.HorizontalLine
            Else
                strHorizontalLine = ""
            End If
            If bIncludeVerticalLine Then
                strVerticalLine = ResourceStrings.VerticalLine
            Else
                strVerticalLine = ""
            End If

            ' With all four flags at their default of True, the query is StartStatement followed
            ' by SelectAs plus a column name four times. With all flags False, it is
            ' StartStatement alone.
            strQuery = ResourceStrings.StartStatement

            If Not String.IsNullOrEmpty(strBackColor) Then
                strQuery = strQuery & ResourceStrings.SelectAs & strBackColor
            End If

            If Not String.IsNullOrEmpty(strForeColor) Then
                strQuery = strQuery & ResourceStrings.SelectAs & strForeColor
            End If

            If Not String.IsNullOrEmpty(strHorizontalLine) Then
                strQuery = strQuery & ResourceStrings.SelectAs & strHorizontalLine
            End If

            If Not String.IsNullOrEmpty(strVerticalLine) Then
                strQuery = strQuery & ResourceStrings.SelectAs & strVerticalLine
            End If

            oReaderCommand = New OleDb.OleDbCommand(strQuery, oConnection)
            ' The reader is left open past this block and is read in the second Try. The
            ' connection stays open for it until the last Finally.
            oReader = oReaderCommand.ExecuteReader()
            bReadSuccess = True
        Catch ex As Exception
            ' On any failure bReadSuccess stays False, so the row block shows NoJobRecordsFound.
            ' The counts read before the failure keep their values.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExportErrorLogCollectionName, ResourceStrings.ExportErrorLogCategoryDescription, New Object() {ResourceStrings.StatusReadFailed, ex.Message})
        Finally
            ' Each command is checked for Nothing because the failure may come before it is
            ' created. Only the command objects are released here.
            If oCountCommand IsNot Nothing Then
                Call oCountCommand.Dispose()
                oCountCommand = Nothing
            End If

            If oReaderCommand IsNot Nothing Then
                Call oReaderCommand.Dispose()
                oReaderCommand = Nothing
            End If
        End Try

        Dim nRowIndex As Long = 0
        Dim nRowTotal As Long = nTotalCount
        Try

            ' TotalRowCount is set before OnPrepare so the writer knows the expected size while
            ' preparing.
            e.TotalRowCount = nTotalCount
            e.OnPrepare()


            ' Cancellation is enabled before any row is written; both loops check
            ' IsCancelRequested after every row.
            UpdateHost.CanCancel = True
            ' Rows are read only when the setup succeeded, the total count is positive and a
            ' reader exists. Otherwise one placeholder row is written.
            If bReadSuccess And (nRowTotal > 0) And oReader IsNot Nothing Then
                Dim nStatusId As Integer = 0
                If TypeOf e Is PagedReportWriter Then
                    ' The paged branch opens one page per outer pass and fills it with up to
                    ' PageRowCount rows. It ends when the writer reports no rows left, a row
                    ' fails, or a cancel is requested.
                    While (e.TotalRowCount > 0) And bReadSuccess
                        Try
                            e.OnBeginPage()
                            nRowIndex = 0
                            ' nRowTotal is reused as the page size, so progress here is measured
                            ' per page. With PageRowCount 50, ten rows give CInt(10 / 50 * 100) =
                            ' 20.
                            nRowTotal = e.PageRowCount
                            While (nRowIndex < nRowTotal) AndAlso oReader.Read
                                Dim dValue1, dValue2, dValue3 As Double
                                dValue1 = 0.0R
                                dValue2 = 0.0R
                                dValue3 = 0.0R


                                ' Cells follow the order JobID, CreatedOn, ModifiedOn, SourcePath,
                                ' TargetPath, error, Status. Null values become "". The error cell
                                ' holds ErrorImage only when a message exists, and the message
                                ' text itself goes in the last argument.
                                e.AddRow(New Object() {IIf(oReader(ResourceStrings.JobID) Is DBNull.Value, "", oReader(ResourceStrings.JobID)), IIf(oReader(ResourceStrings.CreatedOn) Is DBNull.Value, "", oReader(ResourceStrings.CreatedOn)), IIf(oReader(ResourceStrings.ModifiedOn) Is DBNull.Value, "", oReader(ResourceStrings.ModifiedOn)), IIf(oReader(ResourceStrings.SourcePath) Is DBNull.Value, "", oReader(ResourceStrings.SourcePath)), IIf(oReader(ResourceStrings.TargetPath) Is DBNull.Value, "", oReader(ResourceStrings.TargetPath)), IIf(oReader(ResourceStrings.ErrorMessage) Is DBNull.Value, Nothing, ErrorImage), IIf(oReader(ResourceStrings.Status) Is DBNull.Value, "", oReader(ResourceStrings.Status))}, False, False, False, CStr(IIf(oReader(ResourceStrings.ErrorMessage) Is DBNull.Value, "", oReader(ResourceStrings.ErrorMessage))))

                                nRowIndex = nRowIndex + 1
                                UpdateHost.OnProcessStatusUpdate(e.ProcessText, CInt((nRowIndex / nRowTotal) * 100))
                                If UpdateHost.IsCancelRequested Then Exit While
                            End While
                        Catch ex As Exception
                            ' A row failure ends the outer loop through bReadSuccess. It is logged
                            ' and shown in a message box owned by UpdaterUI, and the Finally below
                            ' still closes the page.
                            bReadSuccess = False
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExportErrorLogCollectionName, ResourceStrings.ExportErrorLogCategoryDescription, New Object() {ResourceStrings.RowReadFailed, ex.Message})
                            MessageBox.Show(UpdateHost.UpdaterUI, ex.Message, e.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit While
                        Finally
                            Call e.OnEndPage()
                        End Try

                        ' A cancel inside the inner loop only leaves that loop, so it is checked
                        ' again after the page is closed.
                        If UpdateHost.IsCancelRequested Then Exit While
                    End While
                Else
                    ' The single-pass branch is limited by the total count, so progress is
                    ' relative to all rows. With 200 rows, fifty rows give 25.
                    While (nRowIndex < nRowTotal) AndAlso oReader.Read()
                        Dim dValue1, dValue2, dValue3 As Double
                        dValue1 = 0.0R
                        dValue2 = 0.0R
                        dValue3 = 0.0R


                        ' TryParse sets nStatusId to 0 when the text is not an integer. A null
                        ' StatusId keeps the previous row's value.
                        If oReader(ResourceStrings.StatusId) IsNot DBNull.Value Then
                            Integer.TryParse(CStr(oReader(ResourceStrings.StatusId)), nStatusId)
                        End If

                        ' This branch writes eight cells starting with CreatedOn, then JobID, and
                        ' then the same columns as the paged branch. Null handling and the error
                        ' message argument are the same as in the paged branch.
                        e.AddRow(New Object() {IIf(oReader(ResourceStrings.CreatedOn) Is DBNull.Value, "", oReader(ResourceStrings.CreatedOn)), IIf(oReader(ResourceStrings.JobID) Is DBNull.Value, "", oReader(ResourceStrings.JobID)), IIf(oReader(ResourceStrings.CreatedOn) Is DBNull.Value, "", oReader(ResourceStrings.CreatedOn)), IIf(oReader(ResourceStrings.ModifiedOn) Is DBNull.Value, "", oReader(ResourceStrings.ModifiedOn)), IIf(oReader(ResourceStrings.SourcePath) Is DBNull.Value, "", oReader(ResourceStrings.SourcePath)), IIf(oReader(ResourceStrings.TargetPath) Is DBNull.Value, "", oReader(ResourceStrings.TargetPath)), IIf(oReader(ResourceStrings.ErrorMessage) Is DBNull.Value, Nothing, ErrorImage), IIf(oReader(ResourceStrings.Status) Is DBNull.Value, "", oReader(ResourceStrings.Status))}, False, False, False, CStr(IIf(oReader(ResourceStrings.ErrorMessage) Is DBNull.Value, "", oReader(ResourceStrings.ErrorMessage))))

                        nRowIndex = nRowIndex + 1
                        UpdateHost.OnProcessStatusUpdate(e.ProcessText, CInt((nRowIndex / nRowTotal) * 100))

                        If UpdateHost.IsCancelRequested Then Exit While
                    End While
                End If
            Else
                ' Written when the setup failed or the count was zero. The message sits in the
                ' second cell.
                e.AddRow(New Object() {"", ResourceStrings.NoJobRecordsFound}, False, False, False, "")
            End If


            ' Progress is set to 100 even after a cancel, and OnEnd is called only when no
            ' exception reached the Catch below.
            UpdateHost.OnProcessStatusUpdate(e.ProcessText, 100)
            e.OnEnd()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ExportErrorLogCollectionName, ResourceStrings.ExportErrorLogCategoryDescription, New Object() {ResourceStrings.DataRowsSource, ResourceStrings.DataRowsFailed, ex.Message})

        Finally

            Call AppUtilities.ComHandles.Release(IntPtr.Zero)

            ' The reader is closed before its connection, and it is checked for Nothing in case
            ' setup failed before it was created.
            If oReader IsNot Nothing Then
                If Not oReader.IsClosed Then oReader.Close()
                oReader = Nothing
            End If

            ' The connection is closed only if it is still open, then disposed either way.
            If oConnection IsNot Nothing Then
                If oConnection.State <> ConnectionState.Closed Then
                    oConnection.Close()
                End If
                oConnection.Dispose()
                oConnection = Nothing
            End If
        End Try
    End Sub

End Class


End Namespace
