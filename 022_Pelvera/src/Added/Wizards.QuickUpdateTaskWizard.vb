' The quick-update wizard's host form, which no file of the first commit holds: written from its callers
' (Wizards/TaskWizardManager opens it with WizardBaseObject and ActionType; the QuickUpdateViews pages read
' WizardBaseObject and Credential from their form) and shaped like part 039's LibraryTaskWizard: a page panel driven
' by DefaultTaskNavigator, with Back, Next, Finish and Cancel.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards.Navigators

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards

    Public Class QuickUpdateTaskWizard
        Inherits TaskWizardForm

        Protected Overrides Function CreateNavigator(ByVal settings As TaskSettings) As NavigatorBase
            Return New DefaultTaskNavigator(ContainerPanel, settings)
        End Function
    End Class

    ''' <summary>
    ''' The frame both list updater wizards share (QuickUpdateTaskWizard; Pelvera.DMS.AllList.LibraryTaskWizard): the task's
    ''' settings, opened for WizardBaseObject's task, go to the navigator that the wizard creates.
    ''' </summary>
    Public MustInherit Class TaskWizardForm
        Inherits Form

        Friend WithEvents Navigator As NavigatorBase
        Protected _taskSettings As TaskSettings

        Protected ReadOnly ContainerPanel As New Panel()
        Protected ReadOnly BannerTitleLabel As New Label()
        Protected ReadOnly BannerDescriptionLabel As New Label()
        Protected WithEvents BackButton As New Button()
        Protected WithEvents NextButton As New Button()
        Protected WithEvents FinishButton As New Button()
        Protected WithEvents TaskCancelButton As New Button()

        ''' <summary>The manager that opened the wizard; the task is read from it and its name handed back on Finish.</summary>
        Public Property WizardBaseObject As TaskWizardManager
        ''' <summary>The sub task type less its prefix (e.g. "Update"): the action of a new task.</summary>
        Public Property ActionType As String = String.Empty
        ''' <summary>The account the pages connect with.</summary>
        Public Property Credential As System.Net.ICredentials = System.Net.CredentialCache.DefaultCredentials

        Public Sub New()
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 40}
            ' The captions of the wizard frames' designers (TaskWizard/TaskWizardForm2, 039's LibraryTaskWizard).
            TaskCancelButton.Name = "TaskCancelButton"
            TaskCancelButton.Text = "Cancel"
            FinishButton.Name = "FinishButton"
            FinishButton.Text = "Finish"
            NextButton.Name = "NextButton"
            NextButton.Text = "Next >"
            BackButton.Name = "BackButton"
            BackButton.Text = "< Back"
            TaskCancelButton.DialogResult = DialogResult.None
            buttons.Controls.AddRange(New Control() {TaskCancelButton, FinishButton, NextButton, BackButton})
            Dim banner As New Panel With {.Dock = DockStyle.Top, .Height = 56}
            BannerTitleLabel.Dock = DockStyle.Top
            BannerDescriptionLabel.Dock = DockStyle.Fill
            banner.Controls.AddRange(New Control() {BannerDescriptionLabel, BannerTitleLabel})
            ContainerPanel.Dock = DockStyle.Fill
            ContainerPanel.Name = "ContainerPanel"
            Controls.AddRange(New Control() {ContainerPanel, banner, buttons})
            ClientSize = New Drawing.Size(720, 520)
            ' The title of the updater's own wizard frame (TaskWizard/TaskWizardForm.Designer.vb; hidden table, placeholder).
            Text = Global.ResourceStrings.σ()
            StartPosition = FormStartPosition.CenterScreen
            AcceptButton = NextButton
        End Sub

        Protected MustOverride Function CreateNavigator(ByVal settings As TaskSettings) As NavigatorBase

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            _taskSettings = TaskSettings.CreateInstance(WizardBaseObject.TaskName, WizardBaseObject.TaskType)
            If WizardBaseObject.IsNewTask Then
                Dim action As Pelvera.DocKIT.AllList.BaseActionType
                If [Enum].TryParse(ActionType, True, action) Then
                    _taskSettings.ActionType = action
                End If
            End If
            ' An opened task's name follows its prefix (TaskWizard/TaskWizardForm.vb:129; hidden table, placeholder).
            If WizardBaseObject.TaskName <> String.Empty Then Text = Global.ResourceStrings.bzw() & WizardBaseObject.TaskName
            Navigator = CreateNavigator(_taskSettings)
            Navigator.StartNavigation()
        End Sub

        Private Sub NextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NextButton.Click
            Navigator.Navigate(WizardNavigationTypes.Next)
        End Sub

        Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.Click
            Navigator.Navigate(WizardNavigationTypes.Back)
        End Sub

        Private Sub TaskCancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TaskCancelButton.Click
            If Navigator.CanCancel() Then
                DialogResult = DialogResult.Cancel
            End If
        End Sub

        ''' <summary>The navigator accepts Finish, then the task is saved and its name and destination web handed back.</summary>
        Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FinishButton.Click
            Try
                If Navigator.Navigate(WizardNavigationTypes.Finish) Then
                    Cursor.Current = Cursors.WaitCursor
                    WizardBaseObject.TaskName = _taskSettings.TaskName
                    WizardBaseObject.Web = DirectCast(Navigator, ITaskContext).DestinationWeb
                    _taskSettings.Save(True)
                    DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Name, NameOf(FinishButton_Click), ex.Message)
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Cursor.Current = Cursors.Default
        End Sub

        Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles Navigator.ViewActivated
            BannerTitleLabel.Text = e.BannerTitle
            BannerDescriptionLabel.Text = e.BannerDescription
            If e.View IsNot Nothing Then
                FinishButton.Enabled = e.View.SupportsFinish Or Not WizardBaseObject.IsNewTask
                TaskCancelButton.Enabled = e.View.SupportsCancel
                BackButton.Enabled = e.View.SupportsBack
                NextButton.Enabled = e.View.SupportsNext
            Else
                BackButton.Enabled = False
                NextButton.Enabled = False
                FinishButton.Enabled = False
                TaskCancelButton.Enabled = True
            End If
        End Sub
    End Class
End Namespace
