' Copies the schedule controls on this page into Instance.ScheduleTaskSettings and records the
' task name in an XML profile-history file. It also checks the weekly and monthly choices, parses
' stored dates and times, and handles the page's events. ApplyScheduleSettings fills the settings
' first and then calls UpdateScheduleFile, so the history is written only after the task name is
' set. Most handlers set IsDirty and rebuild the schedule description. The field _authGroup
' remembers which option group is shown, so UpdateScheduleVisibility can hide it before showing
' the next one.
Imports System.IO
Imports System.Xml
Imports Pelvera.Windows.Application.Logging
Imports Contracts
Imports TaskWizard
Imports ActivityDialogs

Namespace App.Scheduling

    Partial Friend Class ScheduleTaskPage
        Inherits Pelvera.Windows.Application.UI.FormView

        ''' <summary>
        ''' Reads the controls into the shared settings object. The first Select uses the combo's
        ''' display text to pick the run type. The second Select uses the combo's index to set the
        ''' start date and time, so the item order must match the index mapping used in
        ''' UpdateScheduleVisibility.
        ''' </summary>
        Private Sub ApplyScheduleSettings()
            Instance.ScheduleTaskSettings.ScheduleTaskName = Instance.TaskName
            ' The runner path is a shared (type-level) setting, not a per-task value. It is the
            ' startup folder with the export path resource appended.
            Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & ResourceStrings.ApplicationExportAbsolutePath
            Instance.ScheduleTaskSettings.EnableSchedule = optCreateSchedule.Checked

            ' An empty Run As box leaves any user name already stored in the settings unchanged.
            If (txtRunAs.Text <> "") Then
                Instance.ScheduleTaskSettings.UserName = txtRunAs.Text
            End If

            Select Case cmbScheduledTask.Text
                Case ResourceStrings.Daily
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Daily
                    Instance.ScheduleTaskSettings.DaysInterval = Val(nudDay.Value)

                Case ResourceStrings.Weekly
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Weekly
                    Instance.ScheduleTaskSettings.WeeksInterval = CInt(nudWeek.Value)

                    ' Builds the day list in order from Sunday to Saturday. A delimiter is added
                    ' only when a day already precedes it. For example, with Sunday and Wednesday
                    ' checked, the result is Sunday, Delimiter, Wednesday, and then the whole
                    ' string is uppercased. With no day checked the result is an empty string;
                    ' GetWeeklyDaysState is the check for that case.
                    Dim selectedDays As String = String.Empty

                    selectedDays = IIf(chkSun.Checked, ResourceStrings.Sunday, "")
                    selectedDays &= IIf(chkMon.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Monday, "")
                    selectedDays &= IIf(chkTue.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Tuesday, "")
                    selectedDays &= IIf(chkWed.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Wednesday, "")
                    selectedDays &= IIf(chkThu.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Thursday, "")
                    selectedDays &= IIf(chkFri.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Friday, "")
                    selectedDays &= IIf(chkSat.Checked, IIf(selectedDays <> String.Empty, ResourceStrings.Delimiter, "") & ResourceStrings.Saturday, "")

                    Instance.ScheduleTaskSettings.SelectedWeekDays = selectedDays.ToUpper()

                Case ResourceStrings.Monthly
                    ' Monthly runs either on a numbered day of the month, or on a week part and
                    ' weekday. The week part and weekday are stored as the zero-based indexes of
                    ' their combos, not as text.
                    If optDay.Checked Then

                        Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.MonthDay
                        Instance.ScheduleTaskSettings.DayOfMonth = Val(nudMonthDay.Value)

                    Else

                        Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.MonthWeekDay
                        Instance.ScheduleTaskSettings.WeekPart = cmbWeekPart.SelectedIndex
                        Instance.ScheduleTaskSettings.WeekDays = cmbDayOfWeek.SelectedIndex

                    End If

                Case ResourceStrings.Once
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.Once
                    Instance.ScheduleTaskSettings.StartDate = dtpOnce.Value

                Case ResourceStrings.AtSystemStartup
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnStartUp

                Case ResourceStrings.AtLogOn
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.OnLogOn

                Case ResourceStrings.WhenIdle
                    Instance.ScheduleTaskSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.WhenIdle
                    Instance.ScheduleTaskSettings.IdleInterval = CInt(nudIdle.Value)

            End Select

            ' Indexes 0 to 2 (daily, weekly, monthly) always start today, at the picker's time.
            ' Index 3 (once) keeps the date from dtpOnce, set above, and takes only the time from
            ' here. Other indexes do not touch the start date or time.
            Select Case cmbScheduledTask.SelectedIndex
                Case 0, 1, 2
                    Instance.ScheduleTaskSettings.StartDate = System.DateTime.Today
                    Instance.ScheduleTaskSettings.StartTime = dtpStartTime.Value.ToString(ResourceStrings.TimeFormat)
                Case 3
                    Instance.ScheduleTaskSettings.StartTime = dtpStartTime.Value.ToString(ResourceStrings.TimeFormat)
            End Select

            UpdateScheduleFile()

        End Sub


        ''' <summary>
        ''' Moves the current task's entry under the current profile in the history file. The first
        ''' pass removes the first child, in any task-list element, whose text equals the task name.
        ''' The second pass appends a new details element under the list whose name attribute equals
        ''' the profile name. Nothing runs when cbColor has no items. Any exception is logged, and
        ''' the file is then not saved.
        ''' </summary>
        Private Sub UpdateScheduleFile()
            Dim node As XmlNode
            If cbColor.Items.Count > 0 Then
                Try

                    ' The selected colour item's name becomes the instance's user name before the
                    ' file is touched.
                    Dim item As ColorItem = cbColor.SelectedItem
                    Instance.UserName = item.Name

                    Dim profileHistoryPath As String = AppPaths.ProfileHistoryPath

                    ' Create Profile History File
                    If (File.Exists(profileHistoryPath) = False) Then
                        ' A new file holds only an empty root element. Both passes then find no
                        ' task-list elements, so it is saved with no entry for the task.
                        CreateEmptyXmlFile(profileHistoryPath)
                    End If

                    Dim doc As XmlDocument = New XmlDocument()
                    ' With no resolver, Load does not fetch external resources that the document
                    ' refers to.
                    doc.XmlResolver = Nothing
                    doc.Load(profileHistoryPath)

                    ' Remove the Current task from the list
                    Dim nodeList As XmlNodeList = doc.GetElementsByTagName(ResourceStrings.TaskName)
                    If (nodeList Is Nothing = False) Then
                        Dim IsFound As Boolean = False

                        Dim nodeIndex As Integer = 0
                        ' nodeIndex counts the list elements visited. The element is then looked
                        ' up again by that position under DocumentElement so the child can be
                        ' removed. Only the first match in the file is removed, because both loops
                        ' exit once IsFound is set.
                        For Each nodeRef As XmlElement In nodeList

                            If (nodeRef.HasChildNodes) Then
                                For Each subNode As XmlElement In nodeRef.ChildNodes
                                    If (subNode.InnerText = Instance.TaskName) Then
                                        node = subNode
                                        IsFound = True
                                        Exit For
                                    End If
                                Next
                            End If

                            If (IsFound = True) Then
                                doc.DocumentElement.GetElementsByTagName(ResourceStrings.TaskName)(nodeIndex).RemoveChild(node)
                                Exit For
                            End If

                            nodeIndex += 1
                        Next
                    End If

                    ' Add the Current the List
                    If (nodeList Is Nothing = False) Then
                        Dim nodeIndex As Integer = 0
                        For Each nodeRef As XmlElement In nodeList
                            If nodeRef.Attributes(ResourceStrings.NameAttribute).Value = Instance.ProfileName Then
                                Dim navtor As XmlWriter = doc.DocumentElement.GetElementsByTagName(ResourceStrings.TaskName)(nodeIndex).CreateNavigator.AppendChild()

                                navtor.WriteElementString(ResourceStrings.TaskDetails, Instance.TaskName)
                                navtor.Flush()
                                navtor.Close()

                                Exit For
                            End If

                            nodeIndex += 1
                        Next
                    End If

                    doc.Save(profileHistoryPath)

                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationTitleError, ResourceStrings.DocumentEntryDetailsSaveError, ex.Message)
                End Try
            End If
        End Sub


        ''' <summary>
        ''' Creates or overwrites the file with an XML declaration and a single empty root element
        ''' named by ContainerName. No explicit encoding is passed to the writer. Closing the writer
        ''' also closes the underlying FileStream, so the file is released before UpdateScheduleFile
        ''' loads it.
        ''' </summary>
        Private Sub CreateEmptyXmlFile(ByVal ProfilePath As String)
            'create the data file
            Dim fs As FileStream = File.Create(ProfilePath)
            Dim xmlWriter As New XmlTextWriter(fs, Nothing)

            xmlWriter.WriteStartDocument()
            xmlWriter.WriteStartElement(ResourceStrings.ContainerName)
            xmlWriter.WriteEndElement()

            xmlWriter.WriteEndDocument()
            xmlWriter.Flush()
            xmlWriter.Close()
        End Sub


        ''' <summary>
        ''' Returns one of three values: -1 when the schedule is not weekly, 1 when at least one
        ''' weekday is checked, and 0 when none is checked. The initial True is always overwritten
        ''' by the OR chain.
        ''' </summary>
        Private Function GetWeeklyDaysState() As Integer
            If cmbScheduledTask.Text = ResourceStrings.Weekly Then
                Dim checkAtleastOneDay As Boolean = True
                checkAtleastOneDay = (chkMon.Checked = True) OrElse (chkTue.Checked = True) OrElse (chkWed.Checked = True) OrElse (chkThu.Checked = True) OrElse (chkFri.Checked = True) OrElse (chkSat.Checked = True) OrElse (chkSun.Checked = True)
                Return CInt(IIf(checkAtleastOneDay, 1, 0))
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Returns -1 unless the schedule is monthly on a numbered day. Otherwise it returns 1 if
        ''' the day forms a valid date in at least one selected month of the current year, and 0 if
        ''' not. IsDate parses with the current culture, so the separator and month text must suit
        ''' it.
        ''' </summary>
        Private Function GetMonthDayValidity() As Integer
            If cmbScheduledTask.Text = ResourceStrings.Monthly And optDay.Checked Then

                Dim DayOpen As Boolean = True
                Dim ArrMonths As String() = Instance.ScheduleTaskSettings.SelectedMonths.Split("|"c)
                Dim MonthIndex As Integer
                ' The loop exits at the first month that gives a valid date. If none does, the
                ' loop runs to the end and MonthIndex equals the array length, which the check
                ' below turns into 0. Because the year is taken from Now, day 29 in a
                ' February-only selection is valid in a leap year and gives 0 in other years.
                For MonthIndex = 0 To ArrMonths.Length - 1

                    If IsDate(nudMonthDay.Text & ResourceStrings.DateSeparator & Trim(ArrMonths(MonthIndex)) & ResourceStrings.DateSeparator & Year(Now)) Then
                        Exit For
                    End If

                Next

                If MonthIndex > ArrMonths.Length - 1 Then
                    DayOpen = False
                End If
                Return CInt(IIf(DayOpen = True, 1, 0))

            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Parses exactly with the invariant culture and the date-time format resource. On any
        ''' failure it returns the current moment, so callers cannot tell bad input apart from
        ''' "now".
        ''' </summary>
        Private Function ParseScheduleDate(ByVal strDate As String) As DateTime
            Dim dtCompareDate As DateTime = Date.Now
            Try
                dtCompareDate = DateTime.ParseExact(strDate, ResourceStrings.DateTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception
                dtCompareDate = Date.Now
            End Try
            Return dtCompareDate
        End Function

        ''' <summary>
        ''' Uses the same time format that ApplyScheduleSettings writes into StartTime, so stored
        ''' values parse back the same way. The result is marked as local time. Unparseable text
        ''' yields DateTime.Now.
        ''' </summary>
        Private Function ParseScheduleTime(ByVal strDate As String) As DateTime
            Dim dtCompareDate As DateTime = DateTime.Now
            Try
                dtCompareDate = DateTime.ParseExact(strDate, ResourceStrings.TimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
            Catch ex As Exception
                dtCompareDate = DateTime.Now
            End Try
            Return dtCompareDate
        End Function

        ''' <summary>
        ''' Makes the start-time picker follow the current culture's short time pattern instead of
        ''' the default format. Any failure is logged and the picker keeps its previous format.
        ''' </summary>
        Private Function InitializeStartTimePicker()
            Try
                dtpStartTime.Format = DateTimePickerFormat.Custom
                dtpStartTime.CustomFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortTimePattern
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationTitleError, ResourceStrings.LoadAddFormsError, ex.Message)
            End Try

        End Function

        ''' <summary>
        ''' Reloads either the export profile combo or the interactive profile combo from the same
        ''' profile source, and selects the first entry when the list is not empty. Setting
        ''' SelectedIndex on ProfileList raises OnProfileSelectionChanged, which marks the page
        ''' dirty.
        ''' </summary>
        Private Sub RefreshProfileLists(ByVal IsExport As Boolean)
            If (IsExport = True) Then
                Me.ProfileList.Items.Clear()
                Me.ProfileList.Items.AddRange(AccountValidator.GetProfileList(True))
                If Me.ProfileList.Items.Count > 0 Then
                    Me.ProfileList.SelectedIndex = 0
                End If
            Else
                Me.InteractiveProfileList.Items.Clear()
                Me.InteractiveProfileList.Items.AddRange(AccountValidator.GetProfileList(True))
                If Me.InteractiveProfileList.Items.Count > 0 Then
                    Me.InteractiveProfileList.SelectedIndex = 0
                End If
            End If
        End Sub


        ''' <summary>
        ''' FindStringExact returns -1 when nothing matches, and assigning that clears the selection
        ''' rather than keeping the old one. The assignment is skipped only when the combo is empty.
        ''' Exceptions are logged.
        ''' </summary>
        Private Sub SelectComboItem(ByVal combo As System.Windows.Forms.ComboBox, ByVal valueToBeSelected As String)
            Try
                Dim index As Integer = combo.FindStringExact(valueToBeSelected)
                If combo.Items.Count > 0 Then
                    combo.SelectedIndex = index
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationTitleError, ResourceStrings.SetComboBoxIndexLoadError, ex.Message)
            End Try
        End Sub

        Private Sub NoOpHandler()
        End Sub

        ''' <summary>
        ''' Picks the licence welcome file when the active tab starts with the licence tab resource
        ''' and that path is not blank. Otherwise it uses the general welcome file, if set. If
        ''' neither applies, the help dialog receives an empty string. The Using block disposes the
        ''' dialog after it closes.
        ''' </summary>
        Private Sub OnDetailsLinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebSsoLinkLabel.LinkClicked
            Dim backstageWelcomeFilePath As String = String.Empty
            If Instance.ActiveTab.StartsWith(ResourceStrings.BackstageLicenseTab) AndAlso Not String.IsNullOrWhiteSpace(Instance.Details.LicenseWelcomeFilePath) Then
                backstageWelcomeFilePath = Instance.Details.LicenseWelcomeFilePath
            ElseIf Not String.IsNullOrWhiteSpace(Instance.Details.WelcomeFilePath) Then
                backstageWelcomeFilePath = Instance.Details.WelcomeFilePath
            End If
            Using previewScreen As New HelpDialog(backstageWelcomeFilePath)
                previewScreen.ShowDialog(Me)
            End Using
        End Sub

        Private Sub OnSettingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtExportTaskName.TextChanged
            IsDirty = True
        End Sub

        Private Sub OnScheduleToggled(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbScheduledTask.SelectedIndexChanged
            UpdateScheduleVisibility()
        End Sub


        ''' <summary>
        ''' Hides the previously shown option group, then selects the group for the combo index: 0
        ''' daily, 1 weekly, 2 monthly, 3 once, 4 and 5 none, 6 idle. An index outside 0 to 6, such
        ''' as -1, matches no case, so the group hidden above is shown again. Start time and the
        ''' Advanced button are enabled only for indexes 0 to 3, and only while creating a schedule.
        ''' </summary>
        Private Sub UpdateScheduleVisibility()
            Dim enableStartTime As Boolean = True

            IsDirty = True
            If (_authGroup Is Nothing = False) Then
                _authGroup.Visible = False
            End If

            Select Case cmbScheduledTask.SelectedIndex
                Case 0
                    _authGroup = grpScheduleDaily

                Case 1
                    _authGroup = grpScheduleWeekly

                Case 2
                    _authGroup = grpScheduleMonthly

                Case 3
                    _authGroup = grpScheduleOnce

                Case 4, 5
                    _authGroup = Nothing

                Case 6
                    _authGroup = grpScheduleIdle

            End Select

            Select Case cmbScheduledTask.SelectedIndex
                Case 0, 1, 2, 3
                    enableStartTime = True

                Case 4, 5, 6
                    enableStartTime = False

            End Select

            lblStartTime.Enabled = (optCreateSchedule.Checked And enableStartTime)
            dtpStartTime.Enabled = (optCreateSchedule.Checked And enableStartTime)
            cmdAdvanced.Enabled = (optCreateSchedule.Checked And enableStartTime)

            ' BringToFront keeps the chosen group above the others it shares space with. The group
            ' is enabled only when the create-schedule option is checked.
            If (_authGroup Is Nothing = False) Then
                _authGroup.Visible = True
                _authGroup.BringToFront()
                _authGroup.Enabled = optCreateSchedule.Checked
            End If
            BuildScheduleDescription()

        End Sub

        ''' <summary>
        ''' When creating a schedule, sets Run As to the environment's domain and user name joined
        ''' by the separator resource. The comparison ignores case, so a value that differs only in
        ''' case is left alone. The balloon tip appears for 5000 ms only when the text was actually
        ''' replaced. Errors are logged.
        ''' </summary>
        Private Sub UpdateRunAsDefault()
            Try
                If optCreateSchedule.Checked Then
                    txtRunAs.ReadOnly = False
                    If Not String.Equals(txtRunAs.Text, Environ(ResourceStrings.UserDomainVariable) & ResourceStrings.DomainSeparator & Environ(ResourceStrings.UserNameVariable), StringComparison.InvariantCultureIgnoreCase) Then
                        txtRunAs.Text = Environ(ResourceStrings.UserDomainVariable) & ResourceStrings.DomainSeparator & Environ(ResourceStrings.UserNameVariable)
                        BaloonTip.SetToolTip(txtRunAs, ResourceStrings.RunAsChangedMessage)
                        BaloonTip.Show(ResourceStrings.RunAsChangedMessage, txtRunAs, 5000)
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ApplicationTitleError, ResourceStrings.UpdateRunAsError, ex.Message)
            End Try
        End Sub


        ''' <summary>
        ''' Runs when any of the three run-mode options changes. Radio buttons raise CheckedChanged
        ''' on both the option being cleared and the one being set, so this runs twice per switch.
        ''' </summary>
        Private Sub OnTabShown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCreateSchedule.CheckedChanged, optRunNow.CheckedChanged, optRunLater.CheckedChanged
            If AuthenticationComboBox.Items.Count >= 1 Then
                ' Setting the index to -1 first makes the following assignment raise
                ' SelectedIndexChanged even when the stored authentication type equals the current
                ' index.
                AuthenticationComboBox.SelectedIndex = -1
                AuthenticationComboBox.SelectedIndex = Instance.Details.AuthenticationType
            End If
            Dim CreateSchedule As Boolean = optCreateSchedule.Checked
            IsDirty = True
            If CreateSchedule Then
                TabControl.SelectedIndex = 1
                ' The SharePoint panel is shown for every active tab except the SharePoint and
                ' Clipboard tabs.
                If Not (Instance.ActiveTab = ResourceStrings.SharePointTab) And Not (Instance.ActiveTab = ResourceStrings.ClipboardTab) Then
                    SharePointPanel.Visible = True
                Else
                    SharePointPanel.Visible = False
                End If
                UpdateRunAsDefault()
            Else
                TabControl.SelectedIndex = 0
            End If


            ScheduleSettingsBox.Visible = CreateSchedule
            ScheduleSettingsBox.Enabled = CreateSchedule
            ScheduleSettingsPanel.Enabled = CreateSchedule
            If CreateSchedule Then
                UpdateScheduleVisibility()
            End If


            If Instance.IsEditMode And Instance.IsTaskExportRequest Then
                txtExportTaskName.ReadOnly = False
            End If
            If CreateSchedule Then
                ' Authentication index 3 disables the Run As box while creating a schedule. In
                ' every other run mode the box stays enabled.
                txtRunAs.Enabled = If(AuthenticationComboBox.SelectedIndex = 3, False, True)
            Else
                txtRunAs.Enabled = True
            End If

        End Sub

        ''' <summary>
        ''' This dialog is not primed with DoDataExchange(True), unlike the advanced and month
        ''' dialogs. After OK, the password-changed flag is set before the exchange back runs. The
        ''' dialog is disposed whether or not OK was chosen.
        ''' </summary>
        Private Sub OnPasswordClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassword.Click
            Dim PasswordDialogue As Pelvera.Windows.Application.Schedule.SchedulePasswordDialog
            PasswordDialogue = New Pelvera.Windows.Application.Schedule.SchedulePasswordDialog(Instance.ScheduleTaskSettings)
            Dim result As DialogResult
            result = PasswordDialogue.ShowDialog(Me.FindForm)
            If result = System.Windows.Forms.DialogResult.OK Then
                Me.Refresh()
                IsDirty = True
                Instance.ScheduleTaskSettings.HasPasswordChanged = True
                PasswordDialogue.DoDataExchange(False)
            End If
            PasswordDialogue.Dispose()
            PasswordDialogue = Nothing
        End Sub

        ''' <summary>
        ''' Loads the settings into the dialog with DoDataExchange(True). Only after OK does it
        ''' exchange values back and rebuild the description. On cancel the description is left as
        ''' it was, and the dialog is disposed either way.
        ''' </summary>
        Private Sub OnAdvancedClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdvanced.Click
            Dim AdvancedOptionsDialog As Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog
            AdvancedOptionsDialog = New Pelvera.Windows.Application.Schedule.ScheduleAdvancedOptionsDialog(Instance.ScheduleTaskSettings)
            AdvancedOptionsDialog.DoDataExchange(True)
            Dim result As DialogResult
            result = AdvancedOptionsDialog.ShowDialog(Me.FindForm)
            If result = System.Windows.Forms.DialogResult.OK Then
                Me.Refresh()
                IsDirty = True
                AdvancedOptionsDialog.DoDataExchange(False)
                BuildScheduleDescription()
            End If
            AdvancedOptionsDialog.Dispose()
            AdvancedOptionsDialog = Nothing
        End Sub

        ''' <summary>
        ''' Uses the same load, show, and write-back-on-OK sequence for the selected months that
        ''' GetMonthDayValidity later splits on the pipe character.
        ''' </summary>
        Private Sub OnMonthOptionsClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectMonths.Click
            Dim MonthOptionsDialog As Pelvera.Windows.Application.Schedule.ScheduleMonthOptionsDialog
            MonthOptionsDialog = New Pelvera.Windows.Application.Schedule.ScheduleMonthOptionsDialog(Instance.ScheduleTaskSettings)
            MonthOptionsDialog.DoDataExchange(True)
            Dim result As DialogResult
            result = MonthOptionsDialog.ShowDialog(Me.FindForm)
            If result = System.Windows.Forms.DialogResult.OK Then
                IsDirty = True
                MonthOptionsDialog.DoDataExchange(False)
                BuildScheduleDescription()
            End If
            MonthOptionsDialog.Dispose()
            MonthOptionsDialog = Nothing
        End Sub

        Private Sub OnWeekdayOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSun.CheckedChanged,
                                                                                                  chkSat.CheckedChanged,
                                                                                                  chkFri.CheckedChanged,
                                                                                                  chkThu.CheckedChanged,
                                                                                                  chkWed.CheckedChanged,
                                                                                                  chkTue.CheckedChanged,
                                                                                                  chkMon.CheckedChanged
            IsDirty = True
            BuildScheduleDescription()
        End Sub

        Private Sub OnMonthlyOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMonthDay.ValueChanged, _
                                                                                                               nudDay.ValueChanged, _
                                                                                                               nudIdle.ValueChanged, _
                                                                                                               nudWeek.ValueChanged
            IsDirty = True
            BuildScheduleDescription()
        End Sub

        ''' <summary>
        ''' Every key press marks the page dirty. It reads properties late-bound through CallByName,
        ''' using names held in resources. When a nested property of the sender equals another of
        ''' its properties and the key is a digit, the key is suppressed. The And does not
        ''' short-circuit, so both late-bound reads run for every key.
        ''' </summary>
        Private Sub OnNumericKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles nudMonthDay.KeyPress,
                                                                                                           nudDay.KeyPress,
                                                                                                           nudIdle.KeyPress,
                                                                                                           nudWeek.KeyPress
            IsDirty = True
            If CallByName(CallByName(sender, ResourceStrings.KeyPressSourceProperty, CallType.Get), ResourceStrings.KeyPressSourceValueProperty, CallType.Get) = CallByName(sender, ResourceStrings.KeyPressTargetProperty, CallType.Get) And Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        Private Sub OnTimeOptionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStartTime.ValueChanged
            IsDirty = True
            BuildScheduleDescription()
        End Sub

        ''' <summary>
        ''' The key-up handler catches edits typed into the time picker. The description is rebuilt
        ''' as the user types.
        ''' </summary>
        Private Sub OnKeyUpChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpStartTime.KeyUp
            IsDirty = True
            BuildScheduleDescription()
        End Sub

        Private Sub OnRunAsChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
            IsDirty = True
            BuildScheduleDescription()
        End Sub

        ''' <summary>
        ''' Switching between day-of-month and week-part modes changes which monthly controls are
        ''' usable, through UpdateDayWeekControls.
        ''' </summary>
        Private Sub OnProfileChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optWeekPart.CheckedChanged,
                                                                                                                    optDay.CheckedChanged
            IsDirty = True
            UpdateDayWeekControls()
        End Sub

        ''' <summary>
        ''' After the profile dialog closes, it reselects the name the dialog returned on OK, or the
        ''' previously shown name otherwise. The list is reloaded first, so if that name is no
        ''' longer listed, SelectComboItem leaves no selection.
        ''' </summary>
        Private Sub OnProfileBrowseClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManageProfileButton.Click
            Dim SelectedUserName As String
            Dim PM As New ProfileDialog
            If PM.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                SelectedUserName = PM.UserName
            Else
                SelectedUserName = ProfileList.Text
            End If
            PM.Dispose()

            RefreshProfileLists(True)
            SelectComboItem(ProfileList, SelectedUserName)
            ClearAllErrors()
            IsDirty = True
        End Sub

        Private Sub OnProfileSelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProfileList.SelectedIndexChanged
            IsDirty = True
            ' The tick picture is shown only when a profile is selected, its text equals the
            ' stored user name (ignoring case), and that user is not the default profile. The Tag
            ' records the tick marker, or an empty string when the picture is hidden.
            If ProfileList.SelectedIndex > -1 AndAlso String.Equals(ProfileList.SelectedItem.ToString(), Instance.Details.UserName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not AccountValidator.IsDefaultProfile(Instance.Details.UserName) Then
                ProfilePictureBox.Visible = True
                ProfilePictureBox.Tag = ResourceStrings.SmallTickMark
            Else
                ProfilePictureBox.Visible = False
                ProfilePictureBox.Tag = String.Empty
            End If
            ClearAllErrors()
        End Sub

    End Class

End Namespace
