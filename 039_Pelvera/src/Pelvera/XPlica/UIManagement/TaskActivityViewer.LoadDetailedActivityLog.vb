' Fills a detailed activity view from an OLE DB activity log database, then gives two helpers that
' scale an image to the system small-icon size. The first phase counts rows per outcome to label
' the filter buttons and to set the row total. It then opens a reader over a query built from the
' enabled filters. The second phase drives the IActivityHandler in order: TotalRowCount,
' OnPrepare, AddRow per row, then OnEnd, with OnBeginPage/OnEndPage around each page for
' TaskDetailsSaveHandler. The connection and reader opened in the first Try outlive it and are
' closed only in the second Try's Finally.
Imports Pelvera.XPlica.Activities
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Utility
Imports Pelvera.XPlica.Resolution
Imports Pelvera.XPlica.XtractFieldInfo
Imports Pelvera.XPlica.SharePointProperties

Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.ProcessState
Imports System.Data.OleDb
Imports System.Text
Imports System.Web
Imports System.Drawing.Drawing2D
Imports System.Linq
Imports Pelvera.XPlica.Common.Utility.Enums
Imports Pelvera.Common.Utility
Imports Pelvera.Common.Utility.ListGridSupport
Imports Pelvera.XPlica.CRMorGlobalUtitlity

Namespace Pelvera.XPlica.UIManagement
  Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

