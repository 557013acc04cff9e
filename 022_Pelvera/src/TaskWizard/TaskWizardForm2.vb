' Configures a list task through a Windows Forms wizard whose pages are driven by a navigator
' object. On load, the task type in WizardBaseObject picks the navigator and task-settings pair,
' and the ActionType string picks the settings' TaskAction. Navigation then starts. The
' navigator's ViewActivated events set the banner text and which buttons are enabled, while Next,
' Back and Finish clicks are passed back to the navigator. WizardBaseObject and ActionType must be
' set before the form loads, because OnLoad reads both.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports DocKitTaskNavigation
Imports System.Windows.Forms

Namespace TaskWizard
Public Class TaskWizardForm2

    ''' <summary>
    ''' This is set only in OnLoad, by the two task-type branches. WithEvents lets assigning it
    ''' subscribe ViewActivated.
    ''' </summary>
    Friend WithEvents Navigator As Pelvera.Windows.Application.UI.NavigatorBase
    ''' <summary>
    ''' This stays Nothing when OnLoad's task type matches neither branch, which is why
    ''' FinishButtonClick checks it.
    ''' </summary>
    Private TaskSettingsObject As TaskSettings
    ''' <summary>
    ''' This is the backing field for ActionType. If its value matches none of OnLoad's cases,
    ''' TaskAction is left as the factory produced it.
    ''' </summary>
    Friend _currentActionType As String

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub NextButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles NextButton.Click
        Navigator.Navigate(ACaption.WhatToDoNext)
    End Sub

    Private Sub BackButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles BackButton.Click
        Navigator.Navigate(ACaption.WhatToDoBack)
    End Sub

    Private Sub TaskCancelButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles TaskCancelButton.Click
        ' Setting Cancel closes the modal form and raises the confirmation in WizardFormClosing.
        ' Setting None keeps the wizard open.
        If Navigator.CanCancel Then
            MyBase.DialogResult = DialogResult.Cancel
        Else
            MyBase.DialogResult = DialogResult.None
        End If
    End Sub

    Private Sub FinishButtonClick(ByVal sender As Object, ByVal e As EventArgs) Handles FinishButton.Click
        Try
            ' Navigate returns False when the navigator refuses to finish. In that case nothing is
            ' saved and the form stays open.
            If Navigator.Navigate(ACaption.WhatToDoFinish) Then
                Cursor.Current = Cursors.WaitCursor
                If Not TaskSettingsObject Is Nothing Then
                    ' The name is copied from the settings back into the shared context before
                    ' saving, so the caller sees the name entered in the wizard.
                    WizardBaseObject.TaskName = TaskSettingsObject.TaskName
                    TaskSettingsObject.Save()
                End If
                Cursor.Current = Cursors.Default
                MyBase.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' Failures in navigation or saving are logged with the type and method name, then
            ' shown to the user. DialogResult is left unset, so the wizard stays open.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        ' The factory receives both the task name and the type. The navigator is built around that
        ' same settings object, so the pages edit what Finish later saves.
        Select Case WizardBaseObject.TaskType
            Case ListTaskTypeConstants.GetUpdateListItemTask, ListTaskTypeConstants.StopGetUpdateListItemTask
                TaskSettingsObject = TaskSettings.TaskSettingsFactory(WizardBaseObject.TaskName, WizardBaseObject.TaskType)
                Navigator = New SetupTaskNavigator(ContainerPanel, TaskSettingsObject)
                Select Case _currentActionType
                    Case ActionTypeConstants.GetUpdateListItem
                        TaskSettingsObject.TaskAction = BaseActionType.GetUpdateListItem
                    Case ActionTypeConstants.StopGetUpdateListItem
                        TaskSettingsObject.TaskAction = BaseActionType.StopGetUpdateListItem
                End Select
            Case ListTaskTypeConstants.GetUpdateSPQuery
                TaskSettingsObject = TaskSettings.TaskSettingsFactory(WizardBaseObject.TaskName, WizardBaseObject.TaskType)
                Navigator = New UpdateTaskNavigator(ContainerPanel, TaskSettingsObject)
                Select Case _currentActionType
                    Case ActionTypeConstants.CreateSPQuery
                        TaskSettingsObject.TaskAction = BaseActionType.CreateSPQuery
                    Case ActionTypeConstants.UpdateSPQuery
                        TaskSettingsObject.TaskAction = BaseActionType.UpdateSPQuery
                    Case ActionTypeConstants.StopUpdateSPQuery
                        TaskSettingsObject.TaskAction = BaseActionType.StopUpdateSPQuery
                End Select
        End Select
        ' The title names the task only when the context carries a non-empty task name.
        If WizardBaseObject.TaskName <> String.Empty Then
            Me.Text = "Modify Task Group - " & WizardBaseObject.TaskName
        End If
        ' This runs last, so the first ViewActivated already has a navigator and settings in
        ' place.
        Navigator.StartNavigation()
    End Sub

    Private Sub ViewActivated(ByVal sender As Object, ByVal e As ViewActivatedEventArgs) Handles Navigator.ViewActivated
        BannerTitleLabel.Text = e.BannerTitle
        BannerDescriptionLabel.Text = e.BannerDescription
        If Not e.View Is Nothing Then
            With e.View
                FinishButton.Enabled = .SupportsFinish
                TaskCancelButton.Enabled = .SupportsCancel
                BackButton.Enabled = .SupportsBack
                NextButton.Enabled = .SupportsNext
            End With
        Else
            BackButton.Enabled = False
            NextButton.Enabled = False
            FinishButton.Enabled = False
            TaskCancelButton.Enabled = True
        End If
    End Sub
    Public Property WizardBaseObject() As TaskContext

    Private Sub WizardFormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a Cancel result asks for confirmation. Answering No sets e.Cancel, which aborts the
        ' close.
        If DialogResult = DialogResult.Cancel Then
            If MessageBox.Show("Are you sure you want to cancel the Wizard?", "Pelvera List Utilities", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This wraps the same field as _currentActionType, so setting either one has the same effect
    ''' on OnLoad.
    ''' </summary>
    Friend Property ActionType() As String
        Get
            Return _currentActionType
        End Get
        Set(ByVal value As String)
            _currentActionType = value
        End Set
    End Property
End Class
End Namespace
