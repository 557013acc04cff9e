' Loads activity-log records from an OLE DB database file under ActivityLogPath and writes them
' into a ReportWriter, either page by page or as tree-grid rows. A first phase runs count queries
' on one connection to fill four summary labels and fix how many rows to read. It then builds the
' select query from optional filters and opens a reader that stays live on that same connection. A
' second phase loads a settings XML file, optionally builds the database report, and then drains
' the reader into the writer while updating and polling a shared progress display for
' cancellation. The writer's OnPrepareTreeView, OnBeginPage/OnEndPage and OnEnd calls bracket the
' rows, and the connection and reader are released only after every row is written.
Imports System.Xml
Imports System.Data.OleDb
Imports System.Text
Imports App.Export.Forms


Namespace ActivityReports
Partial Public Class ActivityLogReport
    Inherits AppEnvironment.ReportBase

    ''' <summary>
    ''' Each of the four flags switches on one filter fragment that is appended to the select query,
    ''' and all default to True. TGR decides the output shape: a PagedReportWriter gets flat rows in
    ''' pages, and any other writer gets tree-grid rows in a single pass.
    ''' </summary>
    Private Sub LoadLogEntries(ByVal TGR As ReportWriter, Optional ByVal SiteCol As Boolean = True, Optional ByVal SiteOper As Boolean = True, Optional ByVal ListOper As Boolean = True, Optional ByVal DocOper As Boolean = True)
        Dim objConn As OleDbConnection = Nothing
        Dim objReader As OleDbDataReader = Nothing
        Dim ObjConnIdentify As OleDbConnection = Nothing
        Dim ObjReaderidentify As OleDbDataReader = Nothing
        Dim ObjCmdIdentify As OleDbCommand = Nothing
        Dim lngCountIdentify As Long = 0
        Dim ObjCmd As OleDbCommand = Nothing
        Dim seloper, strSql, strWhere, modifyuser, objectname, site, user, SelPhysical As String
        Dim intRowCountIdentify As Long
        Dim intRowCount As Long
        Dim TotRecords As Long
        Dim sumPrevious, sumNext As Double
        Dim DataIdentified As Boolean = False
        Dim FrmDt As String
        Dim lngOtherCount As Long
        Dim aphy As Integer = 0
        ' currentPath, currentLevel and IntCount are not locals, so they are reset here at the
        ' start of every load rather than carried over from a previous run.
        currentPath = ""
        FrmDt = ReportStrings.FromDate()
        strSql = ""
        user = ""
        objectname = ""
        site = ""
        currentLevel = -1
        IntCount = 0
        Dim Sufficient_performance_cur As Long
        Dim Sufficient_performance_prev As Long

        Try
            Dim StrConn As New StringBuilder(ReportStrings.ConnectionStringStart())
            StrConn.Append(ActivityLogPath & ReportStrings.DatabaseFileName())
            StrConn.Append(ReportStrings.ConnectionStringEnd())
            ' The connection string is the start text, then ActivityLogPath joined directly to the
            ' database file name, then the end text. ActivityLogPath therefore needs its own
            ' trailing separator.
            objConn = New OleDbConnection(StrConn.ToString)
            objConn.Open()
            lngCountIdentify = 0
            ObjCmdIdentify = New OleDbCommand
            ObjCmdIdentify.Connection = objConn
            ObjCmdIdentify.CommandText = ReportStrings.ActivityCountQuery()
            ' This count becomes both the writer's TotalRowCount and the row limit for the
            ' tree-grid pass. Convert.ToInt64 throws on a DBNull result, which sends control to
            ' the Catch with DataIdentified still False.
            lngCountIdentify = Convert.ToInt64(ObjCmdIdentify.ExecuteScalar())
            ' The one command object is reused for all five scalar queries by swapping
            ' CommandText. Each query runs on the open connection before the reader is created.
            ObjCmdIdentify.CommandText = ReportStrings.TotalCountQuery()

            TotRecords = Convert.ToInt64(ObjCmdIdentify.ExecuteScalar())
            ObjCmdIdentify.CommandText = ReportStrings.CurrentCountQuery()
            Sufficient_performance_cur = Convert.ToInt64(ObjCmdIdentify.ExecuteScalar())
            ObjCmdIdentify.CommandText = ReportStrings.PreviousCountQuery()
            Sufficient_performance_prev = Convert.ToInt64(ObjCmdIdentify.ExecuteScalar())
            ObjCmdIdentify.CommandText = ReportStrings.OtherCountQuery()
            lngOtherCount = Convert.ToInt64(ObjCmdIdentify.ExecuteScalar())
            ' The label names do not match what they show: the "new" label gets the previous count
            ' and the "other" label gets the current count. Keep this pairing when changing either
            ' side.
            LblSitecollectionstotal.Text = CStr(TotRecords) & ReportStrings.TotalCountSuffix()
            LblListoperationnew.Text = CStr(Sufficient_performance_prev) & ReportStrings.PreviousCountSuffix()
            LblListoperationother.Text = CStr(Sufficient_performance_cur) & ReportStrings.CurrentCountSuffix()
            LblSiteoperationold.Text = CStr(lngOtherCount) & ReportStrings.OtherCountSuffix()
            seloper = String.Empty
            strWhere = String.Empty
            modifyuser = String.Empty
            SelPhysical = String.Empty
            If SiteOper Then
                seloper = ReportStrings.SiteOperationFilter()
            Else
                seloper = ""
            End If
            If SiteCol Then
                strWhere = ReportStrings.SiteCollectionFilter()
            Else
                strWhere = ""
            End If
            If ListOper Then
                modifyuser = ReportStrings.ListOperationFilter()
            Else
                modifyuser = ""
            End If
            If DocOper Then
                SelPhysical = ReportStrings.DocumentOperationFilter()
            Else
                SelPhysical = ""
            End If

            ' Only non-empty fragments are appended, each after FilterSeparator. With SiteOper and
            ' DocOper True and the other two False, the query is SelectQuery + sep +
            ' site-operation filter + sep + document filter.
            strSql = ReportStrings.SelectQuery()
            If Not String.IsNullOrEmpty(seloper) Then
                strSql += ReportStrings.FilterSeparator() & seloper
            End If
            If Not String.IsNullOrEmpty(strWhere) Then
                strSql += ReportStrings.FilterSeparator() & strWhere
            End If
            If Not String.IsNullOrEmpty(modifyuser) Then
                strSql += ReportStrings.FilterSeparator() & modifyuser
            End If
            If Not String.IsNullOrEmpty(SelPhysical) Then
                strSql += ReportStrings.FilterSeparator() & SelPhysical
            End If

            ObjCmd = New OleDbCommand(strSql, objConn)
            ' DataIdentified becomes True only after the reader opens. Any earlier failure leaves
            ' it False, and the second phase then writes the no-records row instead of reading.
            ObjReaderidentify = ObjCmd.ExecuteReader()
            DataIdentified = True
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogMethodName(), New Object() {ReportStrings.ConnectErrorText(), ex.Message})
        Finally
            If ObjCmdIdentify IsNot Nothing Then
                ObjCmdIdentify.Dispose()
                ObjCmdIdentify = Nothing
            End If

            If ObjCmd IsNot Nothing Then
                ObjCmd.Dispose()
                ObjCmd = Nothing
            End If
        End Try
        ' This block runs even when the first block failed, so OnEnd and the cleanup in its
        ' Finally always happen.
        Try
        xmlDocument = New XmlDocument()
        ' The settings file path is built the same way as the database path, by plain
        ' concatenation onto ActivityLogPath.
        xmlDocument.Load(ActivityLogPath & ReportStrings.SettingsFileName())
        If ChkDatabaseReport.Checked = True Then
            DatabaseReportPanel.Visible = True
            BuildReportFromDatabase()

        End If

        If Not ExportOptions.FileOptions.ExportPhysicalFile And Not objReader Is Nothing Then
            objReader.Read()
        End If
        Dim SubLogGrid As ExportControls.ContentTree = CType(CType(ContentTreeHost, ContentTreeForm).ContentTreeView, ExportControls.ContentTree)
        intRowCount = 0
        intRowCountIdentify = lngCountIdentify
            ' The paged loop below relies on TotalRowCount and never changes it itself, so it
            ' starts from the activity count taken above.
            TGR.TotalRowCount = lngCountIdentify
            TGR.OnPrepareTreeView()

            ProgressHelper.ShowProgress(True)
            ' This condition requires an open reader and a positive count. The latter also keeps
            ' the tree-grid progress division below from dividing by zero.
            If DataIdentified = True And intRowCountIdentify > 0 And Not ObjReaderidentify Is Nothing Then
                Dim intLevel As Integer = 0
                Dim _SubSiteValue, _SubListvalue As String
                _SubSiteValue = String.Empty
                _SubListvalue = String.Empty

                If TypeOf TGR Is PagedReportWriter Then
                    ' This loop never changes TotalRowCount itself. It ends when TotalRowCount
                    ' reaches zero, a page fails and clears DataIdentified, or the user cancels.
                    ' Cancellation leaves the inner row loop and stops this loop before the next page.
                    Do While TGR.TotalRowCount > 0 And DataIdentified = True And Not ProgressHelper.IsCancelled()
                        Try
                            TGR.OnBeginPage()
                            intRowCount = 0
                            ' The page size comes from the writer and is reread for every page, so
                            ' the limit can change between pages.
                            intRowCountIdentify = TGR.PageRowCount
                            ' AndAlso matters here: Read is not called once the page is full, so
                            ' no row is consumed and then lost at a page boundary. A page size of
                            ' zero writes nothing for that page.
                            Do While intRowCount < intRowCountIdentify AndAlso ObjReaderidentify.Read()
                                Dim intQuota As Double = 0.0
                                Dim usedQuotaValue As Double = 0.0
                                If ObjReaderidentify(ReportStrings.SizeColumn()) IsNot DBNull.Value Then
                                    ' A DBNull check runs first, and TryParse reads in the current
                                    ' culture. A value such as "1024.5" yields 1024.5, while an
                                    ' unparseable value leaves 0.
                                    Double.TryParse(ObjReaderidentify(ReportStrings.SizeColumn()), intQuota)
                                End If
                                If ObjReaderidentify(ReportStrings.UsedSizeColumn()) IsNot DBNull.Value Then
                                    Double.TryParse(ObjReaderidentify(ReportStrings.UsedSizeColumn()), usedQuotaValue)
                                End If
                                ' In physical-file mode the row carries the URL as its third cell,
                                ' so it has nine cells instead of eight. The used size is written
                                ' as the parsed number, not the raw column value.
                                If ExportOptions.FileOptions.ExportPhysicalFile Then

                                    TGR.AddRow(New Object() {IIf(ObjReaderidentify(ReportStrings.NameColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.NameColumn())), IIf(ObjReaderidentify(ReportStrings.TypeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TypeColumn())), IIf(ObjReaderidentify(ReportStrings.UrlColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.UrlColumn())), IIf(ObjReaderidentify(ReportStrings.SizeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.SizeColumn())), usedQuotaValue, IIf(ObjReaderidentify(ReportStrings.ModifiedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedColumn())), IIf(ObjReaderidentify(ReportStrings.ModifiedByColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedByColumn())), IIf(ObjReaderidentify(ReportStrings.CreatedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.CreatedColumn())), IIf(ObjReaderidentify(ReportStrings.StatusColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.StatusColumn()))}, False, False, False, 2, False)
                                Else
                                    TGR.AddRow(New Object() {IIf(ObjReaderidentify(ReportStrings.NameColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.NameColumn())), IIf(ObjReaderidentify(ReportStrings.TypeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TypeColumn())), IIf(ObjReaderidentify(ReportStrings.SizeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.SizeColumn())), usedQuotaValue, IIf(ObjReaderidentify(ReportStrings.ModifiedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedColumn())), IIf(ObjReaderidentify(ReportStrings.ModifiedByColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedByColumn())), IIf(ObjReaderidentify(ReportStrings.CreatedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.CreatedColumn())), IIf(ObjReaderidentify(ReportStrings.StatusColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.StatusColumn()))}, False, False, False, 2, False)
                                End If

                                intRowCount = intRowCount + 1

                                ' The percentage is relative to the current page. For example, 2
                                ' of 3 rows gives 66.67, which CInt turns into 67.
                                ProgressHelper.UpdateProgress(TGR.ProcessText, CInt(intRowCount / intRowCountIdentify * 100))
                                If ProgressHelper.IsCancelled() Then Exit Do
                            Loop
                        Catch ex As Exception
                            ' Clearing DataIdentified stops the outer page loop after this page.
                            ' The message box is owned by the progress window, so it appears over
                            ' it.
                            DataIdentified = False
                            Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogMethodName(), New Object() {ReportStrings.LoadErrorText(), ex.Message})
                            MessageBox.Show(ProgressHelper.OwnerWindow(), ex.Message, TGR.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Finally
                            ' OnEndPage runs for every page that began, including one that failed
                            ' or was cancelled part-way through.
                            TGR.OnEndPage()
                        End Try
                    Loop
                Else
                    ' The tree-grid pass reads at most the activity count taken earlier, not
                    ' necessarily every row the select query returns.
                    Do While intRowCount < intRowCountIdentify AndAlso ObjReaderidentify.Read()
                        Dim intsumPrevious As Double = 0.0
                        Dim intsumNext As Double = 0.0
                        Dim Sumprev As String = String.Empty
                        Dim sumnxt As String = String.Empty
                        Dim Deletedby As String = String.Empty
                        Dim iconIdentifier As String = String.Empty
                        If ObjReaderidentify(ReportStrings.SizeColumn()) IsNot DBNull.Value Then
                            Double.TryParse(ObjReaderidentify(ReportStrings.SizeColumn()), intsumPrevious)
                        End If
                        If ObjReaderidentify(ReportStrings.NextSizeColumn()) IsNot DBNull.Value Then
                            Double.TryParse(ObjReaderidentify(ReportStrings.NextSizeColumn()), intsumNext)
                        End If
                        If ObjReaderidentify(ReportStrings.LevelColumn()) IsNot DBNull.Value Then
                            ' intLevel is declared outside this loop. When a row's level is
                            ' DBNull, the row keeps the previous row's level, while an unparseable
                            ' value sets it to 0.
                            Integer.TryParse(ObjReaderidentify(ReportStrings.LevelColumn()), intLevel)
                        End If
                        If ObjReaderidentify(ReportStrings.IconColumn()) IsNot DBNull.Value Then
                            iconIdentifier = ObjReaderidentify(ReportStrings.IconColumn())
                        End If
                        Deletedby = IIf(ObjReaderidentify(ReportStrings.IconColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.IconColumn()))
                        ' objectname, site, sumNext and sumPrevious are passed in here and then
                        ' placed into the grid row as they stand after this call. ImportRow also
                        ' receives the title through CStr and the Id through CInt.
                        ImportRow(ObjReaderidentify, CStr(ObjReaderidentify(ReportStrings.TitleColumn())), objectname, site, sumNext, sumPrevious, intsumNext, lngCountIdentify, iconIdentifier, Deletedby, CInt(ObjReaderidentify(ReportStrings.IdColumn())))
                        If intsumPrevious <> 0 Then
                            Sumprev = intsumPrevious.ToString()
                        End If
                        ' A zero next-size is shown as an empty cell rather than "0". For example,
                        ' 12.5 becomes "12.5", and 0 stays "".
                        If intsumNext <> 0 Then
                            sumnxt = intsumNext.ToString()
                        End If
                        If ExportOptions.FileOptions.ExportPhysicalFile Then
                            Dim _IdLength As String
                            _IdLength = IIf(ObjReaderidentify(ReportStrings.UrlColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.UrlColumn()))
                            Dim BSafeforLen As Boolean = False

                            ' URLs longer than 247 characters set this flag for AddTreeGridRow. A
                            ' 250-character URL gives True, and one of exactly 247 gives False.
                            If _IdLength.Length > 247 Then
                                BSafeforLen = True
                            End If
                            ' The physical-file row has 13 cells, including the URL, site,
                            ' sumPrevious and an empty placeholder. The third flag marks rows
                            ' whose level is -4.
                            TGR.AddTreeGridRow(New Object() {IIf(ObjReaderidentify(ReportStrings.TitleColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TitleColumn())), iconIdentifier, IIf(ObjReaderidentify(ReportStrings.TypeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TypeColumn())), objectname, sumNext, IIf(ObjReaderidentify(ReportStrings.SizeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.SizeColumn())), IIf(ObjReaderidentify(ReportStrings.UrlColumn()) Is DBNull.Value, "", _IdLength), site, sumPrevious, "", IIf(ObjReaderidentify(ReportStrings.ModifiedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedColumn())), IIf(ObjReaderidentify(ReportStrings.ModifiedByColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedByColumn())), IIf(ObjReaderidentify(ReportStrings.StatusColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.StatusColumn()))}, False, True, intLevel = -4, 3, BSafeforLen, CInt(ObjReaderidentify(ReportStrings.IdColumn())), Deletedby)

                        Else
                            ' The non-physical row has 10 cells and uses the formatted next-size
                            ' string instead of the numeric sumNext.
                            TGR.AddTreeGridRow(New Object() {IIf(ObjReaderidentify(ReportStrings.TitleColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TitleColumn())), iconIdentifier, IIf(ObjReaderidentify(ReportStrings.TypeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.TypeColumn())), objectname, IIf(ObjReaderidentify(ReportStrings.SizeColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.SizeColumn())), sumnxt, "", IIf(ObjReaderidentify(ReportStrings.ModifiedColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedColumn())), IIf(ObjReaderidentify(ReportStrings.ModifiedByColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.ModifiedByColumn())), IIf(ObjReaderidentify(ReportStrings.StatusColumn()) Is DBNull.Value, "", ObjReaderidentify(ReportStrings.StatusColumn()))}, False, False, intLevel = -4, 2, False, CInt(ObjReaderidentify(ReportStrings.IdColumn())), Deletedby)


                        End If
                        intRowCount = intRowCount + 1
                        ' The percentage is over the whole activity count. For example, 50 of 200
                        ' rows gives 25.
                        ProgressHelper.UpdateProgress(TGR.ProcessText, CInt(intRowCount / intRowCountIdentify * 100))
                        If ProgressHelper.IsCancelled() Then Exit Do
                    Loop
                End If
            Else
                If Not ExportOptions.FileOptions.ExportPhysicalFile Then
                    TGR.AddRow(New Object() {ReportStrings.NoRecordsText()}, False, False, False, 2, False)
                Else
                    ' In physical-file mode the no-records text moves to the second cell, with the
                    ' first cell left empty.
                    TGR.AddRow(New Object() {"", ReportStrings.NoRecordsText()}, False, False, False, 2, False)
                End If
            End If
            ' Progress is set to 100 percent with the completed text after either branch,
            ' including after a cancel.
            ProgressHelper.UpdateProgress(ReportStrings.CompletedText(), 100)
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogMethodName(), New Object() {ReportStrings.LoadErrorText(), ex.Message})
        Finally
            ' OnEnd is called here even after a failure, so the writer is always finished after
            ' OnPrepareTreeView, or even if that call never ran.
            TGR.OnEnd()
            If Not ObjReaderidentify Is Nothing Then
                If Not ObjReaderidentify.IsClosed Then
                    ObjReaderidentify.Close()
                End If
                ObjReaderidentify = Nothing
            End If
            If Not objReader Is Nothing Then
                If Not objReader.IsClosed Then
                    objReader.Close()
                End If
                objReader = Nothing
            End If
            ' The connection opened in the first block is closed and disposed only here, after the
            ' reader that depends on it has been closed.
            If Not objConn Is Nothing Then
                If Not objConn.State = ConnectionState.Closed Then
                    objConn.Close()
                End If
                objConn.Dispose()
                objConn = Nothing
            End If
            ' xmlDocument is a class member, so it is Nothing once this method returns, whatever
            ' was loaded into it above.
            If Not xmlDocument Is Nothing Then
                xmlDocument = Nothing
            End If
            If Not ObjConnIdentify Is Nothing Then
                If Not ObjConnIdentify.State = ConnectionState.Closed Then
                    ObjConnIdentify.Close()
                End If
                ObjConnIdentify.Dispose()
                ObjConnIdentify = Nothing
            End If
        End Try
    End Sub

End Class
End Namespace