#Region " Methods "

    ''' <summary>
    ''' Loads the filtered activity rows into loader, each flag including one outcome in both the
    ''' row total and the query. If anything in the first phase fails, activityAvailable stays
    ''' False, and the second phase adds only the placeholder row. TotalRowCount still receives
    ''' whatever parentActivityID held at the failure.
    ''' </summary>
    Private Sub LoadDetailedActivityLog(ByVal loader As IActivityHandler, Optional ByVal showErrorItems As Boolean = True, Optional ByVal showWarningItems As Boolean = True, Optional ByVal showIgnoredItems As Boolean = True, Optional ByVal showSuccessItems As Boolean = True)
      Dim activityConn As OleDbConnection
      Dim commandActivityLog As OleDbCommand
      Dim cmdLoadActivity As OleDbCommand
      Dim readerLoadActivity As OleDbDataReader

      Dim activityAvailable As Boolean = False
      Dim parentActivityID As Long = 0
      Try
        ' The database path is ActivityLogPath joined to strActivityLogFilename; cstInstantiateLog
        ' is passed to FileInfoFetcher unchanged.
        Dim connectionString As StringBuilder = New StringBuilder(FileInfoFetcher.GenerateConnectionString(ActivityLogPath & strActivityLogFilename, cstInstantiateLog))
        activityConn = New OleDbConnection(connectionString.ToString)
        activityConn.Open()

        parentActivityID = 0
        commandActivityLog = New OleDbCommand
        commandActivityLog.Connection = activityConn

        commandActivityLog.CommandText = SelectCountFromActivityForActivityOutcomeEqualsErrors
        ' parentActivityID ends up as the sum of the counts for the shown outcomes. It becomes the
        ' loader's TotalRowCount and the row cap for the single-pass path. When it is zero, only
        ' the placeholder row is added.
        parentActivityID = Convert.ToInt64(commandActivityLog.ExecuteScalar)

        ' errorItems comes from the child-activity count and only labels the error button. The row
        ' total keeps the count from the previous query.
        commandActivityLog.CommandText = SelectCountFromActivityForActivityOutcomeEqualsErrorsForChildActivities
        Dim errorItems As Long = Convert.ToInt64(commandActivityLog.ExecuteScalar)

        commandActivityLog.CommandText = SelectCountFromActivityForActivityOutcomeEqualsWarnings
        Dim warningItems As Long = Convert.ToInt64(commandActivityLog.ExecuteScalar)

        commandActivityLog.CommandText = SelectCountFromActivityForActivityOutcomeEqualsIgnored
        Dim ignoredItems As Long = Convert.ToInt64(commandActivityLog.ExecuteScalar)

        commandActivityLog.CommandText = SelectCountFromActivityForActivityOutcomeEqualsSuccess
        Dim successItems As Long = Convert.ToInt64(commandActivityLog.ExecuteScalar)

        ' Worked example: errors 3, warnings 2, ignored 5, success 10, with showIgnoredItems False
        ' gives 3 + 2 + 0 + 10 = 15.
        parentActivityID = If(showErrorItems, parentActivityID, 0L) + If(showWarningItems, warningItems, 0L) + If(showIgnoredItems, ignoredItems, 0L) + If(showSuccessItems, successItems, 0L)

        ' Labels show every count regardless of the filter flags, so a hidden outcome still shows
        ' its count, e.g. 5 followed by IgnoredItemsValue.
        _detailedErrorActivityFilterToolStripButton.Text = errorItems & ErrorItemsValue
        _detailedIgnoredActivityFilterToolStripButton.Text = ignoredItems & IgnoredItemsValue
        _detailedWarningActivityFilterToolStripButton.Text = warningItems & WarningItemsValue
        _detailedSuccessActivityFilterToolStripButton.Text = successItems & SuccessItemsValue

        Dim warningItemsQuery As String = String.Empty
        Dim errorItemsQuery As String = String.Empty
        Dim ignoredItemsQuery As String = String.Empty
        Dim successItemsQuery As String = String.Empty

        ' A fragment is filled only when its flag is True; otherwise it stays empty and is skipped
        ' when the query is assembled.
        If showWarningItems Then
          warningItemsQuery = SelectFromActivityForActivityOutcomeEqualsWarnings
        Else
          warningItemsQuery = ""
        End If

        If showErrorItems Then
          errorItemsQuery = SelectFromActivityForActivityOutcomeEqualsErrors
        Else
          errorItemsQuery = ""
        End If

        If showIgnoredItems Then
          ignoredItemsQuery = SelectFromActivityForActivityOutcomeEqualsIgnored
        Else
          ignoredItemsQuery = ""
        End If

        If showSuccessItems Then
          successItemsQuery = SelectFromActivityForActivityOutcomeEqualsSuccess
        Else
          successItemsQuery = ""
        End If

        ' Each enabled filter is appended with " or " inside the bracket. Disabled filters are left
        ' empty and skipped, so with none enabled no row matches.
        Dim strQuery As String = "select * from Activity where ActivityID<> 0 and (1=0 "

        ' Example: with only warnings and success enabled the query becomes the prefix, then " or
        ' " and the warning fragment, then " or " and the success fragment, then ")". Fragments
        ' are appended in the order warnings, errors, ignored, success.
        If Not String.IsNullOrEmpty(warningItemsQuery) Then
          strQuery &= " or " & warningItemsQuery
        End If

        If Not String.IsNullOrEmpty(errorItemsQuery) Then
          strQuery &= " or " & errorItemsQuery
        End If

        If Not String.IsNullOrEmpty(ignoredItemsQuery) Then
          strQuery &= " or " & ignoredItemsQuery
        End If

        If Not String.IsNullOrEmpty(successItemsQuery) Then
          strQuery &= " or " & successItemsQuery
        End If

        strQuery &= ")"

        cmdLoadActivity = New OleDbCommand(strQuery, activityConn)
        ' The reader and the connection are left open past this Try; the second phase reads from
        ' them and its Finally closes them.
        readerLoadActivity = cmdLoadActivity.ExecuteReader
        ' Set only after every count and the reader succeeded, so a True value guarantees
        ' readerLoadActivity was assigned here.
        activityAvailable = True
      Catch ex As Exception
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationTitle, "Activity", "LoadDetailedActivityLog", ex.Message)
      Finally
        ' The command is Nothing when the connection string or Open failed before it was created.
        If Not commandActivityLog Is Nothing Then
          commandActivityLog.Dispose()
          commandActivityLog = Nothing
        End If

        If Not cmdLoadActivity Is Nothing Then
          cmdLoadActivity.Dispose()
          cmdLoadActivity = Nothing
        End If
      End Try

      ' The resolution tip browser is only ever made visible here, never hidden.
      If _detailedResolutionTipActivityFilterToolStripButton.Checked Then
        _detailedActivityResolutionTipBrowser.Visible = True
      End If

      Dim processedPage As Long = 0
      ' In the single-pass path activityCount is both the row cap and the denominator for
      ' progress. The paged path overwrites it with each page size.
      Dim activityCount As Long = parentActivityID

      Try
        ' The total is set before OnPrepare so the handler can size itself from it.
        loader.TotalRowCount = parentActivityID
        loader.OnPrepare()

        processStatusUpdater.CanCancel = True
        ' Rows are read only when the first phase succeeded, the filtered total is above zero and
        ' a reader exists; any other case gets the placeholder row.
        If activityAvailable And activityCount > 0 And Not readerLoadActivity Is Nothing Then
          ' TaskDetailsSaveHandler receives rows in pages, each bracketed by OnBeginPage and
          ' OnEndPage; every other handler gets one pass.
          If TypeOf loader Is TaskDetailsSaveHandler Then
            ' TotalRowCount is not changed by this method. The loop leaves on a cancel request or
            ' when a page fails and clears activityAvailable.
            While loader.TotalRowCount > 0 And activityAvailable
              Try
                loader.OnBeginPage()
                processedPage = 0
                ' Progress restarts per page, e.g. PageRowCount 500 after 250 rows reports
                ' CInt(0.5 * 100) = 50.
                activityCount = loader.PageRowCount
                ' The count is tested before Read, and AndAlso short-circuits, so a full page
                ' stops without consuming a row. Swapping the operands would drop one row at every
                ' page boundary.
                While (processedPage < activityCount AndAlso readerLoadActivity.Read())
                  Dim totalBilledTimeInMinutes As Double = 0
                  Dim processingTimeInMinutes As Double = 0
                  Dim billedTimeInMinutes As Double = 0
                  Dim exportAttemptsCount As Int32 = 0

                  ' TryParse leaves the value at 0 when the text does not parse.
                  If readerLoadActivity(LoadActivityTimeSpent) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityTimeSpent), totalBilledTimeInMinutes)
                  If readerLoadActivity(LoadActivityProcessingTime) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityProcessingTime), processingTimeInMinutes)
                  If readerLoadActivity(LoadActivityBilledTime) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityBilledTime), billedTimeInMinutes)

                  Dim additionalInfo As String = String.Empty
                  Dim comments As String = String.Empty
                  ' additionalInfo and comments are gathered, but the row below reads these
                  ' columns straight from the reader.
                  If readerLoadActivity(LoadActivityAdditionalInfo) IsNot DBNull.Value Then additionalInfo = IIf(readerLoadActivity(LoadActivityAdditionalInfo) Is DBNull.Value, "", readerLoadActivity(LoadActivityAdditionalInfo))
                  If readerLoadActivity(LoadActivityComments) IsNot DBNull.Value Then comments = IIf(readerLoadActivity(LoadActivityComments) Is DBNull.Value, "", readerLoadActivity(LoadActivityComments))
                  If readerLoadActivity(LoadActivityExportReportAttempts) IsNot DBNull.Value Then Int32.TryParse(readerLoadActivity(LoadActivityExportReportAttempts), exportAttemptsCount)

                  ' 13 columns: trace time, part type, part class, begin point, start, end, time
                  ' spent (NA_VALUE when null), processing time, billed minutes formatted with
                  ' TIME_FORMAT, comments, additional info, _icon or Nothing, arrow. IIf evaluates
                  ' both branches, so each column is read twice.
                  Dim rows As Object() = {(IIf(readerLoadActivity(LoadActivityTraceDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityTraceDateTime))), (IIf(readerLoadActivity(LoadActivityPartType) Is DBNull.Value, "", readerLoadActivity(LoadActivityPartType))), (IIf(readerLoadActivity(LoadActivityPartClass) Is DBNull.Value, "", readerLoadActivity(LoadActivityPartClass))), (IIf(readerLoadActivity(LoadActivityActivityBeginPointDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityBeginPointDateTime))), (IIf(readerLoadActivity(LoadActivityActivityStartDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityStartDateTime))), (IIf(readerLoadActivity(LoadActivityActivityEndDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityEndDateTime))), (IIf(readerLoadActivity(LoadActivityTimeSpent) Is DBNull.Value, NA_VALUE, readerLoadActivity(LoadActivityTimeSpent))), (IIf(readerLoadActivity(LoadActivityProcessingTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityProcessingTime))), billedTimeInMinutes.ToString(TIME_FORMAT), (IIf(readerLoadActivity(LoadActivityComments) Is DBNull.Value, "", readerLoadActivity(LoadActivityComments))), (IIf(readerLoadActivity(LoadActivityAdditionalInfo) Is DBNull.Value, "", readerLoadActivity(LoadActivityAdditionalInfo))), (IIf(readerLoadActivity(LoadActivityIcon) Is DBNull.Value, Nothing, _icon)), (IIf(readerLoadActivity(LoadActivityArrow) Is DBNull.Value, "", readerLoadActivity(LoadActivityArrow)))}
                  loader.AddRow(rows, False, False, False, String.Empty)
                  processedPage += 1
                  ' Percent of the current page, e.g. 3 rows of 4 gives 75.
                  processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((processedPage / activityCount) * 100))

                  If processStatusUpdater.IsCancelRequested = True Then
                    Exit While
                  End If
                End While
              Catch ex As Exception
                ' Clearing activityAvailable ends the outer loop once OnEndPage has run. The
                ' message is parented to the updater's UI.
                activityAvailable = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationTitle, "Activity", "LoadDetailedActivityLog", ex.Message)
                MessageBox.Show(processStatusUpdater.UpdaterUI, ex.Message, loader.ProcessText, MessageBoxButtons.OK, MessageBoxIcon.Error)
              Finally
                ' Runs for every page that began, including ones that failed or were cancelled, so
                ' the handler always sees matched begin and end calls.
                loader.OnEndPage()
              End Try
              ' A cancel inside a page also ends the page loop, so no further OnBeginPage follows.
              If processStatusUpdater.IsCancelRequested = True Then
                Exit While
              End If
            End While
          Else
            ' Single pass capped at the filtered total computed in the first phase, or fewer if
            ' the reader runs out first.
            While (processedPage < activityCount AndAlso readerLoadActivity.Read())
              Dim totalBilledTimeInMinutes As Double = 0
              Dim processingTimeInMinutes As Double = 0
              Dim billedTimeInMinutes As Double = 0
              Dim exportAttemptsCount As Int32 = 0

              If readerLoadActivity(LoadActivityTimeSpent) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityTimeSpent), totalBilledTimeInMinutes)
              If readerLoadActivity(LoadActivityProcessingTime) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityProcessingTime), processingTimeInMinutes)
              If readerLoadActivity(LoadActivityBilledTime) IsNot DBNull.Value Then Double.TryParse(readerLoadActivity(LoadActivityBilledTime), billedTimeInMinutes)
              If readerLoadActivity(LoadActivityExportReportAttempts) IsNot DBNull.Value Then Int32.TryParse(readerLoadActivity(LoadActivityExportReportAttempts), exportAttemptsCount)
              Dim additionalInfo As String = String.Empty
              Dim comments As String = String.Empty

              If readerLoadActivity(LoadActivityAdditionalInfo) IsNot DBNull.Value Then additionalInfo = IIf(readerLoadActivity(LoadActivityAdditionalInfo) Is DBNull.Value, "", readerLoadActivity(LoadActivityAdditionalInfo))
              If readerLoadActivity(LoadActivityComments) IsNot DBNull.Value Then comments = IIf(readerLoadActivity(LoadActivityComments) Is DBNull.Value, "", readerLoadActivity(LoadActivityComments))

              ' 14 columns: begin point leads, followed by the same 13-column layout as the paged
              ' path.
              Dim rows As Object() = {(IIf(readerLoadActivity(LoadActivityActivityBeginPointDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityBeginPointDateTime))), (IIf(readerLoadActivity(LoadActivityTraceDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityTraceDateTime))), (IIf(readerLoadActivity(LoadActivityPartType) Is DBNull.Value, "", readerLoadActivity(LoadActivityPartType))), (IIf(readerLoadActivity(LoadActivityPartClass) Is DBNull.Value, "", readerLoadActivity(LoadActivityPartClass))), (IIf(readerLoadActivity(LoadActivityActivityBeginPointDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityBeginPointDateTime))), (IIf(readerLoadActivity(LoadActivityActivityStartDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityStartDateTime))), (IIf(readerLoadActivity(LoadActivityActivityEndDateTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityActivityEndDateTime))), (IIf(readerLoadActivity(LoadActivityTimeSpent) Is DBNull.Value, NA_VALUE, readerLoadActivity(LoadActivityTimeSpent))), (IIf(readerLoadActivity(LoadActivityProcessingTime) Is DBNull.Value, "", readerLoadActivity(LoadActivityProcessingTime))), billedTimeInMinutes.ToString(TIME_FORMAT), (IIf(readerLoadActivity(LoadActivityComments) Is DBNull.Value, "", readerLoadActivity(LoadActivityComments))), (IIf(readerLoadActivity(LoadActivityAdditionalInfo) Is DBNull.Value, "", readerLoadActivity(LoadActivityAdditionalInfo))), (IIf(readerLoadActivity(LoadActivityIcon) Is DBNull.Value, Nothing, _icon)), (IIf(readerLoadActivity(LoadActivityArrow) Is DBNull.Value, "", readerLoadActivity(LoadActivityArrow)))}
              ' The fourth argument is True only when the parsed export attempt count equals -5.
              ' The last argument is the raw icon column value, or "" when it is null.
              loader.AddRow(rows, False, False, exportAttemptsCount = -5, IIf(readerLoadActivity(LoadActivityIcon) Is DBNull.Value, "", readerLoadActivity(LoadActivityIcon)))
              processedPage += 1
              processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, CInt((processedPage / activityCount) * 100))

              If processStatusUpdater.IsCancelRequested = True Then
                Exit While
              End If
            End While
          End If
        Else
          ' Placeholder row: Nothing, an empty string and LoadActivityNoActivity, added when there
          ' is nothing to read or the first phase failed.
          loader.AddRow(New Object() {Nothing, "", LoadActivityNoActivity}, False, False, False, String.Empty)
        End If
        ' 100 is reported on every normal exit, including after a cancel request.
        processStatusUpdater.OnProcessStatusUpdate(loader.ProcessText, 100)
        loader.OnEnd()
      Catch ex As Exception
        ' Failures here are logged only, with no message box, unlike a failed page in the paged
        ' path.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationTitle, "Activity", "LoadDetailedActivityLog", LoadActivityActivityLoading, ex.Message)
      Finally
        ' Called with IntPtr.Zero on every exit, success or failure, before the reader and
        ' connection are released.
        GridView.LockWindowUpdate(IntPtr.Zero)
        ' The reader from the first phase is closed before its connection.
        If Not readerLoadActivity Is Nothing Then
          If Not readerLoadActivity.IsClosed Then readerLoadActivity.Close()
          readerLoadActivity = Nothing
        End If

        If Not activityConn Is Nothing Then
          If activityConn.State <> ConnectionState.Closed Then activityConn.Close()
          activityConn.Dispose()
          activityConn = Nothing
        End If
      End Try
    End Sub

    ''' <summary>
    ''' Draws the system Information icon into a bitmap of SystemInformation.SmallIconSize and
    ''' returns an icon that no longer depends on the temporary HICON.
    ''' </summary>
    Private Function ResizeIcon() As System.Drawing.Icon
      Dim iconSize As Size = SystemInformation.SmallIconSize
      Dim resizedIcon As System.Drawing.Icon
      ' Both the target and the source bitmap are disposed when this Using ends, after the icon
      ' has been cloned.
      Using bitmap As New Bitmap(iconSize.Width, iconSize.Height), sourceBitmap As Bitmap = SystemIcons.Information.ToBitmap
        Using g As Graphics = Graphics.FromImage(bitmap)
          g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
          g.DrawImage(sourceBitmap, New Rectangle(Point.Empty, iconSize))
        End Using
        ' Icon.FromHandle does not own the handle from GetHicon, so the icon is cloned before the
        ' handle is destroyed.
        Dim iconHandle As IntPtr = bitmap.GetHicon()
        resizedIcon = CType(System.Drawing.Icon.FromHandle(iconHandle).Clone(), System.Drawing.Icon)
        Try
          ' Frees the HICON created by GetHicon once the clone holds its own copy.
          DestroyIcon(iconHandle)
        Catch ex As DllNotFoundException
          ' Without user32 (Mono) the handle is not a user32 icon and is left as it is.
        Catch ex As EntryPointNotFoundException
        End Try
      End Using

      Return resizedIcon
    End Function

    ''' <summary>
    ''' user32 import used by the parameterless ResizeIcon to free the HICON from GetHicon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Scales bitmapSource to the system small-icon size with bicubic interpolation. Unlike the
    ''' parameterless overload, no clone is taken and DestroyIcon is not called.
    ''' </summary>
    Private Function ResizeIcon(ByVal bitmapSource As Bitmap) As System.Drawing.Icon
      Dim iconSize As Size = SystemInformation.SmallIconSize
      Dim bitmap As New Bitmap(iconSize.Width, iconSize.Height)
      Using g As Graphics = Graphics.FromImage(bitmap)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(bitmapSource, New Rectangle(Point.Empty, iconSize))
      End Using

      ' The returned icon wraps the HICON from GetHicon directly, and the intermediate bitmap is
      ' not disposed here.
      Return System.Drawing.Icon.FromHandle(bitmap.GetHicon())
    End Function
#End Region

  End Class
End Namespace
