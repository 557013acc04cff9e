' Backs a wizard page where the user sets up a task's schedule, the profiles it runs under, its
' authentication mode and its category colour. Most handlers set IsDirty, and the schedule
' handlers also redraw the schedule description or the monthly options. Both profile lists share
' one flow: open ProfileManagerDialog, reload the list, reselect a user name and clear errors. A
' warning icon appears when the selected profile matches the site's DomainUserName but
' ProfileManagerBase reports no such profile. ColorInfo holds the colour and name pairs that
' cbColor paints itself.
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI
Imports Pelvera.DMS

Namespace Pelvera.Dockit.UIManagement.Wizard.Pages

    Partial Friend Class TaskSettingsPage
        Inherits Pelvera.Windows.Application.UI.FormView
        Implements IWizardViewTransition

        ''' <summary>
        ''' _taskSettings is assigned before InitializeComponent, so handlers that run after that
        ''' point can read _taskSettings.Site. The daily schedule group starts out as currentGroup.
        ''' The warning icon is resized to 16x16. ToBitmap copies it into a new bitmap, so the icon
        ''' can be disposed at the end of the Using block.
        ''' </summary>
        Friend Sub New(ByVal settings As TaskSettings)
            _taskSettings = settings
            InitializeComponent()
            currentGroup = grpScheduleDaily
            InitializeStartTimePicker()
            Using warningIcon As New Icon(SystemIcons.Warning, 16, 16)
                ProfilePictureBox.Image = warningIcon.ToBitmap()
            End Using
        End Sub

        ''' <summary>
        ''' Shared by all four numeric up-downs. It compares two members that it reads by name from
        ''' the sender, using names returned by bo. When they are equal and the key is a digit, the
        ''' keystroke is swallowed. Every other key passes through and only marks the page dirty.
        ''' </summary>
        Private Sub nudDay_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles nudMonthDay.KeyPress, nudDay.KeyPress, nudIdle.KeyPress, nudWeek.KeyPress
            IsDirty = True
            If CallByName(CallByName(sender, bo.vu(), CallType.Get), bo.byg(), CallType.Get) = CallByName(sender, bo.byh(), CallType.Get) And Char.IsNumber(e.KeyChar) Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Mouse changes reach this handler. Typed edits also arrive through dtpStartTime_KeyUp, so
        ''' both paths refresh the description.
        ''' </summary>
        Private Sub dtpStartTime_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStartTime.ValueChanged
            IsDirty = True
            DisplayScheduleDescription()
        End Sub

        Private Sub dtpStartTime_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles dtpStartTime.KeyUp
            IsDirty = True
            DisplayScheduleDescription()
        End Sub

        Private Sub cmbWeekPartDay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbDayOfWeek.SelectedIndexChanged, cmbWeekPart.SelectedIndexChanged
            IsDirty = True
            DisplayScheduleDescription()
        End Sub

        ''' <summary>
        ''' Switching between the day option and the week-part option refreshes the monthly controls
        ''' rather than the description.
        ''' </summary>
        Private Sub optWeekPartDay_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optWeekPart.CheckedChanged, optDay.CheckedChanged
            IsDirty = True
            InvalidateScheduleTaskMonthly()
        End Sub

        ''' <summary>
        ''' On OK the user name chosen in the dialog is reselected. On cancel the current text is
        ''' kept, so reloading the list does not lose the user's choice.
        ''' </summary>
        Private Sub ManageProfileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ManageProfileButton.Click
            Dim dialog As New ProfileManagerDialog()
            Dim userName As String
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                userName = dialog.UserName
            Else
                userName = ProfileList.Text
            End If
            dialog.Dispose()
            ' The main list reloads with True and the interactive list with False. The user name
            ' is then matched in the refreshed items, and stale errors are cleared.
            LoadProfiles(True)
            FindAndSelectProfile(ProfileList, userName)
            ClearAllErrors()
            IsDirty = True
        End Sub

        Private Sub ProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ProfileList.SelectedIndexChanged
            IsDirty = True
            ' The warning shows only when an item is selected, it equals the site's DomainUserName
            ' (ignoring case), and that profile does not exist. For any other choice the Tag is
            ' reset to an empty string.
            If ProfileList.SelectedIndex > -1 AndAlso String.Equals(ProfileList.SelectedItem.ToString(), _taskSettings.Site.DomainUserName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.Site.DomainUserName) Then
                ProfilePictureBox.Visible = True
                ProfilePictureBox.Tag = bo.byf()
            Else
                ProfilePictureBox.Visible = False
                ProfilePictureBox.Tag = String.Empty
            End If
            ClearAllErrors()
        End Sub

        Private Sub InteractiveManageProfileButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveManageProfile.Click
            Dim dialog As New ProfileManagerDialog()
            Dim userName As String
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                userName = dialog.UserName
            Else
                userName = InteractiveProfileList.Text
            End If
            dialog.Dispose()
            LoadProfiles(False)
            FindAndSelectProfile(InteractiveProfileList, userName)
            ClearAllErrors()
            IsDirty = True
        End Sub

        ''' <summary>
        ''' Mirrors ProfileList_SelectedIndexChanged, but uses the interactive list and
        ''' InteractivePictureBox.
        ''' </summary>
        Private Sub InteractiveProfileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveProfileList.SelectedIndexChanged
            IsDirty = True
            If InteractiveProfileList.SelectedIndex > -1 AndAlso String.Equals(InteractiveProfileList.SelectedItem.ToString(), _taskSettings.Site.DomainUserName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.Site.DomainUserName) Then
                InteractivePictureBox.Visible = True
                InteractivePictureBox.Tag = bo.byf()
            Else
                InteractivePictureBox.Visible = False
                InteractivePictureBox.Tag = String.Empty
            End If
            ClearAllErrors()
        End Sub

        ''' <summary>
        ''' Builds the balloon text from the site's DomainUserName between two strings from bo, and
        ''' attaches it to the warning picture box.
        ''' </summary>
        Private Sub ProfilePictureBox_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
            BaloonTip.ToolTipIcon = ToolTipIcon.Warning
            BaloonTip.ToolTipTitle = bo.ang()
            BaloonTip.SetToolTip(ProfilePictureBox, bo.byd() & _taskSettings.Site.DomainUserName & bo.bye())
        End Sub

        ''' <summary>
        ''' Index 3 is the single case that hides the password and profile controls and shows
        ''' WebSsoLinkLabel. Every other index reverses that.
        ''' </summary>
        Private Sub AuthenticationComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
            SchedulePasswordTextBox.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
            SchedulePasswordLabel.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
            ProfileLabel.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
            ProfileList.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
            ManageProfileButton.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
            WebSsoLinkLabel.Visible = AuthenticationComboBox.SelectedIndex = 3
            ' With an empty DomainUserName there is no profile to check, so the warning stays
            ' hidden. Otherwise it shows only when the index is not 3 and the profile is missing.
            If Not String.IsNullOrEmpty(_taskSettings.Site.DomainUserName) Then
                ProfilePictureBox.Visible = AuthenticationComboBox.SelectedIndex <> 3 AndAlso Not ProfileManagerBase.IsProfileExists(_taskSettings.Site.DomainUserName)
            Else
                ProfilePictureBox.Visible = False
            End If
            ' txtRunAs is disabled only when a schedule is being created and index 3 is selected.
            ' In every other case it stays enabled.
            If optCreateSchedule.Checked Then
                txtRunAs.Enabled = Not (AuthenticationComboBox.SelectedIndex = 3)
            Else
                txtRunAs.Enabled = True
            End If
        End Sub

        Private Sub InteractiveAuthenticationCombobox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveAuthenticationCombobox.SelectedIndexChanged
            ' As on the main combo, index 3 is the value that switches behaviour; here it disables
            ' the whole user context panel.
            If InteractiveAuthenticationCombobox.SelectedIndex = 3 Then
                UserContextPanel.Enabled = False
            Else
                UserContextPanel.Enabled = True
            End If
        End Sub

        Private Sub btnCatogory_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCatogory.Click
            Dim categories As New CategoriesList(False)
            ' Only on OK are the groups re-read and the chosen category's colour applied, because
            ' a cancelled dialog leaves them unchanged.
            If categories.ShowDialog(Me) = DialogResult.OK Then
                DeserializeActiveGroups()
                SetCategoryColor(categories.SelectedCategory.Name)
            End If
            categories.Dispose()
        End Sub

        ''' <summary>
        ''' Owner-draws each colour entry as a framed swatch followed by its name. Any drawing error
        ''' is logged instead of being raised.
        ''' </summary>
        Private Sub cbColor_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles cbColor.DrawItem
            Try
                ' Index is -1 when the combo paints without an item, so nothing is drawn then.
                If e.Index >= 0 Then
                    Dim info As ColorInfo = CType(cbColor.Items(e.Index), ColorInfo)
                    e.DrawBackground()
                    ' For bounds at Y=40 with height 20, the swatch is 15x15 at (X+2, 42). Text
                    ' starts at X+22, and with a 13-pixel font it sits at Y 40+(20-13)/2=43.5,
                    ' which centres it vertically.
                    Dim swatch As Rectangle
                    swatch.X = e.Bounds.X + 2
                    swatch.Y = e.Bounds.Y + 2
                    swatch.Width = 15
                    swatch.Height = e.Bounds.Height - 5
                    Using swatchBrush As New SolidBrush(info.Color)
                        e.Graphics.FillRectangle(swatchBrush, swatch)
                    End Using
                    e.Graphics.DrawRectangle(SystemPens.WindowText, swatch)
                    Dim textBrush As Brush = SystemBrushes.WindowText
                    e.Graphics.DrawString(info.Name, Me.Font, textBrush, swatch.X + swatch.Width + 5, e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2)
                    ' The focus rectangle is drawn unless the state asks to suppress it.
                    If (e.State And DrawItemState.NoFocusRect) = 0 Then
                        e.DrawFocusRectangle()
                    End If
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(bo.bxq(), bo.byc(), ex.Message)
            End Try
        End Sub

        Private Sub cbColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cbColor.SelectedIndexChanged

        End Sub

        Private Sub lblCategories_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblCategories.Click

        End Sub

        ''' <summary>
        ''' Any key press closes the dropdown of the interactive list.
        ''' </summary>
        Private Sub InteractiveProfileList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles InteractiveProfileList.KeyDown
            InteractiveProfileList.DroppedDown = False
        End Sub

        ''' <summary>
        ''' Puts the error icon to the right of the control and also shows the message in a modal
        ''' box. The box uses the title of the form that contains the control.
        ''' </summary>
        Protected Sub SetError(ByVal control As Control, ByVal Message As String)
            FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
            FormViewError.SetError(control, Message)
            MessageBox.Show(Message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Sub

        Protected Sub ClearError(ByVal control As Control)
            ' An empty message removes the control's error icon.
            FormViewError.SetError(control, "")
        End Sub

        Protected Function GetError(ByVal control As Control) As String
            ' Returns an empty string when the control has no error.
            Return FormViewError.GetError(control)
        End Function

        ''' <summary>
        ''' Removes the error icons from every control on this page's error provider. The profile
        ''' handlers call it after each change.
        ''' </summary>
        Protected Sub ClearAllErrors()
            FormViewError.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' Pairs a colour with its display name. These are the items that cbColor_DrawItem casts and
    ''' paints.
    ''' </summary>
    Public Class ColorInfo
        Private _color As System.Drawing.Color
        Private _name As String

        Public Sub New(ByVal color As System.Drawing.Color, ByVal name As String)
            ' Creates a new ColorInfo
            _color = color
            _name = name
        End Sub

        Public Property Color() As System.Drawing.Color
            Get
                Return _color
            End Get
            Set(ByVal Value As System.Drawing.Color)
                _color = Value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(ByVal Value As String)
                _name = Value
            End Set
        End Property
    End Class
End Namespace
