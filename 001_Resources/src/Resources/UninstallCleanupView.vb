' A wizard page in which the user picks which of four cleanup actions to run. Validate passes only
' when at least one box is checked. Save then copies the four check states into the object given
' to the constructor, and always calls the base Save afterwards. While the worker-files box is
' checked, the scheduled-task box is forced on and locked. The page offers Back, Next and Finish
' according to the navigator's neighbouring view names.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging

Namespace Resources
Friend Class UninstallCleanupView
    Inherits FormView
    Implements IWizardViewTransition


    ''' <summary>
    ''' Save writes the user's selections into the taskInfo object passed in here.
    ''' </summary>
    Friend Sub New(ByVal ViewName As String, ByVal taskInfo As a.UninstallState)
        MyBase.New(ViewName)
        Me.CleanupTaskInfo = taskInfo
        InitializeComponent()
    End Sub

    Private CleanupTaskInfo As a.UninstallState

    Public ReadOnly Property SupportsCancel() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsFinish
        Get
            ' Finish is offered only when there is no next view name. For example, an empty
            ' NextViewName makes this True and SupportsNext False.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsBack
        Get
            Return Navigator.PreviousViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.SupportsNext
        Get
            Return Navigator.NextViewName <> String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements Pelvera.Windows.Application.UI.IWizardViewTransition.ValidateOnBack
        Get
            ' Returning False means going Back does not run Validate, so the user can leave with
            ' no box checked.
            Return False
        End Get
    End Property

    Public Overrides Function Validate() As Boolean
        ' Or on Booleans does not short-circuit, so all four boxes are read. One checked box is
        ' enough to pass.
        If (ScheduleTaskOption.Checked Or WorkerFilesOption.Checked Or StoredProfileOption.Checked Or UninstallOption.Checked) Then
            Return True
        End If
        MessageBox.Show(StringTable.Ώ(), StringTable.GetStringAt712Len76(), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return False
    End Function

    Public Overrides Sub Save()
        Try
            CleanupTaskInfo.CleanupScheduledTasks = Me.ScheduleTaskOption.Checked
            CleanupTaskInfo.CleanupWorkerFiles = Me.WorkerFilesOption.Checked
            CleanupTaskInfo.CleanupStoredProfiles = Me.StoredProfileOption.Checked
            CleanupTaskInfo.UninstallProduct = Me.UninstallOption.Checked
        Catch ex As Exception
            ' A failure while copying is logged and not rethrown. The Finally block still runs
            ' MyBase.Save.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.Ό(), StringTable.Ύ(), ex.Message)
        Finally
            MyBase.Save()
        End Try
    End Sub

    ''' <summary>
    ''' This handler runs for every CheckedChanged event, including the one raised when it sets
    ''' ScheduleTaskOption itself. Unchecking worker files re-enables the scheduled-task box but
    ''' leaves it checked.
    ''' </summary>
    Private Sub TaskOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WorkerFilesOption.CheckedChanged, StoredProfileOption.CheckedChanged, ScheduleTaskOption.CheckedChanged, UninstallOption.CheckedChanged
        If WorkerFilesOption.Checked Then
            ScheduleTaskOption.Checked = True
            ScheduleTaskOption.Enabled = False
            ScheduledTaskDescLabel.Enabled = False
        Else
            ScheduleTaskOption.Enabled = True
            ScheduledTaskDescLabel.Enabled = True
        End If
        ' Any toggle of any of the four boxes marks the view as changed.
        IsDirty = True
    End Sub
End Class
End Namespace
