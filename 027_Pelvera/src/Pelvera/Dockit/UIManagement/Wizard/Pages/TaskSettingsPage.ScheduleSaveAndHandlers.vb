' Turns the wizard's schedule controls into the task's schedule settings and keeps those controls
' consistent with each other. SaveScheduleSettings builds one runner action and fills the first
' trigger from the chosen schedule kind. It then calls SerializeGroups, which moves the task's
' entry into the chosen category element of an XML file, creating that file through CreateFile
' when it is absent. The change handlers mark the page dirty and refresh the schedule description.
' InvalidateScheduleSettings swaps the visible option group by combo index, and the password,
' advanced and month dialogs all work on the shared _taskSettings.ScheduleSettings.
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports System.Globalization

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages
Partial Class TaskSettingsPage
    Inherits Pelvera.Windows.Application.UI.FormView

#Region " Methods "

    ''' <summary>
    ''' The schedule kind is chosen by the combo's text, but the start time is chosen by its index.
    ''' The two only agree while indexes 0 to 3 stay Daily, Weekly, Monthly and Once, the order
    ''' InvalidateScheduleSettings also relies on.
    ''' </summary>
    Private Sub SaveScheduleSettings()
        Try
            Dim actionList As New List(Of PelveraTaskScheduler.ScheduleTaskAction)
            Dim action As New PelveraTaskScheduler.ScheduleTaskAction()
            ' The task name goes to the runner wrapped in double quotes, so a name containing
            ' spaces stays a single argument.
            action.ScheduleTaskRunnerArguments = Constants.DoubleQuotes & _
                                        _taskSettings.TaskName & Constants.DoubleQuotes
            ' The runner path is a plain concatenation onto the startup folder, with no separator
            ' added between them.
            action.ScheduleTaskRunnerAbsolutePath = Application.StartupPath + Constants.TaskRunnerEXE
            actionList.Add(action)
            ' Any existing actions are discarded; after saving, the task always has exactly this
            ' one action.
            _taskSettings.ScheduleSettings.Actions = actionList

            _taskSettings.ScheduleSettings.EnableSchedule = optCreateSchedule.Checked

            ' An empty Run-as box leaves the stored user name as it was rather than clearing it.
            If txtRunAs.Text <> "" Then _taskSettings.ScheduleSettings.UserName = txtRunAs.Text

            Dim scheduler As New List(Of PelveraTaskScheduler.ScheduleTrigger)
            Dim schedulerObject As New PelveraTaskScheduler.ScheduleTrigger

            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing Then
                If _taskSettings.ScheduleSettings.Triggers.Count > 0 Then
                    schedulerObject = _taskSettings.ScheduleSettings.Triggers(0)
                End If
            End If
            schedulerObject.EnableSchedule = optCreateSchedule.Checked
            With cmbScheduledTask
                Select Case .Text
                    Case Constants.ScheduledDailyForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Daily
                        ' Val converts the spinner's Decimal through its text, so a spinner value
                        ' of 3 becomes 3.
                        schedulerObject.DaysInterval = Val(nudDay.Value)

                    Case Constants.ScheduledWeekForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Weekly
                        schedulerObject.WeeksInterval = Convert.ToInt32(nudWeek.Value)

                        Dim strWeekDays As String = String.Empty
                        ' Days are appended in order from Sunday to Saturday, and the bar constant
                        ' is inserted only once something precedes it. For example, with Monday
                        ' and Wednesday checked the result is the Monday constant, the bar, then
                        ' the Wednesday constant, with no leading bar.
                        strWeekDays = IIf(chkSun.Checked, ComConstants.Sunday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkMon.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Monday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkTue.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Tuesday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkWed.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Wednesday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkThu.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Thursday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkFri.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Friday, "")
                        strWeekDays = strWeekDays & _
                                  IIf(chkSat.Checked, IIf(strWeekDays <> String.Empty, ComConstants.VerticalBar, "") & _
                                  ComConstants.Saturday, "")

                        schedulerObject.SelectedWeekDays = strWeekDays.ToUpper()

                    Case Constants.ScheduledMonthForm
                        ' With the numbered-day option, only the day number is stored. Otherwise
                        ' the week part and weekday are copied verbatim from the two combos' text.
                        If optDay.Checked Then
                            schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.MonthDays
                            schedulerObject.DaysOfMonth = Val(nudMonthDay.Value)
                        Else
                            schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.MonthOn
                            schedulerObject.SelectedWeekParts = cmbWeekPart.Text
                            schedulerObject.SelectedWeekDays = cmbDayOfWeek.Text
                        End If

                    Case Constants.ScheduledOnceForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.Once
                        ' This value is replaced by the index 3 branch below, which keeps the date
                        ' from dtpOnce but takes the time from dtpStartTime.
                        schedulerObject.StartDateTime = dtpOnce.Value

                    Case Constants.ScheduledLogonForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.AtLogOn
                    Case Constants.ScheduledStartupForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.AtSystemStartUp
                    Case Constants.ScheduledIdleForm
                        schedulerObject.ScheduleRunType = PelveraTaskScheduler.ScheduleTaskRunType.AtIdleTime
                        ' The idle interval is stored on ScheduleSettings itself, not on the
                        ' trigger.
                        _taskSettings.ScheduleSettings.IdleInterval = nudIdle.Value
                End Select
            End With

            ' Indexes 0 to 2 start today at the picked time, and index 3 starts on the chosen
            ' date. The remaining indexes leave StartDateTime untouched.
            Dim selectedMenuIndex As Integer = cmbScheduledTask.SelectedIndex

            Select Case selectedMenuIndex

                Case 0, 1, 2
                    Dim CurrentDate As Date = Date.Today.Date
                    ' The time is written as text with TimeStrings and parsed back with
                    ' Convert.ToDateTime under the current culture. If the combined string does
                    ' not parse, the exception skips the rest of the method, including
                    ' SerializeGroups.
                    Dim startTimeVal As String = dtpStartTime.Value.ToString(ComConstants.TimeStrings)

                    Dim generatedDateTimeVal As Date = Convert.ToDateTime(String.Format(ComConstants.StartDatevalues, _
                                                          CurrentDate.ToShortDateString, _
                                                          startTimeVal))
                    schedulerObject.StartDateTime = generatedDateTimeVal

                Case 3
                    Dim nonRecurring As Date = dtpOnce.Value.Date
                    Dim startTimeVal As String = dtpStartTime.Value.ToString(ComConstants.TimeStrings)
                    Dim generatedDateTimeVal As Date = Convert.ToDateTime(String.Format(ComConstants.StartDatevalues, _
                                                                           nonRecurring.ToShortDateString, _
                                                                            startTimeVal))
                    schedulerObject.StartDateTime = generatedDateTimeVal

            End Select

            ' A new list is attached only when none existed or it was empty; otherwise the edits
            ' went to Triggers(0).
            If _taskSettings.ScheduleSettings.Triggers Is Nothing OrElse _taskSettings.ScheduleSettings.Triggers.Count = 0 Then
                scheduler.Add(schedulerObject)
                _taskSettings.ScheduleSettings.Triggers = scheduler
            End If
            ' The category file is updated only after every schedule step above has succeeded.
            SerializeGroups()
        Catch ex As Exception
            ' Any failure here is logged with the same message and not rethrown, so the caller
            ' carries on normally.
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PelveraContent.Title, FileNotExistsMessage, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Nothing happens when the colour combo has no items. The method first removes the first child
    ''' element whose text equals the task name, then appends a new task element under the category
    ''' whose name attribute matches. Removing before adding means moving a task between categories
    ''' leaves no old entry behind. If no category matches, the file is still saved with the task
    ''' removed.
    ''' </summary>
    Private Sub SerializeGroups()
        If (cbColor.Items.Count > 0) Then
            Try
                ' With no selected item, colorChoice is Nothing and reading Name throws; that
                ' exception ends in the log below.
                Dim colorChoice As ColorInfo = cbColor.SelectedItem
                _taskSettings.CategoryName = colorChoice.Name

                Dim strFile As String = Pelvera.DMS.TaskManager.CategoryFilePath
                ' A missing file is created with an empty root element so that Load has a valid
                ' document to read.
                If Not IO.File.Exists(strFile) Then
                    Me.CreateFile(strFile)
                End If

                Dim doc As Xml.XmlDocument = New Xml.XmlDocument()
                doc.Load(strFile)
                Dim nodeList As Xml.XmlNodeList = doc.GetElementsByTagName(ComConstants.CategoryNode)
                If Not nodeList Is Nothing Then
                    Dim taskFound As Boolean = False
                    Dim j As Integer = 0
                    Dim node As Xml.XmlNode
                    For Each nodeElement As Xml.XmlElement In nodeList
                        ' Every child is cast to XmlElement, so a text or comment child under a
                        ' category throws. That exception is logged, and the file is not saved.
                        For Each childElement As Xml.XmlElement In nodeElement.ChildNodes
                            If childElement.InnerText = _taskSettings.TaskName Then
                                node = childElement
                                taskFound = True
                                Exit For
                            End If
                        Next childElement
                        If taskFound Then
                            ' j holds the category's position, so the same category is looked up
                            ' again by index to remove the child. The inner Exit For leaves only
                            ' the child loop, which is why taskFound is needed to leave the outer
                            ' loop.
                            doc.DocumentElement.GetElementsByTagName(ComConstants.CategoryNode).Item(j).RemoveChild(node)
                            Exit For
                        End If
                        j = j + 1
                    Next nodeElement
                End If

                'Create a new node when userchooses a category
                If Not nodeList Is Nothing Then
                    Dim nodecount As Integer = 0
                    For Each nodeElement As Xml.XmlElement In nodeList
                        ' A category without the name attribute makes Value throw, which aborts
                        ' the whole update.
                        If nodeElement.Attributes(ComConstants.NameAttribute).Value = _taskSettings.CategoryName Then

                            'Create a sub-child
                            Dim nodeCreate As Xml.XmlWriter = doc.DocumentElement.GetElementsByTagName(ComConstants.CategoryNode).Item(nodecount).CreateNavigator().AppendChild()
                            ' The writer from the navigator's AppendChild adds the element under
                            ' that category. Closing it commits the element to the document, so
                            ' this must happen before Save.
                            nodeCreate.WriteElementString(ComConstants.TaskNode, _taskSettings.TaskName)
                            nodeCreate.Flush()
                            nodeCreate.Close()

                            Exit For
                        End If
                        nodecount = nodecount + 1
                    Next nodeElement
                End If
                doc.Save(strFile)
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PelveraContent.Title, GroupNsertMessage, ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Creates the file, or truncates an existing one, with an XML declaration and an empty
    ''' Categories root. Closing the XmlTextWriter also closes the FileStream, which releases the
    ''' file for the Load that follows.
    ''' </summary>
    Private Sub CreateFile(ByVal filePath As String)
        Dim file As IO.FileStream = IO.File.Create(filePath)
        Dim tw As New Xml.XmlTextWriter(file, Nothing)
        tw.WriteStartDocument()
        tw.WriteStartElement(ComConstants.Categories)
        tw.WriteEndElement()
        tw.WriteEndDocument()
        tw.Flush()
        tw.Close()
    End Sub

    ''' <summary>
    ''' Returns one of three results: -1 when the weekly schedule is not selected, 1 when at least
    ''' one day is checked, and 0 when none is checked.
    ''' </summary>
    Private Function ValidateWeeklySettings() As Integer
        If (cmbScheduledTask.Text = Constants.ScheduledWeekForm) Then
            Return IIf(chkMon.Checked OrElse chkTue.Checked OrElse chkWed.Checked OrElse chkThu.Checked OrElse chkFri.Checked OrElse chkSat.Checked OrElse chkSun.Checked, 1, 0)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Applies only to the monthly schedule with numbered days. It returns -1 when that schedule is
    ''' not selected, when there is no stored trigger, or when the trigger has no day list.
    ''' Otherwise it joins the spinner text, each stored day entry and the current year with the
    ''' separator resource, and returns 1 if any of these forms a valid date, or 0 if none does.
    ''' </summary>
    Private Function ValidateMonthlySettings() As Integer
        If ((cmbScheduledTask.Text = Constants.ScheduledMonthForm) And (optDay.Checked)) Then
            Dim isDateValid As Boolean = True
            If Not _taskSettings.ScheduleSettings.Triggers Is Nothing AndAlso (_taskSettings.ScheduleSettings.Triggers.Count > 0) Then
                Dim scheduledDate As Object = _taskSettings.ScheduleSettings.Triggers(0)
                If Not (scheduledDate.DaysOfMonth Is Nothing) Then
                    ' The stored day list is split on the literal bar character.
                    Dim scheduledDaysArray As String() = scheduledDate.DaysOfMonth.Split(New Char() {"|"c})
                    Dim counter As Integer
                    For counter = 0 To scheduledDaysArray.Length - 1 Step 1
                        If IsDate(nudMonthDay.Text & engResources.valueSeperator & _
                                                  Trim(scheduledDaysArray(counter)) & engResources.valueSeperator & _
                                                   Year(Now)) Then
                            Exit For
                        End If
                    Next
                    ' The loop runs to completion only when nothing matched, leaving counter equal
                    ' to the array length. For example, with 3 entries and no match, counter ends
                    ' at 3, which is greater than 2, so the method returns 0.
                    If (counter > scheduledDaysArray.Length - 1) Then
                        isDateValid = False
                    End If
                    Return IIf(isDateValid, 1, 0)
                Else
                    Return -1
                End If
            End If
        Else
            Return -1
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Parses exactly with CustomLongDateFormat under the invariant culture. On any failure it
    ''' returns the current moment, so a bad string cannot be told apart from "now".
    ''' </summary>
    Private Function ParseDate(ByVal dateValue As String) As Date
        Dim returnDate As Date = Now
        Try
            returnDate = Date.ParseExact(dateValue, ComConstants.CustomLongDateFormat, CultureInfo.InvariantCulture)
        Catch ex As Exception
            returnDate = Now
        End Try
        Return returnDate
    End Function

    ''' <summary>
    ''' When the format holds only a time, ParseExact fills in today's date, and AssumeLocal marks
    ''' the result as local time. On failure it returns the current moment, as ParseDate does.
    ''' </summary>
    Private Function ParseStartTime(ByVal timeValue As String) As Date
        Dim returnDate As Date = Now
        Try
            returnDate = Date.ParseExact(timeValue, ComConstants.TimeStrings, _
                                         CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            returnDate = Now
        End Try
        Return returnDate
    End Function

    ''' <summary>
    ''' Makes the picker show times in the current culture's short time pattern; any error is
    ''' logged.
    ''' </summary>
    Private Function InitializeStartTimePicker()
        Try
            dtpStartTime.Format = DateTimePickerFormat.Custom
            dtpStartTime.CustomFormat = CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PelveraContent.Title, StartTimeMessage, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Fills whichever of the two profile combos matches the flag from the same profile source, and
    ''' selects the first entry when the list is not empty.
    ''' </summary>
    Private Sub LoadProfiles(ByVal isScheduledTask As Boolean)
        If (isScheduledTask) Then
            ProfileList.Items.Clear()
            ProfileList.Items.AddRange(Pelvera.DMS.ProfileManagerBase.GetProfiles(True))
            If (ProfileList.Items.Count > 0) Then
                ProfileList.SelectedIndex = 0
            End If
        Else
            InteractiveProfileList.Items.Clear()
            InteractiveProfileList.Items.AddRange(Pelvera.DMS.ProfileManagerBase.GetProfiles(True))
            If (InteractiveProfileList.Items.Count > 0) Then
                InteractiveProfileList.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' FindStringExact ignores case and returns -1 when nothing matches, so a missing profile
    ''' clears the selection. The index is only assigned when the combo has items.
    ''' </summary>
    Private Sub FindAndSelectProfile(ByVal sender As ComboBox, ByVal find As String)
        Dim index As Integer
        Try
            index = sender.FindStringExact(find)
            If sender.Items.Count > 0 Then
                sender.SelectedIndex = index
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PelveraContent.Title, "", ex.Message)
        End Try
    End Sub

    Private Sub ShowBaloonTip()
    End Sub

    ''' <summary>
    ''' Uses the admin center URL for scheduled-task types that have one, and otherwise the site
    ''' URL. When both are blank, an empty string goes to the dialog. The Using block disposes the
    ''' dialog once it closes.
    ''' </summary>
    Private Sub WebSsoLinkLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
        Dim browsedURL As String = String.Empty
        If ((_taskSettings.TaskType.StartsWith(engResources.scheduledTask)) AndAlso
            (Not String.IsNullOrWhiteSpace(_taskSettings.Site.AdminCenterURL))) Then
            browsedURL = _taskSettings.Site.AdminCenterURL
        Else
            If (Not String.IsNullOrWhiteSpace(_taskSettings.Site.URL)) Then
                browsedURL = _taskSettings.Site.URL
            End If
        End If
        Using webSsoDialog As New WebSsoDashboardDialog(browsedURL)
            webSsoDialog.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Hides the previous group and shows the one for the current index. The start time controls
    ''' and the advanced button are enabled only when a schedule is being created and the index is 0
    ''' to 3. For example, index 6 shows the idle group with the start time disabled. With no
    ''' selection (index -1), no case matches, so the previous group is shown again and the start
    ''' time stays enabled.
    ''' </summary>
    Private Sub InvalidateScheduleSettings()
        Dim Sharepoint As Boolean = True

        IsDirty = True

        If Not currentGroup Is Nothing Then
            currentGroup.Visible = False
        End If

        With cmbScheduledTask
            Select Case .SelectedIndex
                Case 0 ' Daily
                    currentGroup = grpScheduleDaily
                Case 1 ' Weekly
                    currentGroup = grpScheduleWeekly
                Case 2 ' Monthly
                    currentGroup = grpScheduleMonthly
                Case 3 ' Once
                    currentGroup = grpScheduleOnce
                Case 4, 5 ' Runs when a user logs on, Runs when the computer starts up
                    currentGroup = Nothing
                Case 6
                    currentGroup = grpScheduleIdle
            End Select
        End With

        Select Case cmbScheduledTask.SelectedIndex
            Case 0, 1, 2, 3
                Sharepoint = True
            Case 4, 5, 6
                Sharepoint = False
        End Select

        lblStartTime.Enabled = optCreateSchedule.Checked And Sharepoint

        dtpStartTime.Enabled = optCreateSchedule.Checked And Sharepoint

        cmdAdvanced.Enabled = optCreateSchedule.Checked And Sharepoint

        If Not currentGroup Is Nothing Then
            currentGroup.Visible = True
            currentGroup.BringToFront()
            currentGroup.Enabled = optCreateSchedule.Checked
        End If

        ' Runs last, so the description reflects the group and enabled states set above.
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' Whenever a schedule is being created and the box differs, ignoring case, from the domain and
    ''' user environment values joined by the co resource, the text is overwritten with them. In
    ''' that case a tooltip is also shown for 5000 milliseconds, so any other account typed earlier
    ''' is replaced each time this runs.
    ''' </summary>
    Private Sub InvalidateRunAsText()
        Try
            If optCreateSchedule.Checked Then
                txtRunAs.ReadOnly = False
                If String.Equals(txtRunAs.Text, Environ(engResources.userDoman) & engResources.co & Environ(engResources.userName),
                    StringComparison.InvariantCultureIgnoreCase) = False Then
                    txtRunAs.Text = Environ(engResources.userDoman) & engResources.co & Environ(engResources.userName)
                    BaloonTip.SetToolTip(txtRunAs, Constants.UserNamePasswordToolTip)
                    BaloonTip.Show(Constants.UserNamePasswordToolTip, txtRunAs, 5000)
                End If
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(PelveraContent.Title, StartUpMessage, ex.Message)
        End Try
    End Sub

    Private Sub txtExportTaskName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
        IsDirty = True
    End Sub

    Private Sub cmbScheduledTask_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
        InvalidateScheduleSettings()
    End Sub

    ''' <summary>
    ''' Shared by three radio buttons. Switching between them raises CheckedChanged on both the old
    ''' and the new button, so this body runs twice per switch.
    ''' </summary>
    Private Sub chkEnableSchedule_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCreateSchedule.CheckedChanged, optRunNow.CheckedChanged, optRunLater.CheckedChanged
        If AuthenticationComboBox.Items.Count >= 1 Then
            ' Setting the index to -1 before the stored value forces a selection change even when
            ' the index is already the same.
            AuthenticationComboBox.SelectedIndex = -1
            AuthenticationComboBox.SelectedIndex = _taskSettings.Site.Authentication
        End If

        Dim IsChecked As Boolean = optCreateSchedule.Checked

        IsDirty = True

        If IsChecked = True Then
            TabControl.SelectedIndex = 1
            ' The SharePoint panel is hidden only for the timer report export and scheduled file
            ' processing task types.
            If _taskSettings.TaskType <> engResources.timerReportExport And _taskSettings.TaskType <> engResources.scheduledFileProc Then
                SharePointPanel.Visible = True
            Else
                SharePointPanel.Visible = False
            End If

            ' The Run-as text is refreshed before its value is copied into ScheduleSettings
            ' further down.
            InvalidateRunAsText()
        Else
            TabControl.SelectedIndex = 0
        End If

        ScheduleSettingsBox.Visible = IsChecked

        ScheduleSettingsBox.Enabled = IsChecked

        ScheduleSettingsPanel.Enabled = IsChecked

        If IsChecked Then
            InvalidateScheduleSettings()
        End If
        If IsChecked Then _taskSettings.ScheduleSettings.UserName = txtRunAs.Text
        If _taskSettings.IsTaskReimport And _taskSettings.IsReimportTaskCreation Then
            txtExportTaskName.ReadOnly = False
        End If
        If IsChecked Then
            ' When a schedule is being created, authentication index 3 disables the Run-as box; in
            ' every other case the box stays enabled.
            txtRunAs.Enabled = Not (AuthenticationComboBox.SelectedIndex = 3)
        Else
            txtRunAs.Enabled = True
        End If
    End Sub

    Private Sub cmdPassword_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
        ' The dialog works directly on ScheduleSettings. The password is only flagged as changed
        ' when the dialog returns OK.
        Dim dialog As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)

        If dialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            _taskSettings.ScheduleSettings.HasPasswordChanged = True
        End If
        dialog.Dispose()
    End Sub

    Private Sub cmdAdvanced_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
        Dim dialog As New Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog(_taskSettings.ScheduleSettings)

        ' The exchange runs with True before the dialog is shown and with False only after OK, so
        ' a cancelled dialog skips the second exchange and leaves the description unchanged.
        dialog.DoDataExchange(True)
        If dialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
            Me.Refresh()
            IsDirty = True
            dialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If

        dialog.Dispose()
        dialog = Nothing
    End Sub

    Private Sub cmdSelectMonths_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
        ' Follows the same exchange order as the advanced dialog: True before showing, and False
        ' plus a description refresh only when the dialog returns OK.
        Dim dialog As New ScheduleMonthOptionsDialog(_taskSettings.ScheduleSettings)

        dialog.DoDataExchange(True)

        If dialog.ShowDialog(Me.FindForm()) = DialogResult.OK Then
            IsDirty = True
            dialog.DoDataExchange(False)
            DisplayScheduleDescription()
        End If

        dialog.Dispose()
        dialog = Nothing
    End Sub

    ''' <summary>
    ''' Every weekday box shares this handler, so any toggle marks the page dirty and rebuilds the
    ''' description.
    ''' </summary>
    Private Sub WeekDayCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSun.CheckedChanged, chkSat.CheckedChanged, chkFri.CheckedChanged, chkThu.CheckedChanged, chkWed.CheckedChanged, chkTue.CheckedChanged, chkMon.CheckedChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

    ''' <summary>
    ''' The day, week, month-day and idle spinners share this handler, so each value change marks
    ''' the page dirty and refreshes the description.
    ''' </summary>
    Private Sub nudOptions_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMonthDay.ValueChanged, nudDay.ValueChanged, nudIdle.ValueChanged, nudWeek.ValueChanged
        IsDirty = True
        DisplayScheduleDescription()
    End Sub

#End Region

End Class
End Namespace
