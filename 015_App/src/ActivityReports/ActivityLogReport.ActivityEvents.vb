' Exports activity-log events to a ReportWriter, either page by page or as a single tree-grid
' pass. The first part opens an OleDb connection to the activity index file, fills four count
' labels, builds the event query from the optional filters and opens the main reader. A second
' reader comes from OpenReader, and the activity XML file is loaded into the shared xmlDocument
' field. The rows are then written through the handler while processStatusUpdater1 shows progress
' and watches for cancellation. The last Finally calls handler.OnEnd and then closes the readers
' before their connections.
Imports System.Text
Imports System.Data.OleDb
Imports App.Export.Forms

Namespace ActivityReports
    Partial Public Class ActivityLogReport
        Inherits AppEnvironment.ReportBase

#Region "Other Methods"

        ''' <summary>
        ''' The four flags each decide whether one filter clause is added to the event query, and
        ''' all default to True. The type of handler picks the path: a PagedReportWriter gets plain
        ''' rows page by page, and any other writer gets tree-grid rows in one pass.
        ''' </summary>
        Private Sub ExportActivityRows(ByVal handler As ReportWriter, Optional ByVal logEntry As Boolean = True, Optional ByVal listMgtEntry As Boolean = True, Optional ByVal genSec As Boolean = True, Optional ByVal colChanges As Boolean = True)

            Dim conn As OleDbConnection = Nothing
            Dim dr As OleDbDataReader = Nothing
            Dim alConn As OleDbConnection = Nothing
            Dim alDr As OleDbDataReader = Nothing
            Dim cmd As OleDbCommand = Nothing
            Dim TotalEventCount As Long
            Dim alCmd As OleDbCommand = Nothing
            Dim alRowCount As Long
            ' CL and CL1 are handed to ImportRowCounted on each tree-grid row and later placed in
            ' the physical-file row, and they are not reset between rows here.
            Dim CL As Double
            Dim CL1 As Double

            Dim sqlConnectionStringBuilder As StringBuilder
            Dim sqlString As String
            Dim con As Boolean = False
            Dim cVar1, alSql, TotalEvents, tableName, param As String
            Dim allTotal, Total, CreateList, DeleteList As Long
            Dim ListMt, LogEnt, GenSecFilter, ColChan As String
            cVar1 = ReportStrings.InitialText()
            sqlString = ""
            alSql = ""
            tableName = ""
            param = ""
            ' currentLevel is a class-level field and is set to -1 on every call, before any row
            ' is written.
            currentLevel = -1

            Try

                ' The connection string is the start text, then ActivityLogPath joined to the
                ' index file name, then the end text, with nothing added between them.
                sqlConnectionStringBuilder = New StringBuilder(ReportStrings.ConnectionStringStart())
                sqlConnectionStringBuilder.Append(ActivityLogPath & ReportStrings.ActivityIndexFile())
                sqlConnectionStringBuilder.Append(ReportStrings.ConnectionStringEnd())
                conn = New OleDbConnection(sqlConnectionStringBuilder.ToString())
                conn.Open()

                'Calculating the total number of rows
                TotalEventCount = 0
                cmd = New OleDbCommand()

                cmd.Connection = conn
                cmd.CommandText = ReportStrings.SelectEventCount()

                ' Convert.ToInt64 turns a Nothing scalar (no row) into 0. TotalEventCount later
                ' sets handler.TotalRowCount and caps the tree-grid pass, while the other four
                ' counts only feed the labels.
                TotalEventCount = Convert.ToInt64(cmd.ExecuteScalar())

                cmd.CommandText = ReportStrings.SelectTotalCount()
                Total = Convert.ToInt64(cmd.ExecuteScalar())

                cmd.CommandText = ReportStrings.SelectAllCount()
                allTotal = Convert.ToInt64(cmd.ExecuteScalar())

                cmd.CommandText = ReportStrings.SelectCreateListCount()
                CreateList = Convert.ToInt64(cmd.ExecuteScalar())

                cmd.CommandText = ReportStrings.SelectDeleteListCount()
                DeleteList = Convert.ToInt64(cmd.ExecuteScalar())

                ' Each label shows its count followed by its own suffix text.
                TotalCountLabel.Text = CStr(Total) & ReportStrings.TotalCountSuffix()
                CreateListCountLabel.Text = CStr(CreateList) & ReportStrings.CreateListCountSuffix()
                AllCountLabel.Text = CStr(allTotal) & ReportStrings.AllCountSuffix()
                DeleteListCountLabel.Text = CStr(DeleteList) & ReportStrings.DeleteListCountSuffix()

                ListMt = String.Empty
                LogEnt = String.Empty
                GenSecFilter = String.Empty
                ColChan = String.Empty
                ' A filter is empty when its flag is False, and the checks below append only the
                ' non-empty ones.
                If listMgtEntry Then ListMt = ReportStrings.ListManagementFilter() Else ListMt = ""
                If logEntry Then LogEnt = ReportStrings.LogEntryFilter() Else LogEnt = ""
                If genSec Then GenSecFilter = ReportStrings.GeneralSecurityFilter() Else GenSecFilter = ""
                If colChanges Then ColChan = ReportStrings.ColumnChangesFilter() Else ColChan = ""

                ' Clauses are always appended in the same order: list management, log entry,
                ' general security, column changes, each after a FilterSeparator. For example,
                ' with only logEntry and colChanges set, the result is base & separator & LogEnt &
                ' separator & ColChan.
                sqlString = ReportStrings.SelectEventsBase()
                If Not String.IsNullOrEmpty(ListMt) Then
                    sqlString = sqlString & ReportStrings.FilterSeparator() & ListMt
                End If
                If Not String.IsNullOrEmpty(LogEnt) Then
                    sqlString = sqlString & ReportStrings.FilterSeparator() & LogEnt
                End If
                If Not String.IsNullOrEmpty(GenSecFilter) Then
                    sqlString = sqlString & ReportStrings.FilterSeparator() & GenSecFilter
                End If
                If Not String.IsNullOrEmpty(ColChan) Then
                    sqlString = sqlString & ReportStrings.FilterSeparator() & ColChan
                End If

                alCmd = New OleDbCommand(sqlString, conn)
                dr = alCmd.ExecuteReader()
                ' con becomes True only when every step above has succeeded. Any exception leaves
                ' it False, so the row loops are skipped and the no-records row is written.
                con = True
            Catch ex As Exception
                ' The failure is only logged, and the method goes on to open the second reader and
                ' the XML file.
                Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogCategory(), New Object() {ReportStrings.ReadCountsContext(), ex.Message})
            Finally
                If cmd IsNot Nothing Then
                    cmd.Dispose()
                    cmd = Nothing
                End If

                If Not alCmd Is Nothing Then
                    alCmd.Dispose()
                    alCmd = Nothing
                End If
            End Try

            sqlString = ReportStrings.SelectEventsAfter()
            TotalEvents = ReportStrings.EventsTitle()
            ' alDr gives each event row its field value; TotalEvents is its count query, which sets
            ' alRowCount. alDr and alConn are closed in the last Finally.
            alDr = OpenReader(ActivityLogPath & ReportStrings.ActivityIndexFile(), alCmd, sqlString, TotalEvents, alConn, alRowCount)

            Try
            ' xmlDocument is a shared field, and the last Finally sets it back to Nothing.
            xmlDocument = New System.Xml.XmlDocument()
            xmlDocument.Load(ActivityLogPath & ReportStrings.ActivityXmlFile())

            ' With the rebuild box checked, the progress panel is shown and
            ' BuildReportFromDatabase runs before any row is written.
            If Me.RebuildCheckBox.Checked Then
                Me.RebuildProgressPanel.Visible = True
                BuildReportFromDatabase()
            End If

            ' alDr is moved to its first row here only when no physical file is being exported.
            ' The tree-grid loop reads alDr's field-value column on every row, so which alDr row
            ' is current depends on this step and on ImportRowCounted.
            If Not ExportOptions.FileOptions.ExportPhysicalFile And Not alDr Is Nothing Then
                alDr.Read()
            End If

            Dim ctview As ReportPages.ContentTreeForm = CType(Me.ReportConfig, ReportPages.ContentTreeForm)
            Dim tv As ExportControls.ContentTree = CType(ctview.ContentTreeView, ExportControls.ContentTree)

            Dim cntr As Long = 0
            ' rowcount1 begins as the total event count. The paged path replaces it with the page
            ' size on each page, and the tree-grid path uses it as its row limit.
            Dim rowcount1 As Long = TotalEventCount
                handler.TotalRowCount = TotalEventCount
                handler.OnPrepareTreeView()

                processStatusUpdater1 = New WizardViews.StatusUpdater(False)
                processStatusUpdater1.ShowProgress(True)

                ' Rows are written only when the first part succeeded, the count is above zero and
                ' the main reader exists. Otherwise a single no-records row is added.
                If (con And rowcount1 > 0 And dr IsNot Nothing) Then
                    Dim parentPermLevel As Integer = 0
                    Dim fieldValue As String = String.Empty
                    Dim fieldNB As String = String.Empty
                    Dim userNtLogin As Integer = 0

                    If TypeOf handler Is PagedReportWriter Then

                        ' This loop runs while the writer reports rows left, no page has
                        ' failed and the export has not been cancelled.
                        While handler.TotalRowCount > 0 And con And Not processStatusUpdater1.IsCancelled()
                            ' Each page is wrapped so that OnEndPage always follows OnBeginPage.
                            ' An exception sets con to False, which ends the outer loop once the
                            ' current page has closed.
                            Try
                                handler.OnBeginPage()

                                cntr = 0
                                rowcount1 = handler.PageRowCount
                                ' A page ends at PageRowCount rows, or earlier when the reader has
                                ' no more rows.
                                While cntr < rowcount1 AndAlso dr.Read()
                                    Dim F1 As Double = 0
                                    Dim F2 As Double = 0
                                    ' Double.TryParse leaves 0 for an unparsable text. For
                                    ' example, a version of "2.5" gives 2.5 and "abc" gives 0. A
                                    ' DBNull value skips the parse, so the value stays at 0.
                                    If dr(ReportStrings.SizeColumn()) IsNot DBNull.Value Then Double.TryParse(CStr(dr(ReportStrings.SizeColumn())), F1)
                                    If dr(ReportStrings.VersionColumn()) IsNot DBNull.Value Then Double.TryParse(CStr(dr(ReportStrings.VersionColumn())), F2)
                                    If ExportOptions.FileOptions.ExportPhysicalFile Then
                                        ' The physical-file row has nine columns: name, url,
                                        ' details, size, parsed version, user, date, event and
                                        ' location. The other row drops details and keeps eight.
                                        handler.AddRow(New Object() {IIf(dr(ReportStrings.NameColumn()) Is DBNull.Value, "", dr(ReportStrings.NameColumn())), IIf(dr(ReportStrings.UrlColumn()) Is DBNull.Value, "", dr(ReportStrings.UrlColumn())), IIf(dr(ReportStrings.DetailsColumn()) Is DBNull.Value, "", dr(ReportStrings.DetailsColumn())), IIf(dr(ReportStrings.SizeColumn()) Is DBNull.Value, "", dr(ReportStrings.SizeColumn())), F2, IIf(dr(ReportStrings.UserColumn()) Is DBNull.Value, "", dr(ReportStrings.UserColumn())), IIf(dr(ReportStrings.DateColumn()) Is DBNull.Value, "", dr(ReportStrings.DateColumn())), IIf(dr(ReportStrings.EventColumn()) Is DBNull.Value, "", dr(ReportStrings.EventColumn())), IIf(dr(ReportStrings.LocationColumn()) Is DBNull.Value, "", dr(ReportStrings.LocationColumn()))}, False, False, False, 2, False)
                                    Else
                                        handler.AddRow(New Object() {IIf(dr(ReportStrings.NameColumn()) Is DBNull.Value, "", dr(ReportStrings.NameColumn())), IIf(dr(ReportStrings.UrlColumn()) Is DBNull.Value, "", dr(ReportStrings.UrlColumn())), IIf(dr(ReportStrings.SizeColumn()) Is DBNull.Value, "", dr(ReportStrings.SizeColumn())), F2, IIf(dr(ReportStrings.UserColumn()) Is DBNull.Value, "", dr(ReportStrings.UserColumn())), IIf(dr(ReportStrings.DateColumn()) Is DBNull.Value, "", dr(ReportStrings.DateColumn())), IIf(dr(ReportStrings.EventColumn()) Is DBNull.Value, "", dr(ReportStrings.EventColumn())), IIf(dr(ReportStrings.LocationColumn()) Is DBNull.Value, "", dr(ReportStrings.LocationColumn()))}, False, False, False, 2, False)
                                    End If

                                    cntr += 1
                                    ' Progress is rows done divided by rows allowed, times 100.
                                    ' For example, 25 of 200 gives 12.5, and CInt rounds that half
                                    ' to even, giving 12. In the paged path rowcount1 is the page
                                    ' size, so progress starts again on each page.
                                    processStatusUpdater1.UpdateProgress(handler.ProcessText, CInt(cntr / rowcount1 * 100))
                                    If processStatusUpdater1.IsCancelled() Then
                                        Exit While
                                    End If
                                End While

                            Catch ex As Exception
                                con = False
                                Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogCategory(), New Object() {ReportStrings.ExportRowsContext(), ex.Message})
                                ' The error is shown to the user after it is logged, using the
                                ' status window as owner and the writer's process text as caption.
                                MessageBox.Show(processStatusUpdater1.OwnerWindow(), ex.Message, handler.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Finally
                                handler.OnEndPage()
                            End Try
                        End While

                    Else
                        ' The tree-grid path makes a single pass of at most TotalEventCount rows
                        ' and stops early on cancellation or when the reader is exhausted.
                        While cntr < rowcount1 AndAlso dr.Read()
                            Dim F1 As Double = 0
                            Dim F2 As Double = 0
                            Dim G As String = String.Empty
                            Dim H As String = String.Empty
                            fieldValue = String.Empty
                            fieldNB = String.Empty

                            If dr(ReportStrings.SizeColumn()) IsNot DBNull.Value Then Double.TryParse(CStr(dr(ReportStrings.SizeColumn())), F1)
                            If dr(ReportStrings.VersionColumn()) IsNot DBNull.Value Then Double.TryParse(CStr(dr(ReportStrings.VersionColumn())), F2)
                            ' parentPermLevel is declared outside the row loop and is not reset
                            ' per row, so a DBNull value keeps the previous row's number, unlike
                            ' F1, F2 and userNtLogin.
                            userNtLogin = 0
                            ' A user id of -4 sets the third flag of AddTreeGridRow for that row.
                            ' A null or unparsable id counts as 0.
                            If dr(ReportStrings.UserIdColumn()) IsNot DBNull.Value Then Integer.TryParse(CStr(dr(ReportStrings.UserIdColumn())), userNtLogin)
                            If dr(ReportStrings.PermissionLevelColumn()) IsNot DBNull.Value Then Integer.TryParse(CStr(dr(ReportStrings.PermissionLevelColumn())), parentPermLevel)

                            ' The field value comes from alDr, not dr, so it depends on whichever
                            ' alDr row is current.
                            fieldValue = CStr(IIf(alDr(ReportStrings.FieldValueColumn()) Is DBNull.Value, "", alDr(ReportStrings.FieldValueColumn())))
                            ' CStr and CInt throw on a DBNull item or item level. That exception
                            ' leaves the loop and goes to the outer Catch, which ends the export,
                            ' although OnEnd still runs.
                            ImportRowCounted(alDr, CStr(dr(ReportStrings.ItemColumn())), alSql, tableName, CL1, CL, F2, alRowCount, parentPermLevel, fieldValue, CInt(dr(ReportStrings.ItemLevelColumn())))

                            ' G and H stay empty when a value is 0, null or unparsable. As a
                            ' result, a zero version shows as blank in non-physical tree-grid
                            ' rows, while the paged rows pass the number itself.
                            If F1 <> 0 Then G = F1.ToString()
                            If F2 <> 0 Then H = F2.ToString()

                            ' To control the number of characters
                            If ExportOptions.FileOptions.ExportPhysicalFile Then

                                Dim sampleString As String = CStr(IIf(dr(ReportStrings.DetailsColumn()) Is DBNull.Value, "", dr(ReportStrings.DetailsColumn())))
                                Dim isOmitted As Boolean = False

                                ' A details text longer than 247 characters only sets isOmitted.
                                ' For example, 300 characters gives True and 247 gives False. The
                                ' full text is still passed in the row.
                                If (sampleString.Length > 247) Then
                                    isOmitted = True
                                End If

                                ' The physical-file row has thirteen columns, with CL1 and CL
                                ' beside the alSql and tableName values. It also sets the second
                                ' flag and passes 3 where the other row passes 2.
                                handler.AddTreeGridRow(New Object() {IIf(dr(ReportStrings.ItemColumn()) Is DBNull.Value, "", dr(ReportStrings.ItemColumn())), fieldNB, IIf(dr(ReportStrings.UrlColumn()) Is DBNull.Value, "", dr(ReportStrings.UrlColumn())), alSql, CL1, IIf(dr(ReportStrings.SizeColumn()) Is DBNull.Value, "", dr(ReportStrings.SizeColumn())), IIf(dr(ReportStrings.DetailsColumn()) Is DBNull.Value, "", sampleString), tableName, CL, "", IIf(dr(ReportStrings.UserColumn()) Is DBNull.Value, "", dr(ReportStrings.UserColumn())), IIf(dr(ReportStrings.DateColumn()) Is DBNull.Value, "", dr(ReportStrings.DateColumn())), IIf(dr(ReportStrings.LocationColumn()) Is DBNull.Value, "", dr(ReportStrings.LocationColumn()))}, False, True, (userNtLogin = -4), 3, isOmitted, CInt(dr(ReportStrings.ItemLevelColumn())), fieldValue)
                            Else
                                ' The non-physical row has ten columns and puts H, the
                                ' blank-when-zero version text, after size.
                                handler.AddTreeGridRow(New Object() {IIf(dr(ReportStrings.ItemColumn()) Is DBNull.Value, "", dr(ReportStrings.ItemColumn())), fieldNB, IIf(dr(ReportStrings.UrlColumn()) Is DBNull.Value, "", dr(ReportStrings.UrlColumn())), alSql, IIf(dr(ReportStrings.SizeColumn()) Is DBNull.Value, "", dr(ReportStrings.SizeColumn())), H, "", IIf(dr(ReportStrings.UserColumn()) Is DBNull.Value, "", dr(ReportStrings.UserColumn())), IIf(dr(ReportStrings.DateColumn()) Is DBNull.Value, "", dr(ReportStrings.DateColumn())), IIf(dr(ReportStrings.LocationColumn()) Is DBNull.Value, "", dr(ReportStrings.LocationColumn()))}, False, False, (userNtLogin = -4), 2, False, CInt(dr(ReportStrings.ItemLevelColumn())), fieldValue)
                            End If

                            cntr += 1
                            processStatusUpdater1.UpdateProgress(handler.ProcessText, CInt(cntr / rowcount1 * 100))
                            If processStatusUpdater1.IsCancelled() Then
                                Exit While
                            End If
                        End While

                    End If

                Else
                    ' With no rows, a non-physical export gets a one-column row, and a physical
                    ' export gets a blank first column before the no-records text.
                    If ExportOptions.FileOptions.ExportPhysicalFile = False Then
                        handler.AddRow(New Object() {ReportStrings.NoRecordsText()}, False, False, False, 2, False)
                    Else
                        handler.AddRow(New Object() {"", ReportStrings.NoRecordsText()}, False, False, False, 2, False)
                    End If
                End If

                ' This runs after a cancel too, so the status always ends at 100.
                processStatusUpdater1.UpdateProgress(ReportStrings.CompletedText(), 100)

            Catch ex As Exception
                Logging.LogManager.Instance().WriteToLog(ReportStrings.LogSource(), ReportStrings.LogCategory(), New Object() {ReportStrings.ExportRowsContext(), ex.Message})
            Finally
                ' OnEnd runs on success, failure and cancel alike. It is called before any reader
                ' or connection is closed.
                handler.OnEnd()
                'Releasing loaded objects
                If Not dr Is Nothing Then
                    ' Each reader is closed before its own connection.
                    If Not dr.IsClosed Then dr.Close()
                    dr = Nothing
                End If
                If Not alDr Is Nothing Then
                    If Not alDr.IsClosed Then alDr.Close()
                    alDr = Nothing
                End If
                If Not conn Is Nothing Then
                    If conn.State <> ConnectionState.Closed Then conn.Close()
                    conn.Dispose()
                    conn = Nothing
                End If

                If Not xmlDocument Is Nothing Then
                    xmlDocument = Nothing
                End If

                ' alConn and alDr come from OpenReader and are released only here, after the main
                ' connection.
                If Not alConn Is Nothing Then
                    If alConn.State <> ConnectionState.Closed Then alConn.Close()
                    alConn.Dispose()
                    alConn = Nothing
                End If
            End Try
        End Sub
#End Region

    End Class
End Namespace
