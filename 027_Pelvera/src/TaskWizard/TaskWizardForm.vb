Namespace TaskWizard
Partial Friend Class TaskWizardForm
    Implements ImportModel.TaskManagementMainForm

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Fields"

    Private WithEvents m_WizardPageNavigator As AppEnvironmentHost.IWizardPageNavigator

    Private m_WizardBaseObject As TaskConfigurator

    Private m_TaskSettings As ImportModel.ContentSource

    Private m_Credential As Net.ICredentials

#End Region

#Region "Properties"

    Public Property Credential() As Net.ICredentials
        Get
            Return m_Credential
        End Get
        Set(ByVal Value As Net.ICredentials)
            m_Credential = Value
        End Set
    End Property

    Public Property WizardBaseObject() As TaskConfigurator
        Get
            Return m_WizardBaseObject
        End Get
        Set(ByVal value As TaskConfigurator)
            m_WizardBaseObject = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until the form's Load event has run.
    ''' </summary>
    Public ReadOnly Property TaskSettings() As ImportModel.ContentSource Implements ImportModel.TaskManagementMainForm.Tasksettings
        Get
            Return m_TaskSettings
        End Get
    End Property

#End Region

#Region "Form EventHandlers"

    ''' <summary>
    ''' Disposal errors are only logged, so closing the form never fails.
    ''' </summary>
    Private Sub ConfirmationDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If Not m_WizardPageNavigator Is Nothing Then
                m_WizardPageNavigator.Dispose()
                m_WizardPageNavigator = Nothing
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfirmationDialog", Resx.GetString("ErrorLog_ConfirmationDialog_FormClosed"), ex.Message)
        End Try
    End Sub

    Private Sub ConfirmationDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' A dialog closing with Cancel asks first. Answering No keeps it open. Finish sets OK, so
        ' it closes without asking.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            If MessageBox.Show(Resx.GetString("ConfirmationDialogMessageBoxText"), "Confirmation Dialog", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub ConfirmationDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Refresh()

        Select Case m_WizardBaseObject.TaskType

            Case Constants.SourceADSingle

                ' An empty TaskName keeps the title from the designer.
                If m_WizardBaseObject.TaskName <> String.Empty Then
                    Me.Text = Resx.GetString("ModifyTaskNamePrefix") + m_WizardBaseObject.TaskName
                End If

                m_TaskSettings = New ImportModel.ContentSource(m_WizardBaseObject.TaskName, m_WizardBaseObject.TaskType)

                m_WizardPageNavigator = New TaskWizard2.MainTaskPage(m_TaskSettings)

            Case Constants.SourceADMutiple

                If m_WizardBaseObject.TaskName <> String.Empty Then
                    Me.Text = Resx.GetString("ModifyTaskNamePrefix") + m_WizardBaseObject.TaskName
                End If

                m_TaskSettings = New ImportModel.ContentSource(m_WizardBaseObject.TaskName, m_WizardBaseObject.TaskType)

                m_WizardPageNavigator = New TaskWizard2.ServerTaskPage(m_TaskSettings)

            Case Constants.SourceSharePointWorkspace

                If m_WizardBaseObject.TaskName <> String.Empty Then
                    Me.Text = Resx.GetString("ModifyTaskNamePrefix") + m_WizardBaseObject.TaskName
                End If

                m_TaskSettings = New ImportModel.ContentSource(m_WizardBaseObject.TaskName, m_WizardBaseObject.TaskType)

                m_WizardPageNavigator = New TaskWizard2.SimpleTaskPage(m_TaskSettings)

            Case Constants.DestinationSharePointSite, Constants.DestinationOfSharePointWorkspace

                ' Drops the first character of TaskType, so the settings object and navigator
                ' receive the shortened type. The base object itself is changed, so running this
                ' again would trim another character.
                m_WizardBaseObject.TaskType = m_WizardBaseObject.TaskType.Substring(1)

                If m_WizardBaseObject.TaskName <> String.Empty Then
                    Me.Text = Resx.GetString("CopyTaskNamePrefix") + m_WizardBaseObject.TaskName
                End If

                ' A designer install path uses the default settings location with target-property
                ' events off. Any other path reads settings from that path plus the register path,
                ' with events on.
                If m_WizardBaseObject.ApplicationPath = AppEnvironmentHost.CredentialLookup.GetDesignerInstallPath() Then

                    m_TaskSettings = New ImportModel.ContentSource(m_WizardBaseObject.TaskName, m_WizardBaseObject.TaskType)
                    m_TaskSettings.FireEventOnTargetProperties(False)

                Else

                    m_TaskSettings = New ImportModel.ContentSource(m_WizardBaseObject.TaskName, m_WizardBaseObject.TaskType, m_WizardBaseObject.ApplicationPath + Resx.GetString("TaskPackages_Settings_Register_Path"))
                    m_TaskSettings.FireEventOnTargetProperties(True)

                End If

                m_TaskSettings.IsNewTaskSettings(True)

                m_WizardPageNavigator = New TaskWizard2.DynamicTaskPage(m_TaskSettings)

        End Select

        m_WizardPageNavigator.SetWizardBaseObject(m_WizardBaseObject)
        m_WizardPageNavigator.Initialize()
        CType(m_WizardPageNavigator, ImportModel.ITaskSettingsReceiver).Tasksettings = m_TaskSettings
        m_WizardPageNavigator.PopulatePageContainerPanelControls(Me.WizardPageContainerPanel)

    End Sub

