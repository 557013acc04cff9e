' Part of the main window that turns stored task settings and scheduler data into task summaries,
' draws the data-transfer and period usage bars from the usage service and license info, and
' routes menu, button and key actions either to DirectoryUsageLog with a command string or to
' modal dialogs. Grid handlers for the task tree and history share form state with the
' background-worker callbacks: isLeftButtonDown, set on mouse-down, gates the activity-log click;
' withoutCancel picks both when the tree rows are cleared and which status updater reports a
' finished load; isBuilding flips as a worker is cancelled or completes.
Imports System.Globalization
Imports System.IO
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.UIManagement.Common
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Usage

Namespace TaskTree
Partial Public Class MainForm
  Inherits System.Windows.Forms.Form
  Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator, StatusUpdates.IProcessStatusUpdater

#Region "Methods"
  ''' <summary>
  ''' Builds the summary shown for one task from its stored TaskSettings. Without settings it
  ''' returns a TaskInfo holding only the name and empty strings. An exception outside the inner
  ''' scheduler block is logged and the result stays Nothing, so callers must handle a null return.
  ''' </summary>
  Private Function LoadTaskInfo(ByVal taskName As String, ByVal taskPath As String) As TaskInfo
    Dim ret As TaskInfo = Nothing
    Dim row As New TaskTreeRow
    Dim cellStyle As New DataGridViewCellStyle
    Try
      Dim tdCategory As TaskSettings = TaskSettings.Load(taskName, taskPath)
      If tdCategory IsNot Nothing Then
        Dim taskCategory As String = String.Empty

        If tdCategory.Category <> String.Empty Then
          taskCategory = tdCategory.Category
        End If
        Dim description As String = tdCategory.Description
        Dim scheduleText As String = tdCategory.ScheduleText().Trim()
        Dim schedule As String = String.Empty
        If scheduleText <> String.Empty Then
          schedule = scheduleText
        End If
        Dim scheduler, scheduledTask As Object
        Dim details As New List(Of DetailItem)
        Dim runTime As String
        Try
          ' The scheduler is reached by late binding: it is created from a ProgID, and its
          ' connection property is then set through CallByName. Any failure in this block is only
          ' logged, and the task summary is still built from the stored settings.
          scheduler = CreateObject(ResourceStrings.SchedulerProgId(), "")
          CallByName(scheduler, ResourceStrings.SchedulerConnectProperty(), CallType.Let, ResourceStrings.SchedulerConnectValue())

          If scheduler IsNot Nothing And ScheduleTaskSettings.IsTaskExists(taskName, True) Then
            scheduledTask = CallByName(scheduler, ResourceStrings.SchedulerGetTaskMethod(), CallType.Get, taskName)
            If scheduledTask IsNot Nothing Then
              Dim farmIdArgument As Object = Nothing
              ' The farm id member is read with a single Nothing argument, and the result is
              ' indexed at 0, so it must come back as an indexable value.
              Dim farmIds As Object = CallByName(scheduledTask, ResourceStrings.TaskFarmIdMember(), CallType.Get, farmIdArgument)

              details.Add(New DetailItem(ResourceStrings.FarmIdLabel(), CStr(farmIds(0))))
              farmIds = Nothing

              details.Add(New DetailItem(ResourceStrings.WebUrlLabel(), ScheduleTaskSettings.GetWebUrl(scheduledTask)))
              details.Add(New DetailItem(ResourceStrings.ListNameLabel(), ScheduleTaskSettings.GetListName(scheduledTask)))
              ' The view lookup has its own handler, so a failure here costs only the view-name
              ' detail, not the farm, web or list items added above.
              Try
                If CallByName(scheduledTask, ResourceStrings.TaskViewIdMember(), CallType.Get) IsNot Nothing Then
                  details.Add(New DetailItem(ResourceStrings.ViewNameLabel(), ScheduleTaskSettings.GetViewName(scheduledTask)))
                End If
              Catch ex As Exception
                Logger.Instance().WriteToLog(ResourceStrings.ScheduleLogCategory(), ResourceStrings.ScheduleLogMessage(), New Object() {ResourceStrings.ViewNameLogPrefix(), ex.Message})
              End Try
              scheduledTask = Nothing
            End If
            scheduler = Nothing
          End If

        Catch exp As Exception
          Logger.Instance().WriteToLog(ResourceStrings.ScheduleLogCategory(), ResourceStrings.ScheduleLogMessage(), exp.Message)
        Finally
          scheduledTask = Nothing
          scheduler = Nothing
        End Try
        runTime = tdCategory.GetTaskName()
        ' The value set on the previous line is replaced here by the next run date and time,
        ' joined by the resource separator and followed by the suffix.
        runTime = String.Concat(tdCategory.NextRunDate(), ResourceStrings.RunTimeSeparator(), tdCategory.NextRunTime(), ResourceStrings.RunTimeSuffix())

        ret = New TaskInfo(tdCategory.GetTaskName(), description,
                           schedule,
                           tdCategory.Frequency(), tdCategory.StatusText(),
                           runTime, tdCategory.LastRun(), taskCategory
                          )
      Else
        ret = New TaskInfo(taskName, "", "", "", "", "", "", "")
      End If

    Catch ex As Exception
      Logger.Instance().WriteToLog(ResourceStrings.MainFormLogCategory(), ResourceStrings.LoadTaskInfoLogMessage(), ex.Message)
    End Try
    Return ret
  End Function

  ''' <summary>
  ''' The license check is skipped entirely for grace-period and unregistered evaluations. Otherwise
  ''' a changed license sends the license command through DirectoryUsageLog and repaints the form,
  ''' and any error is logged instead of raised.
  ''' </summary>
  Private Sub CheckLicenseAndRefresh()
    If Not (AppInfo.EvaluationType = EvalTypeEnum.GracePeriod Or AppInfo.EvaluationType = EvalTypeEnum.Unregistered) Then
      Try
        If LicenseChecker.IsLicenseChanged() Then
          DirectoryUsageLog(ResourceStrings.LicenseCommand(), "")
          Me.Refresh()
        End If
      Catch ex As Exception
        Logger.Instance().WriteToLog(ResourceStrings.MainFormLogCategory(), ResourceStrings.CheckLicenseLogMessage(), ex.Message)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' The usage service is refreshed first, so every read below sees current figures. A usedSize of
  ''' -1 from DataCounter marks data usage as unknown. In that case the data bar shows a fixed 5 of
  ''' 100, and the label says that usage is not available.
  ''' </summary>
  Private Sub UpdateUsageDisplay()
    UsageService.Refresh()
    Dim usedSize As Double = DataCounter.UsedMegabytes()
    Dim usedSizeDisplay As String = String.Empty
    ' Megabytes become gigabytes at 1024 with one decimal. For example, 1536 MB gives 1.5 followed
    ' by the gigabyte unit, while 900 MB stays as 900 with the megabyte unit.
    If usedSize >= 1024 Then
      usedSizeDisplay = Math.Round(usedSize / 1024, 1) & ResourceStrings.UsedGigabytesUnit()
    Else
      usedSizeDisplay = usedSize & ResourceStrings.UsedMegabytesUnit()
    End If

    Dim sizeLimitInBytes As Double = 0.0
    Dim periodUsed As Integer = CInt(AppInfo.DaysUsed)
    Dim periodLimit As Double = CDbl(AppInfo.PeriodDays)
    ' With no size limit the starting value stays 0, so the subtraction below makes the value
    ' negative by the bytes used.
    If Not String.IsNullOrEmpty(UsageService.SizeLimitBytes()) Then
      sizeLimitInBytes = Double.Parse(UsageService.SizeLimitBytes())
    End If
    ' This holds the remaining bytes rather than the limit. For example, a limit of 10737418240
    ' with 2147483648 used leaves 8589934592, which FormatByteSize shows as 8 with the gigabyte
    ' unit.
    sizeLimitInBytes -= UsageService.UsedBytes()
    Dim displaySizeLimit As String = FormatByteSize(CStr(sizeLimitInBytes))

    DataUsageLabel.Text = ResourceStrings.UsageNotAvailableText()
    PeriodUsageLabel.Text = ResourceStrings.UsageNotAvailableText()
    Dim today As DateTime
    Select Case AppInfo.PlanType
      Case ResourceStrings.DailyPlanType()
        If AppInfo.CountDaysFromStart Then
          today = DateTime.Today
          today = today.Date
          ' The count is inclusive, so a start date of today gives 1. This parse uses the invariant
          ' culture, as the monthly and annual branch does for the service start date.
          periodUsed = today.Subtract(DateTime.Parse(UsageService.StartDate(), CultureInfo.InvariantCulture)).Days + 1
        End If
        If usedSize = -1 Then
          DataTransferredIndicator.SetMaximum(100)
          DataTransferredIndicator.SetValue(5)
          DataUsageLabel.Text = ResourceStrings.UsageNotAvailableText()
        Else
          ' Adding the used bytes back gives the full limit in MB, so the bar runs from 0 to the
          ' limit. In the example above, the maximum is 10240 and the value is 2048. With no limit
          ' set, the maximum becomes 0.
          DataTransferredIndicator.SetMaximum((sizeLimitInBytes + UsageService.UsedBytes()) / 1048576.0)
          DataTransferredIndicator.SetValue(UsageService.UsedBytes() / 1048576.0)
          DataUsageLabel.Text = ResourceStrings.DataUsagePrefix() & displaySizeLimit & ResourceStrings.UsageSeparator() & usedSizeDisplay & ResourceStrings.UsageSuffix()
        End If
        PeriodIndicator.SetMaximum(periodLimit)
        ' The bar value is one less than the label's inclusive day count, so on the first day the
        ' bar is empty while the label shows 1. For example, two days after the start date the
        ' count is 3 of 30, and the bar is at 2.
        PeriodIndicator.SetValue(periodUsed - 1)
        PeriodUsageLabel.Text = ResourceStrings.PeriodUsagePrefix() & periodUsed & ResourceStrings.UsageSeparator() & periodLimit & ResourceStrings.UsageSuffix()

      Case ResourceStrings.MonthlyPlanType(), ResourceStrings.AnnualPlanType()
        If AppInfo.CountDaysFromStart Then
          ' The activation date takes priority over the service start date. It is parsed with the
          ' current culture, because no culture is passed.
          If Not String.IsNullOrEmpty(AppInfo.ActivationDate) Then
            today = DateTime.Today
            today = today.Date
            periodUsed = today.Subtract(DateTime.Parse(AppInfo.ActivationDate)).Days + 1
          Else
            today = DateTime.Today
            today = today.Date
            periodUsed = today.Subtract(DateTime.Parse(UsageService.StartDate(), CultureInfo.InvariantCulture)).Days + 1
          End If
        End If
        If usedSize = -1 Then
          DataTransferredIndicator.SetMaximum(100)
          DataTransferredIndicator.SetValue(5)
          DataUsageLabel.Text = ResourceStrings.UsageNotAvailableText()
        Else
          DataTransferredIndicator.SetMaximum((sizeLimitInBytes + UsageService.UsedBytes()) / 1048576.0)
          DataTransferredIndicator.SetValue(UsageService.UsedBytes() / 1048576.0)
          DataUsageLabel.Text = ResourceStrings.DataUsagePrefix() & displaySizeLimit & ResourceStrings.UsageSeparator() & usedSizeDisplay & ResourceStrings.UsageSuffix()
        End If
        PeriodIndicator.SetMaximum(periodLimit)
        PeriodIndicator.SetValue(periodUsed - 1)
        PeriodUsageLabel.Text = ResourceStrings.PeriodUsagePrefix() & periodUsed & ResourceStrings.UsageSeparator() & periodLimit & ResourceStrings.UsageSuffix()

      ' The limit-reached plan types show both bars as unavailable, with a placeholder of 5 on a
      ' scale of 100.
      Case ResourceStrings.LimitReachedPlanType(), ResourceStrings.LimitReachedPlanTypeAlt()
        DataTransferredIndicator.SetValue(5)
        PeriodIndicator.SetValue(5)

        DataTransferredIndicator.SetMaximum(100)
        PeriodIndicator.SetMaximum(100)

        DataUsageLabel.Text = ResourceStrings.UsageNotAvailableText()
        PeriodUsageLabel.Text = ResourceStrings.UsageNotAvailableText()

      Case Else
        ' Unlimited plans fill both bars to their current maximum, so the checks below also turn
        ' both bars red and highlighted.
        DataTransferredIndicator.SetValue(DataTransferredIndicator.GetMaximum())
        PeriodIndicator.SetValue(PeriodIndicator.GetMaximum())
        DataUsageLabel.Text = ResourceStrings.UnlimitedUsageText()
        PeriodUsageLabel.Text = ResourceStrings.UnlimitedUsageText()
    End Select

    ' A bar at or over its maximum is drawn red and highlighted, with a bold 8-point font. Below
    ' the maximum, highlighting is turned off and the normal colour is set again.
    If DataTransferredIndicator.GetValue() >= DataTransferredIndicator.GetMaximum() Then
      DataTransferredIndicator.SetBarColor(Color.Red)
      DataTransferredIndicator.SetHighlight(True)
      DataTransferredIndicator.SetTextFont(New System.Drawing.Font(ResourceStrings.IndicatorFontName(), 8, System.Drawing.FontStyle.Bold))
    Else
      DataTransferredIndicator.SetHighlight(False)
      DataTransferredIndicator.SetBarColor(System.Drawing.Color.DodgerBlue)
    End If

    If PeriodIndicator.GetValue() >= PeriodIndicator.GetMaximum() Then
      PeriodIndicator.SetBarColor(Color.Red)
      PeriodIndicator.SetHighlight(True)
      PeriodIndicator.SetTextFont(New System.Drawing.Font(ResourceStrings.IndicatorFontName(), 8, System.Drawing.FontStyle.Bold))
    Else
      PeriodIndicator.SetHighlight(False)
      PeriodIndicator.SetBarColor(System.Drawing.Color.RoyalBlue)
    End If
  End Sub

  ''' <summary>
  ''' Scales a byte count, given as text, by powers of 1024 to the largest unit that keeps the value
  ''' at or above 1, then rounds to one decimal. For example, "1572864" becomes 1.5 with the
  ''' megabyte unit. Values under 1024, including negative ones, keep the byte unit. Text that does
  ''' not parse gives 0 with an empty unit after the separator.
  ''' </summary>
  Private Shared Function FormatByteSize(ByVal size As String) As String
    Dim value As Double = 0.0
    Dim unit As String = String.Empty
    Dim sizeInBytes As String = String.Empty
    If Double.TryParse(size, value) Then

      If value >= 1099511627776.0 Then

        value /= 1099511627776.0
        unit = ResourceStrings.TerabyteUnit()

      ElseIf value >= 1073741824.0 Then

        value /= 1073741824.0
        unit = ResourceStrings.GigabyteUnit()

      ElseIf value >= 1048576.0 Then

        value /= 1048576.0
        unit = ResourceStrings.MegabyteUnit()

      ElseIf value >= 1024.0 Then

        value /= 1024.0
        unit = ResourceStrings.KilobyteUnit()
      Else
        unit = ResourceStrings.ByteUnit()
      End If
    End If
    ' Math.Round uses banker's rounding by default, and ToString formats with the current culture,
    ' so the decimal mark follows the user's settings.
    Return Math.Round(value, 1).ToString() + ResourceStrings.SizeUnitSeparator() + unit
  End Function

  ''' <summary>
  ''' The action handlers below each pass a fixed command string to DirectoryUsageLog. Only the
  ''' fifth and thirteenth also pass an argument string, and the rest pass an empty one.
  ''' </summary>
  Private Sub OnActionOneClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionOneCommand(), "")
  End Sub

  Private Sub OnActionTwoClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionTwoCommand(), "")
  End Sub

  Private Sub OnActionThreeClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionThreeCommand(), "")
  End Sub

  Private Sub OnActionFourClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionFourCommand(), "")
  End Sub

  Private Sub OnActionFiveClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionFiveCommand(), ResourceStrings.ActionFiveArgument())
  End Sub

  Private Sub OnActionSixClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionSixCommand(), "")
  End Sub

  ''' <summary>
  ''' This handler is wired to both the activity-log menu item and its button, so the two run the
  ''' same command.
  ''' </summary>
  Private Sub OnActionSevenClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewActivityLogMenuItem.Click, ViewActivityLogButton.Click
    DirectoryUsageLog(ResourceStrings.ActivityLogCommand(), "")
  End Sub

  Private Sub OnActionEightClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionEightCommand(), "")
  End Sub

  Private Sub OnActionNineClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.LicenseCommand(), "")
  End Sub

  Private Sub OnActionTenClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionTenCommand(), "")
  End Sub

  Private Sub OnSettingsDialogClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ' Dialogs are opened modally over this form inside Using blocks, so each is disposed when it
    ' closes.
    Using vd As New ServiceLogNames(String.Empty)

      vd.ShowDialog(Me)
    End Using
  End Sub

  Private Sub OnAboutDialogClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutMenuItem.Click
    Using aboutDialog As New AboutDialog2

      aboutDialog.ShowDialog(Me)
    End Using
  End Sub

  Private Sub OnProxySettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProxySettingsToolStripMenuItem.Click
    ' A default proxy dialog is created first. If a saved settings file exists and loads to a
    ' non-null object, that dialog is disposed and replaced by one seeded with the loaded
    ' settings.
    Dim proxyDialog As New ProxySettingsDialog
    If System.IO.File.Exists(AppPaths.SettingsFolder() & ResourceStrings.ProxySettingsFileName()) Then
      Dim proxySettings As New HttpProxySettings
      proxySettings = ConfigFile(Of HttpProxySettings).Load(AppPaths.SettingsFolder() & ResourceStrings.ProxySettingsFileName())
      If proxySettings IsNot Nothing Then
        proxyDialog.Dispose()
        proxyDialog = New ProxySettingsDialog(proxySettings)
      End If
    End If
    ' This dialog is not in a Using block, because the instance may be swapped above, so it is
    ' disposed explicitly once ShowDialog returns.
    proxyDialog.ShowDialog(Me)
    proxyDialog.Dispose()
  End Sub

  Private Sub OnOptionsDialogClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Using FolderSetings As New OptionsDialog

      FolderSetings.ShowDialog(Me)
    End Using
  End Sub

  Private Sub OnSecondDialogClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Using secondDialog As New SecondDialog

      secondDialog.ShowDialog(Me)
    End Using
  End Sub

  Private Sub OnThirdDialogClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Using thirdDialog As New ThirdDialog

      thirdDialog.ShowDialog(Me)
    End Using
  End Sub

  Private Sub OnActionElevenClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionElevenCommand(), "")
  End Sub

  Private Sub OnActionTwelveClick(ByVal sender As Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionTwelveCommand(), "")
  End Sub

  Private Sub OnActionThirteenClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    DirectoryUsageLog(ResourceStrings.ActionThirteenCommand(), ResourceStrings.ActionThirteenArgument())
  End Sub

  Private Sub OnHelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsMenuItem.Click
    ' The startup path and the help file name are joined without adding a path separator.
    Dim helpFilePath As String = System.Windows.Forms.Application.StartupPath & ResourceStrings.HelpFileName()
    ' The status text is cleared before the help window opens or the missing-file warning is
    ' shown.
    OnProcessStatusUpdate("")
    If File.Exists(helpFilePath) Then
      Help.ShowHelp(Me, helpFilePath)
    Else
      MessageBox.Show(ResourceStrings.HelpFileMissingMessage(), AppInfo.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If
  End Sub

  Private Sub OnFormLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    ' The data folder is captured before theming and refresh run. If the folder reported
    ' afterwards differs, ignoring case, the task tree is reloaded. Usage is always redrawn last.
    Dim dataFolder As String = AppPaths.DataFolder()

    ThemeHelper.ApplyTheme(Me, My.Resources.SPlistX_96_PNG, False)
    Refresh()
    Text = AppInfo.ProductTitle()
    If Not String.Equals(dataFolder, AppPaths.DataFolder(), StringComparison.InvariantCultureIgnoreCase) Then
      ReloadTaskTree()
    End If
    UpdateUsageDisplay()
  End Sub

  Private Sub OnUsageRefreshed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshMenuItem.Click
    ' Usage is redrawn before the task tree is reloaded.
    UpdateUsageDisplay()
    ReloadTaskTree()
  End Sub

  Private Sub OnExitClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitMenuItem.Click
    OnProcessStatusUpdate(ResourceStrings.ExitStatusMessage())
    ' The application exits only when no tracked processes remain. Otherwise the form is closed,
    ' and the status reports that exit is pending.
    Me.Close()
    If activeProcessNames.Count = 0 Then
      System.Windows.Forms.Application.Exit()
    Else
      OnProcessStatusUpdate(ResourceStrings.ExitPendingMessage())
    End If
  End Sub

  Private Sub OnFormShown(ByVal sender As Object, ByVal e As System.EventArgs)
  End Sub

  ''' <summary>
  ''' While selection handling is suppressed, rows are not loaded. The current row index is stored
  ''' in prevTaskHistoryRowIndex before its history details load. The Finally block resizes the
  ''' history columns on every path, including suppressed and failed ones.
  ''' </summary>
  Private Sub OnTaskSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskHistoryGridView.SelectionChanged
    Dim currentRow As DataGridViewRow = Nothing
    Try
      If Not IsSelectionSuppressed Then
        currentRow = TaskHistoryGridView.CurrentRow
        If Not currentRow Is Nothing Then
          prevTaskHistoryRowIndex = currentRow.Index
          LoadHistoryDetails()
        End If
      End If
    Catch ex As Exception
      Logger.Instance().WriteToLog(ResourceStrings.MainFormLogCategory(), ResourceStrings.TaskSelectionLogMessage(), ex.Message)
    Finally
      ResizeHistoryColumns()
    End Try

  End Sub

  Private Sub OnActivityLogClick(ByVal sender As Object, ByVal e As System.EventArgs)
    ' isLeftButtonDown is set by OnTaskTreeMouseDown, so this acts only when the last mouse press
    ' there was the left button and the activity-log button is enabled.
    If isLeftButtonDown And ViewActivityLogButton.Enabled Then
      DirectoryUsageLog(ResourceStrings.ActivityLogCommand(), "")
    End If
  End Sub

  Private Sub OnActivityLogKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TaskHistoryGridView.KeyDown
    ' Only a plain Enter, with no Alt, Control or Shift, opens the activity log, and only while
    ' its button is enabled.
    If e.KeyCode = Keys.Enter And Not e.Alt And Not e.Control And Not e.Shift And ViewActivityLogButton.Enabled Then
      DirectoryUsageLog(ResourceStrings.ActivityLogCommand(), "")
      e.Handled = True
    End If
  End Sub

  ''' <summary>
  ''' For scheduled-task ids, the settings are loaded from the schedule database. oldDescription is
  ''' written only when the stored description is null or empty and differs from it, ignoring case.
  ''' </summary>
  Private Sub SaveTaskDescription(ByVal oldDescription As String, ByVal taskPath As String, ByVal taskId As String)
    Try
      If taskId.StartsWith(ResourceStrings.ScheduledTaskPrefix()) Then
        Dim taskSetting As TaskSettings = TaskSettings.Load(taskPath, taskId, AppPaths.ScheduleDatabasePath())
        If taskSetting IsNot Nothing AndAlso (String.IsNullOrEmpty(taskSetting.Description) And Not String.Equals(taskSetting.Description, oldDescription, StringComparison.InvariantCultureIgnoreCase)) Then
          taskSetting.Description = oldDescription
          taskSetting.Save()
        End If
      Else
        Dim taskSetting As TaskSettings = TaskSettings.Load(taskPath, taskId)
        If Not taskSetting Is Nothing Then
          If String.IsNullOrEmpty(taskSetting.Description) And Not String.Equals(taskSetting.Description, oldDescription, StringComparison.InvariantCultureIgnoreCase) Then
            taskSetting.Description = oldDescription
            taskSetting.Save()
          End If
          ' Whatever the check above decided, the description is set and saved here. A
          ' non-scheduled task therefore always ends with oldDescription stored.
          taskSetting.Description = oldDescription
          taskSetting.Save()
        End If
      End If

    Catch ex As Exception
      Logger.Instance().WriteToLog(ResourceStrings.MainFormLogCategory(), ResourceStrings.SaveDescriptionLogMessage(), ex.Message)
    End Try

  End Sub

  Private Sub OnTaskTreeCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    Try
      Dim taskTreeGrid As System.Windows.Forms.DataGridView = TaskTreeGridView
      ' Whether a row is a task is read from the Tag of the bitmap in the IsTask column of the
      ' last selected row. If no row is selected, this throws, and the error is logged below.
      Dim isTask As Boolean = CBool(CType(TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).Cells(ResourceStrings.IsTaskColumnName()).Value, Bitmap).Tag)
      ' Light-gray text marks a placeholder description. Clicking column 1 clears the value and
      ' replaces the cell style with a fresh default.
      If taskTreeGrid.Rows(e.RowIndex).Cells(ResourceStrings.DescriptionColumnName()).Style.ForeColor = System.Drawing.Color.LightGray Then
        If e.ColumnIndex = 1 Then
          taskTreeGrid.Rows(e.RowIndex).Cells(ResourceStrings.DescriptionColumnName()).Value = ""
          taskTreeGrid.Rows(e.RowIndex).Cells(ResourceStrings.DescriptionColumnName()).Style = New DataGridViewCellStyle
        End If
      End If
      If isTask = True Then
        If e.ColumnIndex = 1 Then
          ' For task rows, clicking column 1 starts editing without selecting the text, then
          ' brings cellEditor to the front and focuses it.
          TaskTreeGridView.BeginEdit(False)
          Me.cellEditor.BringToFront()
          Me.cellEditor.Focus()
        End If
      End If
    Catch ex As Exception
      Logger.Instance().WriteToLog(ResourceStrings.MainFormLogCategory(), ResourceStrings.CellClickLogMessage(), ex.Message)
    End Try
  End Sub

  Private Sub OnTaskTreeCellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    ' Casting -1 sets every DataGridViewDataErrorContexts flag for the commit.
    Me.TaskTreeGridView.EndEdit(CType(-1, DataGridViewDataErrorContexts))
  End Sub

  Private Sub OnTaskTreeMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    If e.Button = System.Windows.Forms.MouseButtons.Left Then
      isLeftButtonDown = True
    Else
      isLeftButtonDown = False
    End If
  End Sub

  Private Sub OnTaskHistoryLoaded(ByVal sender As Object, ByVal args As TaskHistoryLoadedArgs)
    ' The tree rows are cleared when loading runs without cancel or when one row or fewer remain.
    ' The status is then reported through the updater that matches the mode. The cursor is reset
    ' either way.
    If withoutCancel Or args.TaskTree().TreeRows().Count <= 1 Then
      args.TaskTree().TreeRows().Clear()
      If withoutCancel Then
        Me.processStatusUpdater.UpdateStatus(Me, ResourceStrings.HistoryLoadedStatus(), args.TaskTree())
      Else
        Me.processStatusUpdaterWithCancel.UpdateStatus(Me, ResourceStrings.HistoryLoadedStatus(), args.TaskTree())
      End If
    End If
    Cursor.Current = System.Windows.Forms.Cursors.Default
  End Sub

  Private Sub OnTaskTreeContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Dim rowIndex As Integer
    Dim taskContextMenu As System.Windows.Forms.ContextMenuStrip
    If e.Button = MouseButtons.Right Then
      ' The context menu appears only for right-clicks in the scheduled-tasks category on a real
      ' row (hit-test index not -1). A right-clicked row that is not yet selected becomes the only
      ' selected row.
      If CType(cbTaskListCategory.SelectedItem, CategoryItem).CategoryName() = ResourceStrings.ScheduledTasksCategory() Then
        rowIndex = TaskTreeGridView.HitTest(e.X, e.Y).RowIndex
        If rowIndex <> -1 Then
          If TaskTreeGridView.GridRows()(rowIndex).Selected = False Then
            TaskTreeGridView.ClearSelection()
            TaskTreeGridView.GridRows()(rowIndex).Selected = True
          End If
          If TaskTreeGridView.SelectedRows.Count > 0 Then
            If CBool(CType(TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).Cells(ResourceStrings.IsTaskColumnName()).Value, Bitmap).Tag) = True Then
              taskContextMenu = New System.Windows.Forms.ContextMenuStrip
              ' One menu entry is made for every row in the tree, each showing that row's state
              ' image at its native size and its state text, with all entries sharing one click
              ' handler.
              For Each rowView As TaskTreeRow In TaskTreeGridView.TreeRows()
                Dim taskStatusImage As System.Drawing.Image = rowView.StateImage()
                Dim taskStatus As String = CStr(rowView.RowCells()(ResourceStrings.TaskStateColumnName()).Value)
                Dim thatOption As New ToolStripMenuItem(taskStatus, taskStatusImage, AddressOf OnTaskStateMenuItemClick)
                thatOption.ImageScaling = ToolStripItemImageScaling.None
                taskContextMenu.Items.Add(thatOption)
              Next
              ' Any menu already attached to the row is disposed before the new one replaces it,
              ' so repeated right-clicks do not pile up menus.
              If TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).ContextMenuStrip IsNot Nothing Then
                TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).ContextMenuStrip.Dispose()
              End If
              TaskTreeGridView.SelectedRows(TaskTreeGridView.SelectedRows.Count - 1).ContextMenuStrip = taskContextMenu
              taskContextMenu.Show(System.Windows.Forms.Cursor.Position)

            End If
          End If
        End If
      End If
    End If
  End Sub

  Private Sub OnWorkerStarting(ByVal sender As Object, ByVal args As WorkerStartArgs)
    ' The same clearing rule as for loaded history applies here, then the wait cursor is shown
    ' while the worker runs.
    If withoutCancel Or args.TaskTree().TreeRows().Count <= 1 Then
      args.TaskTree().TreeRows().Clear()
    End If
    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
  End Sub

  Private Sub OnWorkerCancelled(ByVal sender As Object, ByVal args As WorkerCancelArgs)

    ' A cancelled worker clears isBuilding but leaves the wait cursor showing.
    isBuilding = False
    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
  End Sub

  Private Sub OnWorkerCompleted(ByVal sender As Object, ByVal args As WorkerDoneArgs)

    ' On completion isBuilding is set, the history is cleared and its grid reset, and task
    ' commands are disabled before the normal cursor returns.
    isBuilding = True
    ClearTaskHistory()
    GridHelper.ResetGrid(TaskHistoryGridView)
    DisableTaskCommands()
    Cursor.Current = System.Windows.Forms.Cursors.Default
  End Sub
#End Region

End Class


End Namespace
