' Builds the activity log report by reading an OLE DB activity database and handing each row to a
' ReportWriter, either page by page for a PagedReportWriter or as a tree grid otherwise.
' LoadActivityRows runs in three stages: it opens the filtered activity reader, then opens a
' sequence database to fill the four count labels, then loads the actions XML and streams the
' rows. The connection and readers from the first two stages stay open until the final Finally,
' which also calls the writer's OnEnd. ShowActivitySummary is a lighter path that adds one root
' row and fills the labels from RowDataSource totals.
Imports System.Text
Imports App.Export.Forms

Namespace ActivityReports
Partial Public Class ActivityLogReport
  Inherits AppEnvironment.ReportBase

#Region "Activity Log"
  ''' <summary>
  ''' Each optional flag adds one filter to the activity query. With all four set to False, every
  ''' row of the base select is reported.
  ''' </summary>
  Private Sub LoadActivityRows(ByVal c As ReportWriter, Optional ByVal se As Boolean = True, Optional ByVal ie As Boolean = True, Optional ByVal oe As Boolean = True, Optional ByVal ue As Boolean = True)
    Dim SqlConn As OleDb.OleDbConnection = Nothing
    Dim MdbRead As OleDb.OleDbDataReader = Nothing
    Dim xoledbconn As OleDb.OleDbConnection = Nothing
    Dim ActivityDt As OleDb.OleDbDataReader = Nothing

    Dim ActCmd As OleDb.OleDbCommand = Nothing
    Dim totalLst As Int64

    Dim AllRowsCmd As OleDb.OleDbCommand = Nothing
    Dim totSucc As Int64

    Dim cPerc As Double = 0
    Dim cRatio As Double = 0

    Dim SqlString As StringBuilder
    Dim RowCount As Long

    Dim action_Renamed As String
    Dim totsequence As Long
    Dim itemurl As String
    Dim rowCount1 As Long
    Dim activitytype As String
    Dim rowIndex As Long
    Dim SelectSql As String
    Dim pStatus As Boolean = False
    Dim AllActivitycmd As OleDb.OleDbCommand
    Dim wheresql As String
    Dim seltsequence As Long
    Dim icount As Integer = 0
    wheresql = ReportStrings.SqlWhere()
    SelectSql = ""
    itemurl = ""
    activitytype = ""
    action_Renamed = ""
    ' Resets the class-level currentLevel before any row is added, so nothing is carried over from
    ' an earlier report.
    currentLevel = -1
    Dim AllRowsCount As Int64

    Try
      SqlString = New StringBuilder(ReportStrings.ConnectionPrefix())
      SqlString.Append(ActivityLogPath + ReportStrings.ActivityDatabaseFile())
      SqlString.Append(ReportStrings.ConnectionSuffix())
      ' This connection is not closed at the end of this Try, because ActivityDt reads through it
      ' until the final Finally.
      SqlConn = New OleDb.OleDbConnection(SqlString.ToString())
      SqlConn.Open()

      totalLst = 0
      AllRowsCmd = New OleDb.OleDbCommand
      AllRowsCmd.Connection = SqlConn
      AllRowsCmd.CommandText = ReportStrings.SqlCountActivities()
      ' totalLst counts every activity without the filters. It decides whether the "no records"
      ' row is written and caps the non-paged loop.
      totalLst = Convert.ToInt64(AllRowsCmd.ExecuteScalar)
      Dim sqlActiongroup As String = String.Empty
      Dim sqlActivity As String = String.Empty
      Dim sqlAction As String = String.Empty
      Dim sqlpStatus As String = String.Empty
      ' A cleared flag yields an empty string, and the IsNullOrEmpty checks below then skip it.
      ' For example, se and ue True with ie and oe False give the base select, a join, the
      ' activity filter, a join and the status filter.
      If ie Then
        sqlActiongroup = ReportStrings.SqlActionGroupFilter()
      Else
        sqlActiongroup = ""
      End If

      If se Then
        sqlActivity = ReportStrings.SqlActivityFilter()
      Else
        sqlActivity = ""
      End If

      If oe Then
        sqlAction = ReportStrings.SqlActionFilter()
      Else
        sqlAction = ""
      End If


      If ue Then
        sqlpStatus = ReportStrings.SqlStatusFilter()
      Else
        sqlpStatus = ""
      End If


      SelectSql = ReportStrings.SqlSelectActivities()

      If Not String.IsNullOrEmpty(sqlActiongroup) Then
        SelectSql = SelectSql & ReportStrings.SqlFilterJoin() & sqlActiongroup
      End If

      If Not String.IsNullOrEmpty(sqlActivity) Then
        SelectSql = SelectSql & ReportStrings.SqlFilterJoin() & sqlActivity
      End If

      If Not String.IsNullOrEmpty(sqlAction) Then
        SelectSql = SelectSql & ReportStrings.SqlFilterJoin() & sqlAction
      End If

      If Not String.IsNullOrEmpty(sqlpStatus) Then
        SelectSql = SelectSql & ReportStrings.SqlFilterJoin() & sqlpStatus
      End If

      ActCmd = New OleDb.OleDbCommand(SelectSql, SqlConn)
      ActivityDt = ActCmd.ExecuteReader
      ' Set only once the reader exists, so a failed open or query leaves pStatus False and
      ' produces the "no records" row.
      pStatus = True

    Catch ex As Exception
      Logging.LogManager.Instance().WriteToLog(ReportStrings.LogCategory(), ReportStrings.LogActivityLogSource(), ReportStrings.LogActivityQueryFailed(), ex.Message)
    Finally
      ' Only the commands are disposed here. The reader and its connection are still needed for
      ' the row loop.
      If Not AllRowsCmd Is Nothing Then
        AllRowsCmd.Dispose()
        AllRowsCmd = Nothing
      End If
      If Not ActCmd Is Nothing Then
        ActCmd.Dispose()
        ActCmd = Nothing
      End If
    End Try

    ' Created outside the Try so the Finally can dispose it, and reused by OpenReader and all four
    ' count queries.
    AllActivitycmd = New OleDb.OleDbCommand
    Try
      Dim colName As String = ReportStrings.SequenceColumn()
      SelectSql = ReportStrings.SqlSelectSequences()
      ' Whatever OpenReader leaves in xoledbconn is closed in the final Finally. totSucc later
      ' becomes the writer's TotalRowCount.
      MdbRead = OpenReader(ActivityLogPath + ReportStrings.SequenceDatabaseFile(), AllActivitycmd, SelectSql, colName, xoledbconn, totSucc)

      AllActivitycmd.CommandText = ReportStrings.SqlCountErrors()
      ' The local names do not match the counts: RowCount holds errors, AllRowsCount holds
      ' warnings, totsequence holds ignored and seltsequence holds successes, as the label
      ' assignments below show.
      RowCount = Convert.ToInt64(AllActivitycmd.ExecuteScalar)

      AllActivitycmd.CommandText = ReportStrings.SqlCountWarnings()
      AllRowsCount = Convert.ToInt64(AllActivitycmd.ExecuteScalar)

      AllActivitycmd.CommandText = ReportStrings.SqlCountIgnored()
      totsequence = Convert.ToInt64(AllActivitycmd.ExecuteScalar)

      AllActivitycmd.CommandText = ReportStrings.SqlCountSuccess()
      seltsequence = Convert.ToInt64(AllActivitycmd.ExecuteScalar)


      lblErrorCount.Text = RowCount & ReportStrings.ErrorsCaption()
      lblIgnoredCount.Text = totsequence & ReportStrings.IgnoredCaption()
      lblWarningCount.Text = AllRowsCount & ReportStrings.WarningsCaption()
      lblSuccessCount.Text = seltsequence & ReportStrings.SuccessCaption()


    Catch ex As Exception
      Logging.LogManager.Instance().WriteToLog(ReportStrings.LogCategory(), ReportStrings.LogActivityLogSource(), ReportStrings.LogCountsFailed(), ReportStrings.LogActivityQueryFailed(), ex.Message)
    Finally
      If Not AllActivitycmd Is Nothing Then
        AllActivitycmd.Dispose()
        AllActivitycmd = Nothing
      End If
    End Try


    ' A failure here is logged by the last Catch. The field is cleared in
    ' the last Finally and is valid only during this call.
    Try
    ' Loaded into the class field before the status panel is built. A missing or malformed file
    ' throws here, and no rows are written.
    xmlDocument = New Xml.XmlDocument
    xmlDocument.Load(ActivityLogPath + ReportStrings.ActionsXmlFile())

    If btnShowStatus.Checked = True Then
      pnlStatus.Visible = True
      BuildReportFromDatabase()
    End If

    ' Advances the sequence reader once, only for on-screen output. MdbRead is not read again in
    ' this method.
    If Not ExportOptions.FileOptions.ExportPhysicalFile And Not MdbRead Is Nothing Then
      MdbRead.Read()
    End If

    rowIndex = 0
    rowCount1 = totalLst

      ' In the paged branch, a value of zero here means no page is started at all.
      c.TotalRowCount = totSucc
      c.OnPrepareTreeView()
      ProgressHelper.ShowProgress(True)

      If pStatus And rowCount1 > 0 And Not ActivityDt Is Nothing Then
        Dim parentstatus As Integer = 0
        Dim sequence As String = String.Empty
        Dim childSql As String = String.Empty
        Dim parentid As Integer = 0
        Dim classattribute As String = String.Empty
        Dim classname As String = ""

        Dim seltsequence1 As Double
        Dim totrecProcessed As Double
        Dim ts As String
        Dim totbytes As String
        Dim index1 As Integer
        Dim itemurlname As String
        Dim istotalExceedsThreshold As Boolean

        ' A PagedReportWriter is filled page by page with flat rows. Any other writer gets a
        ' single pass of tree grid rows.
        If TypeOf c Is PagedReportWriter Then
          ' This code never lowers TotalRowCount, so the loop ends only when the writer lowers it,
          ' a page fails or the user cancels, which also leaves the current page's inner loop.
          While c.TotalRowCount > 0 And pStatus And Not ProgressHelper.IsCancelled()
            Try
              c.OnBeginPage()

              rowIndex = 0
              ' Each page reads at most PageRowCount rows from the same reader. The next page
              ' continues where this one stopped.
              rowCount1 = c.PageRowCount

              While rowIndex < rowCount1 AndAlso ActivityDt.Read()
                seltsequence1 = 0
                totrecProcessed = 0

                ' DBNull is checked before TryParse. A value that fails to parse leaves 0, because
                ' TryParse sets its result to zero on failure.
                If ActivityDt.Item(ReportStrings.ColumnCount()) IsNot DBNull.Value Then
                  Double.TryParse(ActivityDt.Item(ReportStrings.ColumnCount()), seltsequence1)
                End If

                If ActivityDt.Item(ReportStrings.ColumnProcessed()) IsNot DBNull.Value Then
                  Double.TryParse(ActivityDt.Item(ReportStrings.ColumnProcessed()), totrecProcessed)
                End If

                If ExportOptions.FileOptions.ExportPhysicalFile Then
                  ' The physical-file layout has nine values with the item URL in third place. The
                  ' on-screen layout below has eight values and no URL. Both pass the raw count
                  ' value but the parsed processed number.
                  c.AddRow(New [Object]() {IIf(ActivityDt.Item(ReportStrings.ColumnTime()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnTime())), IIf(ActivityDt.Item(ReportStrings.ColumnActivity()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnActivity())),
                                IIf(ActivityDt.Item(ReportStrings.ColumnItemUrl()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnItemUrl())), IIf(ActivityDt.Item(ReportStrings.ColumnCount()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnCount())), totrecProcessed, IIf(ActivityDt.Item(ReportStrings.ColumnStatus()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnStatus())),
                                IIf(ActivityDt.Item(ReportStrings.ColumnMessage()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnMessage())), IIf(ActivityDt.Item(ReportStrings.ColumnDetails()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnDetails())), IIf(ActivityDt.Item(ReportStrings.ColumnRemarks()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnRemarks()))}, False, False, False, 2, False)
                Else
                  c.AddRow(New [Object]() {IIf(ActivityDt.Item(ReportStrings.ColumnTime()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnTime())), IIf(ActivityDt.Item(ReportStrings.ColumnActivity()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnActivity())), IIf(ActivityDt.Item(ReportStrings.ColumnCount()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnCount())), totrecProcessed, IIf(ActivityDt.Item(ReportStrings.ColumnStatus()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnStatus())), IIf(ActivityDt.Item(ReportStrings.ColumnMessage()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnMessage())), IIf(ActivityDt.Item(ReportStrings.ColumnDetails()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnDetails())), IIf(ActivityDt.Item(ReportStrings.ColumnRemarks()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnRemarks()))}, False, False, False, 2, False)
                End If

                rowIndex = rowIndex + 1
                ' The division is floating point before CInt rounds it. With a page of 3 rows, the
                ' first row reports 33 and the second 67. A PageRowCount of 0 never enters this
                ' loop, so it never divides by zero.
                ProgressHelper.UpdateProgress(c.ProcessText, CInt(rowIndex / rowCount1 * 100))
                If ProgressHelper.IsCancelled() Then
                  Exit While
                End If
              End While
            Catch ex As Exception
              ' Clearing pStatus stops the outer page loop after this page's Finally runs.
              pStatus = False
              Logging.LogManager.Instance().WriteToLog(ReportStrings.LogCategory(), ReportStrings.LogActivityLogSource(), ReportStrings.LogPopulateFailed(), ex.Message)

              MessageBox.Show(ProgressHelper.GetOwnerWindow(), ex.Message, c.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
              ' OnEndPage runs for every page that was begun, even when the page failed.
              c.OnEndPage()
            End Try
          End While

        Else
          ' Here rowCount1 is the unfiltered total, so the loop ends at that count or when the
          ' filtered reader runs out, whichever comes first.
          While rowIndex < rowCount1 AndAlso ActivityDt.Read()
            seltsequence1 = 0
            totrecProcessed = 0
            ts = String.Empty
            totbytes = String.Empty
            sequence = String.Empty
            childSql = String.Empty
            classattribute = String.Empty

            If ActivityDt.Item(ReportStrings.ColumnCount()) IsNot DBNull.Value Then
              Double.TryParse(ActivityDt.Item(ReportStrings.ColumnCount()), seltsequence1)
            End If

            If ActivityDt.Item(ReportStrings.ColumnTotalProcessed()) IsNot DBNull.Value Then
              Double.TryParse(ActivityDt.Item(ReportStrings.ColumnTotalProcessed()), totrecProcessed)
            End If

            ' parentstatus and parentid are not reset per row. A DBNull or unparsable value there
            ' keeps the previous row's value.
            If ActivityDt.Item(ReportStrings.ColumnParentStatus()) IsNot DBNull.Value Then
              Integer.TryParse(ActivityDt.Item(ReportStrings.ColumnParentStatus()), parentstatus)
            End If

            If ActivityDt.Item(ReportStrings.ColumnParentId()) IsNot DBNull.Value Then

              Integer.TryParse(ActivityDt.Item(ReportStrings.ColumnParentId()), parentid)
            End If

            If ActivityDt.Item(ReportStrings.ColumnParentId()) IsNot DBNull.Value Then

              Integer.TryParse(ActivityDt.Item(ReportStrings.ColumnParentId()), parentid)
            End If

            ' Reduces the source URL to the part before the last slash that precedes the marker.
            ' For example, "A/B/C" followed by the marker and more text becomes "A/B". A marker at
            ' index 0 or no marker leaves the URL whole.
            classattribute = CStr(IIf(ActivityDt.Item(ReportStrings.ColumnSourceUrl()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnSourceUrl())))

            index1 = classattribute.LastIndexOf(ReportStrings.UrlMarker())
            If index1 > 0 Then
              classattribute = classattribute.Substring(0, index1)
              ' If no slash comes before the marker, LastIndexOf gives -1 and Substring throws.
              ' The outer Catch then ends the whole row loop.
              index1 = classattribute.LastIndexOf("/"c)
              classattribute = classattribute.Substring(0, index1)

            End If
            If Not String.IsNullOrEmpty(classattribute) Then

              classattribute = classattribute.TrimEnd("/"c)
            End If

            sequence = CStr(IIf(ActivityDt.Item(ReportStrings.ColumnSequence()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnSequence())))
            ' activitytype, action_Renamed, cRatio and cPerc go into ImportRowCounted before they
            ' are written into the row below. A DBNull level value makes CInt throw and ends the
            ' loop.
            ImportRowCounted(ActivityDt, classattribute, activitytype, action_Renamed, cRatio, cPerc, totrecProcessed, totSucc, parentid, sequence, CInt(ActivityDt.Item(ReportStrings.ColumnLevel())))
            ' Zero becomes an empty cell rather than "0". For example, 12.5 gives "12.5" and 0
            ' gives "".
            If seltsequence1 <> 0 Then
              ts = seltsequence1.ToString()
            End If
            If totrecProcessed <> 0 Then
              totbytes = totrecProcessed.ToString()
            End If
            If ExportOptions.FileOptions.ExportPhysicalFile Then
              itemurlname = CStr(IIf(ActivityDt.Item(ReportStrings.ColumnItemUrl()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnItemUrl())))
              istotalExceedsThreshold = False
              ' Item URLs longer than 247 characters set the flag that is passed to
              ' AddTreeGridRow.
              If itemurlname.Length > 247 Then
                istotalExceedsThreshold = True
              End If

              ' The physical-file tree row carries thirteen values, including cRatio, cPerc and
              ' the item URL, with layout argument 3. The third Boolean is True only when the
              ' parent status equals -4.
              c.AddTreeGridRow(New [Object]() {classattribute, childSql, IIf(ActivityDt.Item(ReportStrings.ColumnActivity()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnActivity())), activitytype, cRatio, IIf(ActivityDt.Item(ReportStrings.ColumnCount()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnCount())), IIf(ActivityDt.Item(ReportStrings.ColumnItemUrl()) Is DBNull.Value, "", itemurlname), action_Renamed,
                                cPerc,
                                "", IIf(ActivityDt.Item(ReportStrings.ColumnStatus()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnStatus())), IIf(ActivityDt.Item(ReportStrings.ColumnMessage()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnMessage())), IIf(ActivityDt.Item(ReportStrings.ColumnRemarks()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnRemarks()))},
                               False, True,
                               parentstatus = -4,
                               3, istotalExceedsThreshold, CInt(ActivityDt.Item(ReportStrings.ColumnLevel())), sequence)
            Else
              ' The on-screen tree row carries ten values and uses the formatted totbytes string
              ' in place of the ratio and percentage columns.
              c.AddTreeGridRow(New [Object]() {classattribute, childSql, IIf(ActivityDt.Item(ReportStrings.ColumnActivity()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnActivity())), activitytype, IIf(ActivityDt.Item(ReportStrings.ColumnCount()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnCount())), totbytes,
                                 "", IIf(ActivityDt.Item(ReportStrings.ColumnStatus()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnStatus())), IIf(ActivityDt.Item(ReportStrings.ColumnMessage()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnMessage())), IIf(ActivityDt.Item(ReportStrings.ColumnRemarks()) Is DBNull.Value, "", ActivityDt.Item(ReportStrings.ColumnRemarks()))},
                                 False, False,
                                 parentstatus = -4,
                                 2, False, CInt(ActivityDt.Item(ReportStrings.ColumnLevel())), sequence)
            End If

            rowIndex += 1
            ' The percentage here is measured against the unfiltered total. With 200 activities,
            ' the 50th row reports 25 even if the filter returns only 50 rows.
            ProgressHelper.UpdateProgress(c.ProcessText, CInt(rowIndex / rowCount1 * 100))
            If ProgressHelper.IsCancelled() Then
              Exit While
            End If
          End While

        End If
      ElseIf Not ExportOptions.FileOptions.ExportPhysicalFile Then
        ' Physical output puts the message in the second column, behind a blank first cell.
        ' On-screen output uses a single cell.
        c.AddRow(New [Object]() {ReportStrings.NoRecordsFound()}, False, False, False, 2, False)
      Else
        c.AddRow(New [Object]() {"", ReportStrings.NoRecordsFound()}, False, False, False, 2, False)
      End If

      ' Reached only when no exception was thrown, so a failed population leaves the progress
      ' below 100.
      ProgressHelper.UpdateProgress(ReportStrings.ProgressDone(), 100)


    Catch ex As Exception
      Logging.LogManager.Instance().WriteToLog(ReportStrings.LogCategory(), ReportStrings.LogActivityLogSource(), ReportStrings.LogPopulateFailed(), ex.Message)
    Finally
      ' OnEnd is called before any cleanup, whether or not rows were written.
      c.OnEnd()
      If Not ActivityDt Is Nothing Then
        If Not ActivityDt.IsClosed Then
          ActivityDt.Close()
        End If
        ActivityDt = Nothing
      End If
      If Not MdbRead Is Nothing Then
        If Not MdbRead.IsClosed Then
          MdbRead.Close()
        End If
        MdbRead = Nothing
      End If
      ' The connection is closed after its reader, which the reader needs while it is open.
      If Not SqlConn Is Nothing Then
        If SqlConn.State <> ConnectionState.Closed Then
          SqlConn.Close()
        End If
        SqlConn.Dispose()
        SqlConn = Nothing
      End If
      If Not xmlDocument Is Nothing Then
        xmlDocument = Nothing
      End If

      If Not xoledbconn Is Nothing Then
        If (xoledbconn.State <> ConnectionState.Closed) Then
          xoledbconn.Close()
        End If
        xoledbconn.Dispose()
        xoledbconn = Nothing
      End If
    End Try
  End Sub
  ''' <summary>
  ''' Builds only a root row from the activity connection string, without opening it, and takes the
  ''' label counts from RowDataSource instead of querying.
  ''' </summary>
  Private Sub ShowActivitySummary(ByVal c As ReportWriter, Optional ByVal se As Boolean = True, Optional ByVal ie As Boolean = True, Optional ByVal oe As Boolean = True, Optional ByVal ue As Boolean = True)
    Dim SqlString As New StringBuilder(ReportStrings.ConnectionPrefix())
    SqlString.Append(ActivityLogPath + ReportStrings.ActivityDatabaseFile())
    SqlString.Append(ReportStrings.ConnectionSuffix())
    c.OnPrepareTreeView()

    ' The connection string itself is passed to the writer as the root row's first argument, with
    ' the error root caption.
    c.AddTreeRootRow(SqlString.ToString(), ReportStrings.ErrorRootCaption())

    ProgressHelper.UpdateProgress(ReportStrings.ProgressErrorsLoaded(), 100)

    ' Each label joins a RowDataSource total and its caption through the shared CountFormat
    ' pattern.
    lblErrorCount.Text = String.Format(ReportStrings.CountFormat(), RowDataSource.ErrorCount, ReportStrings.ErrorsCaption())
    lblIgnoredCount.Text = String.Format(ReportStrings.CountFormat(), RowDataSource.IgnoredCount, ReportStrings.IgnoredCaption())
    lblWarningCount.Text = String.Format(ReportStrings.CountFormat(), RowDataSource.WarningCount, ReportStrings.WarningsCaption())
    lblSuccessCount.Text = String.Format(ReportStrings.CountFormat(), RowDataSource.SuccessCount, ReportStrings.SuccessCaption())

    c.OnEnd()
  End Sub
#End Region
End Class
End Namespace
