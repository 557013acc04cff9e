Namespace CleanupWizard
''' <summary>
''' Page where the user picks what to remove. Save copies the checkbox states into the shared
''' settings object that later pages read.
''' </summary>
Friend Class CleanupOptionsPage
    Inherits WizardPage
    Implements IWizardPanel
#Region " Constructor And Destructor "
    ''' <summary>
    ''' Initializes a new instance of the <see cref="CleanupOptionsPage" /> class.
    ''' </summary>
    ''' <param name="panelName">Name of the panel.</param>
    ''' <param name="settings">The cleanup settings.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal panelName As String, ByVal settings As CleanupSettings)
        MyBase.New(panelName)
        Me.settings = settings 'Initialize the configuration object for this control.
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        
    End Sub
#End Region

#Region " Fields "
    Private settings As CleanupSettings
#End Region
    ''' <summary>
    ''' Gets a value indicating whether this instance is cancelable at this point.
    ''' </summary>
    ''' <returns>True if the wizard can be cancelled.</returns>
    ''' <remarks>This property value determines whether the cancel button is to be enabled
    ''' at this point in the wizard</remarks>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPanel.SupportsCancel
        Get
            'Configuration wizard should be cancellable at any point.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this instance is finishable.
    ''' </summary>
    ''' <returns>True if the wizard can be finished.</returns>
    ''' <remarks>When the method returns, a value of false allows the wizard to
    ''' set the enabled state of the finish button to true. The finishing happens automatically.</remarks>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPanel.SupportsFinish
        Get
            'If NextViewName is string.empty, it represents that this is the last panel.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this instance is backable.
    ''' </summary>
    ''' <returns>True if the wizard can go back.</returns>
    ''' <remarks>This property value indicates whether the back button should be
    ''' enabled at this point in the wizard.</remarks>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPanel.SupportsBack
        Get
            'If PreviousViewName is string.empty, it represents that this is the first panel.
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this instance is nextable.
    ''' </summary>
    ''' <returns>True if the wizard can proceed to the next panel.</returns>
    ''' <remarks>This property value indicates whether the next button should be
    ''' enabled at this point in the wizard.</remarks>
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPanel.SupportsNext
        Get
            'If NextViewName is string.empty, it represents that this is the last panel.
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the back button must fire the panel's Validate method.
    ''' </summary>
    ''' <returns>True if the Back button click validates the panel otherwise false.</returns>
    ''' <remarks>This property value determines whether the button click execution results in
    ''' firing the UI component's Validate method.</remarks>
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPanel.ValidateOnBack
        Get
            ' Going back never runs Validate, so the user can leave with nothing selected.
            Return False
        End Get

    End Property
#Region " Base Overridden Functions "
    ''' <summary>
    ''' At least one option must be checked before moving on. Otherwise the user gets a message and
    ''' stays on this page.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        'This method will be called just before clicking the Next button.
        'This will give the chance to each panel to validate the settings with the user before navigating to the next panel.

        If CleanupScheduleTaskOption.Checked Or CleanupStoredProfileOption.Checked Or CleanupWorkerFilesOption.Checked Or UninstallProductOption.Checked Then
            'Signal the completion of validation if no conflicts are found.
            Return True
        Else
            MessageBox.Show(ResourceStrings.SelectOptionMessage(), ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return False
        End If
    End Function

    ''' <summary>
    ''' The shared settings are only updated here, so selections changed without Save never reach
    ''' the cleanup.
    ''' </summary>
    Public Overrides Sub Save()
        Try
            settings.CleanupScheduledTasks = CleanupScheduleTaskOption.Checked
            settings.CleanupStoredProfiles = CleanupStoredProfileOption.Checked
            settings.CleanupWorkerFiles = CleanupWorkerFilesOption.Checked
            settings.UninstallProduct = UninstallProductOption.Checked
        Catch ex As Exception
            Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupOptionsPageName(), ResourceStrings.SaveMethodName(), ex.Message)
        Finally
            ' Runs even if copying a value fails. That failure is only logged, so the settings may
            ' be partly updated.
            MyBase.Save()
        End Try
    End Sub
#End Region

#Region " Private Methods "
    ''' <summary>
    ''' Checking the worker files option forces the scheduled task option on and locks it.
    ''' Worker-file deletion only runs after task removal succeeds, and the task names come from the
    ''' folders that get deleted. Unchecking worker files unlocks the option but leaves it checked.
    ''' Setting Checked here raises this handler again, which only reapplies the same state.
    ''' </summary>
    Private Sub OptionCheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CleanupStoredProfileOption.CheckedChanged, CleanupWorkerFilesOption.CheckedChanged, UninstallProductOption.CheckedChanged, CleanupScheduleTaskOption.CheckedChanged
        If CleanupWorkerFilesOption.Checked Then
            CleanupScheduleTaskOption.Checked = True
            CleanupScheduleTaskOption.Enabled = False
            CleanupScheduledTaskDescLabel.Enabled = False
        Else
            CleanupScheduleTaskOption.Enabled = True
            CleanupScheduledTaskDescLabel.Enabled = True
        End If
        ' Set on every toggle, including the forced check above.
        IsDirty = True
    End Sub
#End Region
End Class
End Namespace
