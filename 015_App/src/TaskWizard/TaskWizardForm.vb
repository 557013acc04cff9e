' Runs a task-settings wizard as a dialog. On load it builds a TaskSettings object from the name
' and type in WizardBaseObject, picks a Navigator view for that type, and loads the settings into
' it. Back, Next and Finish pass command strings to Navigator.Navigate, and the StepChanged event
' updates the banner and button states. Finish saves the task and closes with OK, while a Cancel
' close asks for confirmation in FormClosing. WizardBaseObject must be set before the form loads,
' because OnLoad reads it.
Imports Pelvera.SPListX.Exporting.Model
Imports ExportTaskForms
Imports Logging
Imports App.Strings

Namespace TaskWizard

Public Class TaskWizardForm
    Inherits System.Windows.Forms.Form

    Private m_TaskObject As TaskSettings

#Region "Navigation"

    Private Sub NextButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NextButton.Click
        Navigator.Navigate(StringTable.EncodedText28())
    End Sub

    Private Sub BackButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BackButton.Click
        Navigator.Navigate(StringTable.EncodedText27())
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, so None keeps the dialog open when the
    ''' navigator refuses to cancel.
    ''' </summary>
    Private Sub TaskCancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskCancelButton.Click
        If Navigator.CanCancel() Then
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            DialogResult = System.Windows.Forms.DialogResult.None
        End If
    End Sub

    Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FinishButton.Click
        Try
            ' The task is named and saved only when the finish navigation returns True. The name
            ' is written back to WizardBaseObject so the caller can read it after OK.
            If Navigator.Navigate(StringTable.EncodedText24()) Then
                Cursor.Current = Cursors.WaitCursor
                WizardBaseObject.TaskName = CType(m_TaskObject, Pelvera.SPListX.TaskBase).GetTaskName()
                m_TaskObject.Save()
                Cursor.Current = Cursors.Default
                DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' Errors from navigation or saving are logged and shown. DialogResult is left unset,
            ' so the wizard stays open.
            ErrorLogger.GetInstance().WriteToLog(StringTable.EncodedText25(), StringTable.EncodedText26(), ex.Message)
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
        ' This reset also runs after an exception, when the reset inside the Try was skipped.
        Cursor.Current = Cursors.Default
    End Sub

#End Region

#Region "Overrides"

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)

        m_TaskObject = TaskSettings.CreateTaskSettings(WizardBaseObject.TaskName, WizardBaseObject.TaskType)

        ' The task type chooses which view class drives ContainerPanel, and every view shares the
        ' same settings object.
        Select Case Me.WizardBaseObject.TaskType
            Case StringTable.ExportTaskViewType()
                Me.Navigator = New ExportTaskView(Me.ContainerPanel, m_TaskObject)
            Case StringTable.DecodeAt118202Len8()
                Me.Navigator = New TaskSettingsPage(Me.ContainerPanel, m_TaskObject)
            Case StringTable.ExportTaskFormType()
                Me.Navigator = New ExportTaskForm(Me.ContainerPanel, m_TaskObject)
        End Select

        ' Only a task that already has a name gets that name appended to the caption.
        If WizardBaseObject.TaskName <> String.Empty Then
            Me.Text = StringTable.EncodedText23() + WizardBaseObject.TaskName
        End If

        Navigator.LoadSettings()
    End Sub

    Private Sub Navigator_StepChanged(ByVal sender As Object, ByVal e As WizardViews.StepChangedEventArgs) Handles Navigator.StepChanged

        BannerTitleLabel.Text = e.TitleText
        BannerDescriptionLabel.Text = e.DescriptionText

        Dim control As WizardViews.WizardView
        ' A step without a control disables navigation and leaves only Cancel available.
        If Not e.Control Is Nothing Then
            Dim navController As WizardViews.IWizardNavigation = e.Control
            FinishButton.Enabled = navController.SupportsFinish
            TaskCancelButton.Enabled = navController.SupportsCancel
            BackButton.Enabled = navController.SupportsBack
            NextButton.Enabled = navController.SupportsNext
        Else
            BackButton.Enabled = False
            NextButton.Enabled = False
            FinishButton.Enabled = False
            TaskCancelButton.Enabled = True
        End If

        control = CType(e.Control, WizardViews.WizardView)
        ' For the listed views, Enter does not trigger Next. In every other view, Enter presses
        ' NextButton.
        Select Case control.ViewName
            Case StringTable.EncodedText18(), _
                    StringTable.DecodeAt77890Len30(), _
                    StringTable.EncodedText14()
                Me.AcceptButton = Nothing
            Case Else
                Me.AcceptButton = NextButton
        End Select
    End Sub

    Public Property WizardBaseObject As WizardBase

    Private Sub TaskWizardForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when closing with Cancel, and its default button is No.
        ' Answering No aborts the close.
        If DialogResult = System.Windows.Forms.DialogResult.Cancel AndAlso MessageBox.Show(StringTable.EncodedText22(), StringTable.WizardCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No Then
            e.Cancel = True
            Exit Sub
        End If
        ' Every close that goes ahead refreshes the tree view, whether it ends in OK or Cancel.
        ITreeViewEventHandler.RefreshTreeView()
    End Sub

#End Region

End Class
End Namespace
