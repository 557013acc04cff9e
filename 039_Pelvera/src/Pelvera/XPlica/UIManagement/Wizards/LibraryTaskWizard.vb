' Hosts a dialog wizard that creates or edits a task, with its pages driven by a navigator chosen
' from the task type. The caller sets WizardBaseObject before the form loads. OnLoad then loads
' TaskSettings for that task, builds the matching navigator over ContainerPanel and starts
' navigation. Back, Next and Finish forward to the navigator, and its ViewActivated event
' refreshes the banner and which buttons are enabled. Finish validates the schedule settings,
' copies the name and webs into the manager, saves the settings and closes with OK. Cancel asks
' for confirmation in FormClosing.
Imports Pelvera.Windows.Application.DataBase
Imports Pelvera.XPlica.UIManagement.Wizards.Navigators
Imports Pelvera.XPlica.UIManagement.Wizards
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.Dockit.UIManagement.Dialogs
Imports Pelvera.Dockit.UIManagement


Namespace Pelvera.XPlica.UIManagement.Wizards

    Public Class LibraryTaskWizard
        ''Private Declration 
        Friend WithEvents Navigator As Pelvera.Windows.Application.UI.NavigatorBase
        ''' <summary>
        ''' Created in OnLoad. The same instance is handed to the navigator and later validated and
        ''' saved by Finish.
        ''' </summary>
        Private _taskSettings As TaskSettings
        Private _taskTypeText As String = String.Empty

        ''Constructor
        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
            Me.Navigator.Navigate(WizardNavigationTypes.Next)
        End Sub

        Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
            Me.Navigator.Navigate(WizardNavigationTypes.Back)
        End Sub

        Private Sub TaskCancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click
            ' When the navigator refuses to cancel, None keeps the dialog open. Cancel closes it,
            ' but only after WizardContainer_FormClosing's confirmation.
            If (Me.Navigator.CanCancel()) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.None
            End If
        End Sub

        Private Sub FinishButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FinishButton.Click
            Try
                ' Finish proceeds only if the navigator accepts it and Validate returns True.
                ' Otherwise no result is set and the dialog stays open.
                If Me.Navigator.Navigate(WizardNavigationTypes.Finish) Then
                    If Me.Validate() Then
                        Cursor.Current = Cursors.WaitCursor
                        ' Copies the name from the settings and the webs from the navigator back
                        ' into the caller's manager object before saving.
                        _wizardBaseObject.TaskName = _taskSettings.TaskName
                        _wizardBaseObject.Web = GetWeb()
                        _wizardBaseObject.SourceWeb = GetSourceWeb()
                        _taskSettings.Save(True, True, False)
                        Cursor.Current = Cursors.Default
                        Me.DialogResult = System.Windows.Forms.DialogResult.OK
                    End If
                End If
            Catch ex As System.Exception
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("LibraryTaskWizard", Strings.FinishButtonErrorId, ex.Message)
                MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' Resets the cursor also on the exception path, where the reset inside the Try is
            ' skipped.
            Cursor.Current = Cursors.Default
        End Sub

        Public Function GetWeb() As Object
            ' Only the Default task type yields a web. For any other type nothing matches and the
            ' function returns Nothing. The cast relies on OnLoad having built a
            ' DefaultTaskNavigator for that type.
            Select Case _wizardBaseObject.TaskType
                Case "Default"
                    Return CType(Me.Navigator, DefaultTaskNavigator).DestinationWeb
            End Select
        End Function

        Public Function GetSourceWeb() As Object
            ' Same rule as GetWeb: only a Default task returns a source web, and every other type
            ' gets Nothing.
            Select Case _wizardBaseObject.TaskType
                Case "Default"
                    Return CType(Me.Navigator, DefaultTaskNavigator).SourceWeb
            End Select
        End Function

        Public Function Validate() As Boolean
            Try
                ' A scheduled task with an empty password opens the password dialog, and returns
                ' True on OK and False otherwise. A scheduled task that already has a password
                ' returns True. An unscheduled task has scheduling turned off and returns True.
                If _taskSettings.IsScheduleTask Then
                    If System.String.IsNullOrEmpty(_taskSettings.ScheduleSettings.Password) Then
                        Using schedulePasswordDialog As New SchedulePasswordDialog(_taskSettings.ScheduleSettings)
                            If schedulePasswordDialog.ShowDialog(Me.FindForm) = System.Windows.Forms.DialogResult.OK Then
                                Me.Update()
                                Return True
                            Else
                                Return False
                            End If
                        End Using
                    End If
                Else
                    _taskSettings.ScheduleSettings.EnableSchedule = False
                End If

                Return True
            Catch ex As System.Exception
                ' After logging, the function ends without a Return, so the caller receives False
                ' and Finish does not save.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(System.Reflection.MethodBase.GetCurrentMethod.Name, Strings.FinishButtonErrorId, ex.Message)
            End Try
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' Reads WizardBaseObject, so that property must be set before the form is shown.
            _taskSettings = TaskSettings.CreateInstance(_wizardBaseObject.TaskName, _wizardBaseObject.TaskType)
            ' "Default" and "BatchTask" get their own navigators. Any other type string, including
            ' an empty one, falls through to the bulk navigator.
            Select Case _wizardBaseObject.TaskType
                Case "Default"
                    Me.Navigator = New DefaultTaskNavigator(Me.ContainerPanel, _taskSettings)
                    _taskTypeText = Strings.DefaultTaskText
                Case "BatchTask"
                    Me.Navigator = New BatchTaskNavigator(Me.ContainerPanel, _taskSettings)
                    _taskTypeText = Strings.BatchTaskText
                Case Else
                    Me.Navigator = New BulkTaskNavigator(Me.ContainerPanel, _taskSettings)
                    _taskTypeText = Strings.BulkTaskText
            End Select

            ' An empty TaskName means a new task and gets the create title. Otherwise the title
            ' names the task being edited.
            If _wizardBaseObject.TaskName <> String.Empty Then
                Me.Text = Strings.EditTask & _wizardBaseObject.TaskName & Pelvera.XPlica.UIManagement.Strings.WizardText
            Else
                Me.Text = Strings.CreateTask
            End If
            ' Navigation starts only once the navigator and the title are in place.
            Me.Navigator.StartNavigation()
        End Sub
        Private Sub Navigator_ViewActivated(ByVal sender As Object, ByVal e As Pelvera.Windows.Application.UI.ViewActivatedEventArgs) Handles Navigator.ViewActivated
            BannerTitleLabel.Text = e.BannerTitle
            BannerDescriptionLabel.Text = e.BannerDescription
            If e.View IsNot Nothing Then
                With CType(e.View, Pelvera.Windows.Application.UI.IWizardViewTransition)
                    ' When editing an existing task, Finish stays enabled on every view. For a new
                    ' task it follows the view's SupportsFinish.
                    Me.FinishButton.Enabled = .SupportsFinish Or Not _wizardBaseObject.ISNewTask
                    Me.TaskCancelButton.Enabled = .SupportsCancel
                    Me.BackButton.Enabled = .SupportsBack
                    Me.NextButton.Enabled = .SupportsNext
                End With
            Else
                ' With no active view, only Cancel remains usable.
                Me.BackButton.Enabled = False
                Me.NextButton.Enabled = False
                Me.FinishButton.Enabled = False
                Me.TaskCancelButton.Enabled = True
            End If
            Select Case CType(e.View, Pelvera.Windows.Application.UI.IView).ViewName
                ' On these views Enter does not trigger Next. On every other view, Next becomes
                ' the accept button.
                Case Strings.WhatGlobalSettingsView, Strings.OverwriteDocumentsView, Strings.AddRemoveFieldsDefaultView, Strings.AddRemoveDataCaptureFieldsDefaultView
                    Me.AcceptButton = Nothing
                Case Else
                    Me.AcceptButton = Me.NextButton
            End Select
        End Sub

        Private _wizardBaseObject As TaskWizardManager
        Public Property WizardBaseObject() As TaskWizardManager
            Get
                Return _wizardBaseObject
            End Get
            Set(ByVal value As TaskWizardManager)
                _wizardBaseObject = value
            End Set
        End Property

        Private Sub WizardContainer_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' Only a Cancel result asks for confirmation. Answering No, the default button,
            ' cancels the close and keeps the wizard open. An OK result closes without asking.
            If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

                If MessageBox.Show(Strings.WizardCloseConfirmationMessage, "LibraryTaskWizard", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                End If
            End If
        End Sub

        Private Sub linkLblHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
            ' Looks for the help file in the application's startup folder, and shows a warning
            ' instead when it is absent.
            Dim helpFilePath As String = System.Windows.Forms.Application.StartupPath + Strings.HelpFileName

            If System.IO.File.Exists(helpFilePath) Then
                Help.ShowHelp(Me, helpFilePath)
            Else
                MessageBox.Show(Strings.WizardHelpMissingMessage, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        Private Sub LibraryTaskWizard_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked

            ' Same lookup as the link handler: show the help file if it exists, otherwise warn.
            Dim helpFilePath As String = System.Windows.Forms.Application.StartupPath + Strings.HelpFileName
            If System.IO.File.Exists(helpFilePath) Then
                Help.ShowHelp(Me, helpFilePath)
            Else
                MessageBox.Show(Strings.WizardHelpMissingMessage, Pelvera.Windows.Application.Usage.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        End Sub

    End Class

End Namespace
