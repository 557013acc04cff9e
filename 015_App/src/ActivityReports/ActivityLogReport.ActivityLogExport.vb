' Exports one activity log, picked by its id, into a ReportWriter as tree-grid rows read through
' OLE DB. The single method first opens an input connection, counts the matching records and fills
' the site, web, list and item count labels. It then opens an input reader whose query gains extra
' union clauses depending on the content and property options, and a second reader over the
' activity-log output source that is kept in step with the input rows. Rows are written page by
' page for a PagedReportWriter, or in one pass otherwise, with progress and cancellation handled
' through processStatusUpdater1. Both readers and the input connection are closed at the end.
Imports System.Data.OleDb
Imports System.Text
Imports App.Export.Forms
Imports Logging

Namespace ActivityReports

    Partial Public Class ActivityLogReport
        Inherits AppEnvironment.ReportBase


        ''' <summary>
        ''' Each stage has its own Try block, so a failure in one is logged and the method carries
        ''' on. If the input reader cannot be opened, HasInputData stays False and a single details
        ''' row is written instead of data rows. The lid is trimmed and its single quotes doubled
        ''' before it is joined into each query, so an id a'b becomes a''b and stays inside the SQL
        ''' string literal.
        ''' </summary>
        Private Sub ExportActivityLog(ByVal exporter As ReportWriter, ByVal lid As String, Optional ByVal IncludeContents As Boolean = True, Optional ByVal IncludeItemVersions As Boolean = True, Optional ByVal IncludeItemProperties As Boolean = True, Optional ByVal IncludeItemAttachments As Boolean = True)
            ' These connections and readers are declared outside the Try blocks because they must
            ' live through every later stage and reach the cleanup in the last Finally.
            Dim oleDbConnectionInput As OleDbConnection = Nothing
            Dim oleDbDataReaderInput As OleDbDataReader = Nothing
            Dim oleDbConnectionOutput As OleDbConnection = Nothing
            Dim oleDbDataReaderOutput As OleDbDataReader = Nothing
            Dim oleDbCommandInput As OleDbCommand = Nothing
            Dim inputRecordsCount As Long = 0
            Dim outputRecordsCount As Long = 0
            Dim ListItemSize As Double = 0
            Dim ListItemCount As Double = 0
            Dim currentSiteIndex As Integer = 0
            Dim HasInputData As Boolean = False
            Dim oleDbCommand As OleDbCommand = Nothing
            ' currentPath and decrementAfterRead are class-level fields, not locals, so they are
            ' reset here at the start of each export.
            currentPath = ""
            decrementAfterRead = True
            Dim siteURL As String = ReportStrings.LogOptions_SiteUrl
            Dim Schemasites As Long = 0
            Dim SchemaWebs As Long = 0
            Dim SchemaLists As Long = 0
            Dim SchemaItems As Long = 0
            Dim TotalItems As String = String.Empty
            Dim ActivityLogViewQuery As String = String.Empty
            Dim SPListUrl As String = String.Empty
            Dim ListItemCountText As String = String.Empty
            Dim ListItemSizeText As String = String.Empty
            Dim ParentFolder As String = String.Empty
            Dim Property1 As String = String.Empty
            Dim Property3 As String = String.Empty

            Try
                ' The built string is used as the connection string of oleDbConnectionInput; it
                ' combines the activity log folder and file name with fixed parts.
                Dim sbDetailsQuery As New StringBuilder(ReportStrings.LogOptions_SelectTotalCount)
                sbDetailsQuery.Append(ActivityLogPath & ReportStrings.LogOptions_ActivityLogFile)
                sbDetailsQuery.Append(ReportStrings.LogOptions_DataSearchFilter)
                oleDbConnectionInput = New OleDbConnection(sbDetailsQuery.ToString)
                oleDbConnectionInput.Open()
                inputRecordsCount = 0
                oleDbCommand = New OleDbCommand
                oleDbCommand.Connection = oleDbConnectionInput
                ' This count of input records for the id becomes exporter.TotalRowCount and is the
                ' row limit in the non-paged branch.
                oleDbCommand.CommandText = ReportStrings.LogOptions_inputselQuery + lid.Trim().Replace("'", "''") + ReportStrings.LogOptions_SingleQuote
                inputRecordsCount = Convert.ToInt64(oleDbCommand.ExecuteScalar())
                ' The same command object is reused for the four schema counts, each one replacing
                ' CommandText and running on the input connection.
                oleDbCommand.CommandText = ReportStrings.LogOptions_SelectTotalSites
                Schemasites = Convert.ToInt64(oleDbCommand.ExecuteScalar())
                oleDbCommand.CommandText = ReportStrings.LogOptions_SelectTotalLists
                SchemaLists = Convert.ToInt64(oleDbCommand.ExecuteScalar())
                oleDbCommand.CommandText = ReportStrings.LogOptions_SelectWebsCount
                SchemaWebs = Convert.ToInt64(oleDbCommand.ExecuteScalar())
                oleDbCommand.CommandText = ReportStrings.LogOptions_SelectTotalItems
                SchemaItems = Convert.ToInt64(oleDbCommand.ExecuteScalar())
                ' Each label shows its count followed by a fixed suffix text.
                lblSiteCount.Text = Schemasites & ReportStrings.SchemaCompare_lblSiteCount
                lblWebCount.Text = SchemaWebs & ReportStrings.Search_lblWebApp
                lblListCount.Text = SchemaLists & ReportStrings.SchemaCompare_lblListCount2
                lblItemCount.Text = SchemaItems & ReportStrings.LinkEditor_lblItemCount
                TotalItems = String.Empty
                ParentFolder = String.Empty
                Property1 = String.Empty
                Property3 = String.Empty
                If IncludeItemVersions Then
                    TotalItems = ReportStrings.LogOptions_IncludeItemVersions
                Else
                    TotalItems = ""
                End If
                ' ParentFolder and Property1 hold extra union clauses that are set only when
                ' contents or item properties are excluded; they stay empty otherwise.
                If Not IncludeContents Then
                    ParentFolder = ReportStrings.LogOptions_ConditionListContents
                Else
                    ParentFolder = ""
                End If
                If Not IncludeItemProperties Then
                    Property1 = ReportStrings.LogOptions_IncludeItemProperties
                End If
                If IncludeItemAttachments Then
                    Property3 = ReportStrings.LogOptions_IncludeItemAttachments
                Else
                    Property3 = ""
                End If
                ActivityLogViewQuery = ReportStrings.LogOptions_queryPref + lid.Trim().Replace("'", "''") + ReportStrings.LogOptions_SingleQuoteCloseBracket
                ' Each non-empty clause is added after a union keyword. With both options on, the
                ' query is just the base query; with both off, two unions are appended.
                If Not String.IsNullOrEmpty(ParentFolder) Then
                    ActivityLogViewQuery = ActivityLogViewQuery + ReportStrings.LogOptions_Union & ParentFolder
                End If
                If Not String.IsNullOrEmpty(Property1) Then
                    ActivityLogViewQuery = ActivityLogViewQuery + ReportStrings.LogOptions_Union & Property1
                End If
                oleDbCommandInput = New OleDbCommand(ActivityLogViewQuery, oleDbConnectionInput)
                ' This reader stays open after this block ends and is read by the export loops; it
                ' is closed only in the last Finally.
                oleDbDataReaderInput = oleDbCommandInput.ExecuteReader()
                ' Set only after ExecuteReader returns, so any exception above leaves it False and
                ' sends the export to the details-only row.
                HasInputData = True
            Catch ex As Exception
                ' The error is logged and not rethrown, so the method continues to the output
                ' reader stage.
                LogManager.Instance.WriteToLog(ReportStrings.LogOptions_constantText1, ReportStrings.LogOptions_loggingAnActivity_constantText1, ReportStrings.LogOptions_Error_message01, ex.Message)
            Finally
                ' Only the commands are disposed here; the input reader and its connection are
                ' kept for the export loops.
                If oleDbCommand IsNot Nothing Then
                    oleDbCommand.Dispose()
                    oleDbCommand = Nothing
                End If
                If oleDbCommandInput IsNot Nothing Then
                    oleDbCommandInput.Dispose()
                    oleDbCommandInput = Nothing
                End If
            End Try

            ' Created outside the Try so that the Finally can dispose it whatever happens inside.
            Dim objCommand As New OleDbCommand
            Try
                ActivityLogViewQuery = ReportStrings.LogOptions_outselQuery + lid.Trim().Replace("'", "''") + ReportStrings.LogOptions_SingleQuoteCloseBracket
                Dim ParentFolder2 As String = ReportStrings.LogOptions_AndListItem + lid.Replace("'", "''") + ReportStrings.LogOptions_SingleQuoteCloseBracket
                ' outputRecordsCount is passed in here. Nothing else in this method changes it
                ' from zero, and every later advance of the output reader requires it to be
                ' positive.
                oleDbDataReaderOutput = OpenReader(ActivityLogPath + ReportStrings.LogOptions_activitylogs, objCommand, ActivityLogViewQuery, ParentFolder2, oleDbConnectionOutput, outputRecordsCount)
                ' Moves to the first output record, so the record is current when ImportRow
                ' handles the first input row. Any exception here, including one from OpenReader,
                ' is only logged.
                oleDbDataReaderOutput.Read()
            Catch ex As Exception

                LogManager.Instance.WriteToLog(ReportStrings.LogOptions_constantText1, ReportStrings.LogOptions_loggingAnActivity_constantText1, ReportStrings.LogOptions_Error_message02, ReportStrings.LogOptions_Error_message01, ex.Message)
            Finally
                If objCommand IsNot Nothing Then
                    objCommand.Dispose()
                    objCommand = Nothing
                End If
            End Try

            ' The optional list details are rebuilt on the form independently of the rows written
            ' to the exporter.
            If chckBxListDetails.Checked Then
                grpBx3.Visible = True
                BuildReportFromDatabase()
            End If

            Dim RowCount As Long = 0
            ' Starts as the total input count. The paged branch overwrites it with the page size
            ' for each page.
            Dim TotalCntDet As Long = inputRecordsCount
            Try
                exporter.TotalRowCount = inputRecordsCount

                exporter.OnPrepareTreeView()
                processStatusUpdater1.ResetProcessState(True)
                ' All three must hold. Otherwise the single details row is written.
                If HasInputData And TotalCntDet > 0 And Not oleDbDataReaderInput Is Nothing Then
                    Dim CurrentPage As Integer = 0
                    Dim SiteIndex As Integer = 0
                    If TypeOf exporter Is PagedReportWriter Then
                        ' The loop goes on while HasInputData is True; it is cleared on cancel, on
                        ' an exception, or after a page that is not filled.
                        While exporter.TotalRowCount > 0 And HasInputData

                            Try
                                Dim treeDoubleUpsize As Double
                                Dim treeDoubleCount As Double
                                exporter.OnBeginPage()
                                RowCount = 0
                                TotalCntDet = exporter.PageRowCount
                                ' RowCount is tested first and AndAlso stops before Read, so no
                                ' row is consumed beyond the page. With a page size of 100, row
                                ' 101 is read at the start of the next page.
                                While (RowCount < TotalCntDet) AndAlso (oleDbDataReaderInput.Read())
                                    treeDoubleCount = 0.0
                                    treeDoubleUpsize = 0.0
                                    ' A DBNull column leaves the value at 0.0. A non-numeric value
                                    ' also ends as 0, since TryParse sets its result to 0 when it
                                    ' fails.
                                    If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) IsNot DBNull.Value Then
                                        Double.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount), treeDoubleCount)
                                    End If
                                    If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnItemsUpSize) IsNot DBNull.Value Then
                                        Double.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnItemsUpSize), treeDoubleUpsize)
                                    End If
                                    ' Physical-file mode adds the attachment name column, giving
                                    ' nine values instead of eight; the upload size goes in as a
                                    ' number.
                                    If ExportOptions.FileOptions.ExportPhysicalFile Then
                                        exporter.AddTreeGridRow(New Object() {
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnSite) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnSite)),
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_varAttachmentname) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_varAttachmentname)),
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount)),
                                            treeDoubleUpsize,
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_BookMark) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_BookMark)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_Message) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_Message)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorCode) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorCode)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg))
                                        }, False, False, False, 2, False)

                                    Else
                                        exporter.AddTreeGridRow(New Object() {
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnSite) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnSite)),
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist)),
                                            If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount)),
                                            treeDoubleUpsize,
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_BookMark) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_BookMark)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_Message) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_Message)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorCode) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorCode)),
                                            If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg))
                                        }, False, False, False, 2, False)
                                    End If
                                    RowCount = RowCount + 1
                                    ' Progress here is relative to the current page. With a page
                                    ' size of 8, one row gives 12.5, which CInt rounds half to
                                    ' even, giving 12.
                                    processStatusUpdater1.SetProcessState(exporter.ProcessText, CInt(RowCount / TotalCntDet * 100))
                                    ' Cancelling ends the export after the current page. OnEndPage
                                    ' still runs in the Finally.
                                    If processStatusUpdater1.CheckCancel() Then
                                        HasInputData = False
                                        Exit While
                                    End If
                                End While
                                ' A page that is not filled means the reader ran out or the user
                                ' cancelled. For example, 250 rows with a page size of 100 give
                                ' pages of 100, 100 and 50, and the third page ends the loop.
                                If RowCount < TotalCntDet Then
                                    HasInputData = False
                                End If
                            Catch ex As Exception
                                ' Any error stops all further pages after the message box is
                                ' shown. OnEndPage in the Finally still closes the current page.
                                HasInputData = False

                                LogManager.Instance.WriteToLog(ReportStrings.LogOptions_constantText1, ReportStrings.LogOptions_loggingAnActivity_constantText1, ReportStrings.LogOptions_msgex001, ex.Message)
                                MessageBox.Show(processStatusUpdater1.GetParent(), ex.Message, exporter.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)

                            Finally
                                exporter.OnEndPage()
                            End Try
                        End While
                    Else
                        ' Without paging, up to inputRecordsCount rows are read in one pass.
                        While RowCount < TotalCntDet AndAlso oleDbDataReaderInput.Read()

                            Dim treeDoubleCount As Double = 0.0
                            Dim treeDoubleUpsize As Double = 0.0
                            Dim cntstr As String = String.Empty
                            Dim upsizestr As String = String.Empty
                            Dim SiteName As String = String.Empty
                            Dim ParentFoldername As String = String.Empty

                            If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) IsNot DBNull.Value Then
                                Double.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount), treeDoubleCount)
                            End If
                            If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnItemsUpSize) IsNot DBNull.Value Then
                                Double.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnItemsUpSize), treeDoubleUpsize)

                            End If
                            ' CurrentPage and SiteIndex are declared outside the loop. A DBNull
                            ' column keeps the previous row's value, while a non-numeric value
                            ' resets it to 0.
                            If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnFileParent) IsNot DBNull.Value Then
                                Integer.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnFileParent), CurrentPage)
                            End If
                            If oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnParntcnt) IsNot DBNull.Value Then
                                Integer.TryParse(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnParntcnt), SiteIndex)
                            End If

                            ' Trailing slashes are trimmed for display, so a/b// becomes a/b. The
                            ' untrimmed value from the reader is what goes to ImportRow.
                            ParentFoldername = If(oleDbDataReaderInput(ReportStrings.lg_varwmviversion) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_varwmviversion))

                            If Not String.IsNullOrEmpty(ParentFoldername) Then
                                ParentFoldername = ParentFoldername.TrimEnd("/"c)
                            End If

                            ' ImportRow receives the output reader and the shared ListItem
                            ' variables. This method never assigns those variables after setting
                            ' them up, so the list item count and size shown in the rows come only
                            ' from ImportRow.
                            ImportRow(oleDbDataReaderOutput, Convert.ToString(oleDbDataReaderInput(ReportStrings.lg_varwmviversion)), ListItemCountText, ListItemSizeText, ListItemCount, ListItemSize, treeDoubleUpsize, outputRecordsCount, SiteName, "", CInt(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnParntcnt)))
                            ' A zero becomes an empty string so the cell shows blank. For example,
                            ' 0 gives "" and 12.5 gives "12.5".
                            If treeDoubleCount <> CDbl(0) Then cntstr = treeDoubleCount.ToString()
                            If treeDoubleUpsize <> CDbl(0) Then upsizestr = treeDoubleUpsize.ToString()

                            If ExportOptions.FileOptions.ExportPhysicalFile Then

                                ' Convert.ToString turns DBNull into an empty string, so the
                                ' length check below works for missing names.
                                Dim PhysicalFileNameURL As String = Convert.ToString(oleDbDataReaderInput(ReportStrings.lg_varAttachmentname))
                                Dim longFile = False
                                ' A name longer than 247 characters is flagged as long, and the
                                ' flag is passed to the exporter with the row.
                                If PhysicalFileNameURL.Length > 247 Then
                                    longFile = True
                                End If
                                ' The physical-file row has eleven values, with the numeric
                                ' ListItemCount and ListItemSize next to their text forms.
                                ' CurrentPage = -4 is passed as a boolean, and the row's Parntcnt
                                ' value is the last argument.
                                exporter.AddTreeGridRow(
                                    New Object() {ParentFoldername & ReportStrings.LogOptions_Colon,
                                                  If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist)),
                                                  ListItemCountText,
                                                  ListItemCount,
                                                  If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount)),
                                                  If(oleDbDataReaderInput(ReportStrings.lg_varAttachmentname) Is DBNull.Value, "", PhysicalFileNameURL),
                                                  ListItemSizeText,
                                                  ListItemSize,
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_BookMark) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_BookMark)),
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_Message) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_Message)),
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg))
                                                  }, False, True, CurrentPage = -4, 3, longFile, CInt(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnParntcnt)))
                                ' The output reader moves on only when it has records and either
                                ' its current record has a bookmark or SiteIndex is 1. Otherwise
                                ' the same output record is used again for the next input row.
                                If outputRecordsCount > 0 Then
                                    If (Not (oleDbDataReaderOutput(ReportStrings.LogOptions_ObjColumnBookmark) Is DBNull.Value)) Or SiteIndex = 1 Then
                                        oleDbDataReaderOutput.Read()
                                    End If
                                End If
                            Else

                                ' Without physical files the row has eight values, and the upload
                                ' size is the text form that shows blank for zero.
                                exporter.AddTreeGridRow(
                                    New Object() {ParentFoldername & ReportStrings.LogOptions_Colon,
                                                  If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnlist)),
                                                  ListItemCountText,
                                                  If(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnTotalitemcount)),
                                                  upsizestr,
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_BookMark) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_BookMark)),
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_Message) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_Message)),
                                                  If(oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg) Is DBNull.Value, "", oleDbDataReaderInput(ReportStrings.lg_l_ErrorMsg))
                                                  }, False, False, CurrentPage = -4, 2, False, CInt(oleDbDataReaderInput(ReportStrings.LogOptions_ObjColumnParntcnt)))
                                ' This uses the same advance rule as the physical-file branch.
                                ' AndAlso leaves the output reader untouched when it has no
                                ' records.
                                If outputRecordsCount > 0 AndAlso (SiteIndex = 1 Or (Not (oleDbDataReaderOutput(ReportStrings.LogOptions_ObjColumnBookmark) Is DBNull.Value))) Then
                                    oleDbDataReaderOutput.Read()
                                End If
                            End If
                            RowCount = RowCount + 1
                            ' Progress here is relative to the whole export. For example, 50 rows
                            ' out of 200 gives 25.
                            processStatusUpdater1.SetProcessState(exporter.ProcessText, CInt(RowCount / TotalCntDet * 100))
                            If processStatusUpdater1.CheckCancel() Then
                                Exit While
                            End If
                        End While
                    End If
                Else
                    ' With no input data, one details row is written. In physical-file mode it
                    ' moves one column to the right to match the extra attachment column.
                    If ExportOptions.FileOptions.ExportPhysicalFile = False Then

                        exporter.AddRow(New Object() {ReportStrings.LogOptions_LDetails}, False, False, False, 2, False)
                    Else
                        exporter.AddRow(New Object() {"", ReportStrings.LogOptions_LDetails}, False, False, False, 2, False)

                    End If
                End If
                ' Progress is set to 100 whether rows were exported, cancelled or absent.
                processStatusUpdater1.SetProcessState(ReportStrings.LogOptions_msgex002, 100)
            Catch ex As Exception

                LogManager.Instance.WriteToLog(ReportStrings.LogOptions_constantText1, ReportStrings.LogOptions_loggingAnActivity_constantText1, ReportStrings.LogOptions_msgex001, ex.Message)

            Finally
                ' Resources are released in this order: input reader, output reader, then the
                ' input connection the input reader depends on.
                If Not oleDbDataReaderInput Is Nothing Then
                    If Not oleDbDataReaderInput.IsClosed Then
                        oleDbDataReaderInput.Close()
                    End If
                    oleDbDataReaderInput = Nothing
                End If

                If Not oleDbDataReaderOutput Is Nothing Then
                    If Not oleDbDataReaderOutput.IsClosed Then
                        oleDbDataReaderOutput.Close()
                    End If
                    oleDbDataReaderOutput = Nothing
                End If

                ' The connection is closed if still open, then disposed.
                If Not oleDbConnectionInput Is Nothing Then
                    If oleDbConnectionInput.State <> ConnectionState.Closed Then
                        oleDbConnectionInput.Close()
                    End If
                    oleDbConnectionInput.Dispose()
                    oleDbConnectionInput = Nothing
                End If
            End Try
        End Sub

    End Class
End Namespace