#End Region

#Region "Navigation EventHandlers"

    Private Sub Next_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Next_Button.Click
        m_WizardPageNavigator.Navigate(Pelvera.DocKIT.PageNavigation.Next)
        Me.Focus()
    End Sub

    Private Sub Back_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Back_Button.Click
        m_WizardPageNavigator.Navigate(Pelvera.DocKIT.PageNavigation.Back)
        Me.Focus()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Finish_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Finish_Button.Click

        Try

            ' If Navigate returns False, nothing is saved and the dialog stays open.
            If m_WizardPageNavigator.Navigate(Pelvera.DocKIT.PageNavigation.Finish) Then

                Cursor.Current = Cursors.WaitCursor

                ' The task name is read back from the settings before saving, so the caller sees
                ' the final name.
                m_WizardBaseObject.TaskName = CType(m_TaskSettings, AppEnvironmentHost.ConfigurationSource).GetTaskName()

                m_TaskSettings.Save()

                Cursor.Current = Cursors.Default

                ' This closes the modal dialog. After an exception, DialogResult is left unchanged
                ' and the dialog stays open.
                Me.DialogResult = Windows.Forms.DialogResult.OK

            End If

        Catch ex As Exception

            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("ConfirmationDialog", Resx.GetString("ErrorLog_ConfirmationDialog_FinishButtonClick"), ex.Message)

            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
        ' The cursor is reset here too, so it is restored after a failure or a refused finish.
        Cursor.Current = Cursors.Default

    End Sub

    'Change on change state of navigator
    Private Sub m_WizardPageNavigator_NavigationStateChange(ByVal sender As Object, ByVal ea As AppEnvironmentHost.NavigationEventArgs) Handles m_WizardPageNavigator.NavigationStateChange

        Me.Back_Button.Enabled = ea.NavigationState.CanGoBack

        Me.Next_Button.Enabled = ea.NavigationState.CanGoNext

        ' Finish is enabled exactly when Next is not.
        Me.Finish_Button.Enabled = Not ea.NavigationState.CanGoNext

        ' A sequence number of 0 shows only the title. The total leaves out one page, so sequence
        ' 2 with PageCount 5 shows "Page 2 of 4: Title".
        If ea.NavigationState.BannerTitleSequenceNumber <> 0 Then

            BannerTitleLabel.Text = "Page " + CStr(ea.NavigationState.BannerTitleSequenceNumber) + " of " + CStr(m_WizardPageNavigator.PageCount - 1) + ": " + ea.NavigationState.BannerTitle

        Else

            BannerTitleLabel.Text = ea.NavigationState.BannerTitle

        End If

        BannerDescriptionLabel.Text = ea.NavigationState.BannerDescription

    End Sub

#End Region

End Class
End Namespace
