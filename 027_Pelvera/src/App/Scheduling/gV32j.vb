' Drives a wizard page for scheduling a task, where the user picks a run-as profile, an
' authentication mode and a colour category. The task settings given to the constructor are read
' by the profile and authentication handlers to check whether the stored profile's user name is a
' valid account, and so whether a warning icon is shown. The profile handlers set IsDirty and
' clear every pending field error. The colour combo is owner-drawn from ColorItem entries. Field
' errors go to the form's error provider plus a message box, and are cleared per control or all at
' once.
Imports System.Security
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing

Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT
Imports Pelvera.DocKIT.Importing
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating

Namespace App.Scheduling
Partial Class ScheduleTaskPage
    Inherits Pelvera.Windows.Application.UI.FormView
    Implements IWizardViewTransition

    Private _isDirty As Boolean = False
    Private _selectedValue As String = ""
    Private _isInteractiveSelected As Boolean = False
    Private _authGroup As GroupBox

    ''' <summary>
    ''' The settings are stored before InitializeComponent, so any handler below that fires while
    ''' the controls are set up can already read the profile.
    ''' </summary>
    Friend Sub New(ByVal settings As App2.TaskSettings2)
        _taskSettings = settings
        InitializeComponent()
        _authGroup = grpScheduleDaily
        InitializeStartTimePicker()
        ' The Icon is disposed at End Using, but ToBitmap creates a separate Bitmap, so the
        ' picture box image stays usable.
        Using warningIcon As New Icon(SystemIcons.Warning, 16, 16)
            ProfilePictureBox.Image = warningIcon.ToBitmap()
        End Using
    End Sub

    ''' <summary>
    ''' The profile lists are reloaded whether or not the dialog is confirmed. Afterwards the combo
    ''' reselects the dialog's user name on OK, or otherwise the text it held before, so a cancel
    ''' keeps the prior choice after the refresh.
    ''' </summary>
    Private Sub OnBrowseUserClick(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveManageProfile.Click
        Dim userName As String
        Dim dialog As New ActivityDialogs.ProfileDialog()
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            userName = dialog.UserName
        Else
            userName = InteractiveProfileList.Text
        End If
        RefreshProfileLists(False)
        SelectComboItem(InteractiveProfileList, userName)
        ClearAllErrors()
        IsDirty = True
    End Sub

    ''' <summary>
    ''' The warning icon shows only when an item is selected, it matches the stored profile's user
    ''' name ignoring case, and the validator rejects that name. For example, stored "ops", selected
    ''' "OPS" and an invalid account show the icon, while selecting any other name hides it.
    ''' </summary>
    Private Sub OnProfileSelectionChanged2(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveProfileList.SelectedIndexChanged
        IsDirty = True
        If InteractiveProfileList.SelectedIndex > -1 AndAlso String.Equals(InteractiveProfileList.SelectedItem.ToString(), _taskSettings.GetProfile().GetUserName(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not Contracts.AccountValidator.IsValidAccount(_taskSettings.GetProfile().GetUserName()) Then
            InteractivePictureBox.Visible = True
            InteractivePictureBox.Tag = TaskWizard.ResourceStrings.InvalidProfileWarning()
        Else
            InteractivePictureBox.Visible = False
            InteractivePictureBox.Tag = String.Empty
        End If
        ClearAllErrors()
    End Sub

    ''' <summary>
    ''' Builds the balloon text by placing the stored profile's user name between the prefix and
    ''' suffix resource strings.
    ''' </summary>
    Private Sub UpdateProfileTooltip(ByVal sender As Object, ByVal e As EventArgs)
        BaloonTip.ToolTipIcon = ToolTipIcon.Warning
        BaloonTip.ToolTipTitle = TaskWizard.ResourceStrings.WarningTitle()
        BaloonTip.SetToolTip(ProfilePictureBox, TaskWizard.ResourceStrings.ProfileWarningPrefix() & _taskSettings.GetProfile().GetUserName() & TaskWizard.ResourceStrings.ProfileWarningSuffix())
    End Sub

    ''' <summary>
    ''' Index 3 hides the password and profile controls and shows the link label instead, and any
    ''' other index reverses that.
    ''' </summary>
    Private Sub OnAuthenticationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AuthenticationComboBox.SelectedIndexChanged
        SchedulePasswordTextBox.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
        SchedulePasswordLabel.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
        ProfileLabel.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
        ProfileList.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
        ManageProfileButton.Visible = Not (AuthenticationComboBox.SelectedIndex = 3)
        WebSsoLinkLabel.Visible = AuthenticationComboBox.SelectedIndex = 3
        ' With no stored user name the warning icon stays hidden. Otherwise it shows only when the
        ' index is not 3 and the validator rejects the name.
        If Not String.IsNullOrEmpty(_taskSettings.GetProfile().GetUserName()) Then
            ProfilePictureBox.Visible = If(AuthenticationComboBox.SelectedIndex = 3 OrElse Contracts.AccountValidator.IsValidAccount(_taskSettings.GetProfile().GetUserName()), False, True)
        Else
            ProfilePictureBox.Visible = False
        End If
        ' txtRunAs is disabled only when creating a schedule with index 3, and stays enabled in
        ' every other case.
        If optCreateSchedule.Checked Then
            txtRunAs.Enabled = Not (AuthenticationComboBox.SelectedIndex = 3)
        Else
            txtRunAs.Enabled = True
        End If
    End Sub

    Private Sub OnInteractiveAuthenticationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InteractiveAuthenticationCombobox.SelectedIndexChanged
        ' Disabling the panel also disables all of its child controls.
        If InteractiveAuthenticationCombobox.SelectedIndex = 3 Then
            UserContextPanel.Enabled = False
        Else
            UserContextPanel.Enabled = True
        End If
    End Sub

    Private Sub OnSelectCategory(ByVal sender As Object, ByVal e As EventArgs) Handles btnCatogory.Click
        Dim categoryForm As New ActivityDialogs.CategoryColorForm(False)
        ' The list is reloaded before reselecting, so the lookup by name runs against the
        ' refreshed colours.
        If categoryForm.ShowDialog(Me) = DialogResult.OK Then
            LoadColors()
            SelectColorByName(categoryForm.SelectedCategory.Name)
        End If
    End Sub

    ''' <summary>
    ''' Each entry is a 15-pixel swatch inset 2 px from the item's corner and outlined in the
    ''' window-text colour, with the name 5 px to its right and centred vertically. For example,
    ''' bounds at y=40 with height 20 and a 13-pixel font give a swatch from y 42 to 57, with the
    ''' text at y 40+(20-13)/2 = 43.5.
    ''' </summary>
    Private Sub OnColorListDrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles cbColor.DrawItem
        Dim textBrush As Brush
        Dim item As ColorItem
        Dim swatch As Rectangle
        Try
            ' Index is -1 when the combo draws with no item, and then nothing is drawn.
            If e.Index >= 0 Then
                item = CType(cbColor.Items(e.Index), ColorItem)
                e.DrawBackground()
                swatch = New Rectangle()
                swatch.X = e.Bounds.X + 2
                swatch.Y = e.Bounds.Y + 2
                swatch.Width = 15
                swatch.Height = e.Bounds.Height - 5
                ' Only this per-item brush is disposed, because SystemPens and SystemBrushes
                ' return shared objects.
                Using swatchBrush As New SolidBrush(item.Color)
                    e.Graphics.FillRectangle(swatchBrush, swatch)
                End Using
                e.Graphics.DrawRectangle(SystemPens.WindowText, swatch)
                textBrush = SystemBrushes.WindowText
                e.Graphics.DrawString(item.Name, Me.Font, textBrush, CSng(swatch.X + swatch.Width + 5), CSng(e.Bounds.Y + (e.Bounds.Height - Me.Font.Height) / 2))
                If (e.State And DrawItemState.NoFocusRect) = 0 Then
                    e.DrawFocusRectangle()
                End If
            End If
        Catch ex As Exception
            ' A drawing failure, including a failed cast to ColorItem, is logged with its message
            ' and swallowed, so painting of other items continues.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(TaskWizard.ResourceStrings.ScheduleTaskPageSource(), TaskWizard.ResourceStrings.ColorListDrawItemMethod(), ex.Message)
        End Try
    End Sub

    Private Sub OnIgnoredEventOne(ByVal sender As Object, ByVal e As EventArgs) Handles cbColor.SelectedIndexChanged
    End Sub

    Private Sub OnIgnoredEventTwo(ByVal sender As Object, ByVal e As EventArgs) Handles lblCategories.Click
    End Sub

    Private Sub OnProfileListKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles InteractiveProfileList.KeyDown
        ' Any key press closes an open drop-down.
        InteractiveProfileList.DroppedDown = False
    End Sub

    Protected Sub ShowFieldError(ByVal control As Control, ByVal message As String)
        ' The icon is placed to the right of the control, and the message is also shown in a modal
        ' box captioned with the owning form's title.
        FormViewError.SetIconAlignment(control, ErrorIconAlignment.MiddleRight)
        FormViewError.SetError(control, message)
        MessageBox.Show(message, control.FindForm().Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Protected Sub ClearFieldError(ByVal control As Control)
        ' An empty string removes the error for this control alone, whereas ClearAllErrors removes
        ' every error on the provider.
        FormViewError.SetError(control, "")
    End Sub

    Protected Function GetFieldError(ByVal control As Control) As String
        ' Returns an empty string when no error is set on the control.
        Return FormViewError.GetError(control)
    End Function

    Protected Sub ClearAllErrors()
        FormViewError.Clear()
    End Sub

End Class

#Region "Check Mark Dropdown"

''' <summary>
''' Pairs a colour with a display name. The owner-drawn colour combo casts each item to this type,
''' using Color for the swatch and Name for the label.
''' </summary>
Public Class ColorItem
    Public Sub New(ByVal color__1 As Color, ByVal text As String)
        Me._color = color__1
        Me._Name = text
    End Sub
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            _color = value
        End Set
    End Property
    Private _color As Color
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String
End Class
#End Region

End Namespace
