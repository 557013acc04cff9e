' Runs the cleanup chosen in CleanupSettings on a background thread and reports each step through
' the page's own label and progress bar. StartCleanup disables Cancel, Finish and Back, asks the
' navigator to redraw the buttons, and starts RunCleanupWorker. That worker removes scheduled
' tasks, then stored profiles, and deletes product files only when both earlier steps report
' success. Each step raises ProcessStatusUpdate through OnProcessStatusUpdate, and the page
' handles its own event through updatableObject to update the controls. When the worker ends,
' Finish is re-enabled and the completion sink is notified.
Imports System.Threading

Namespace CleanupWizard
Friend Class CleanupProgressPage
    Inherits WizardPage
    Implements IWizardPanel, IProcessStatusUpdatable

#Region " Fields "
    ''' <summary>
    ''' These three flags back the Supports properties and start True, so the buttons are available
    ''' until StartCleanup clears them; only canFinish is set back to True, by the worker.
    ''' </summary>
    Private canCancel As Boolean = True
    Private canFinish As Boolean = True
    Private canGoBack As Boolean = True
    Private settings As CleanupSettings
    ''' <summary>
    ''' Notified exactly once per worker run, from the Finally block of RunCleanupWorker, whether or
    ''' not the cleanup threw.
    ''' </summary>
    Private completionSink As IProcessCompletionSink
#End Region

#Region " Constructor and Destructors "
    ''' <summary>
    ''' Constructor. Initializes member variables for this control class.
    ''' </summary>
    ''' <param name="panelName">Name of the panel.</param>
    ''' <param name="settings">The cleanup settings.</param>
    ''' <param name="completionSink">The object notified when the cleanup is complete.</param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal panelName As String, ByVal settings As CleanupSettings, ByVal completionSink As IProcessCompletionSink)
        MyBase.New(panelName)
        ' Points the WithEvents field at this instance so OnStatusUpdated receives the events the
        ' page raises itself; without it, status updates would reach no handler.
        updatableObject = Me
        Me.settings = settings
        Me.completionSink = completionSink
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region " Properties "

    ''' <summary>
    ''' The Supports properties return the flags that StartCleanup and RunCleanupWorker change, so
    ''' the navigator must be asked to re-query them after a change.
    ''' </summary>
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPanel.SupportsCancel
        Get
            Return Me.canCancel
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPanel.SupportsFinish
        Get
            Return Me.canFinish
        End Get
    End Property

    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPanel.SupportsBack
        Get
            Return Me.canGoBack
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPanel.SupportsNext
        Get
            'On this panel disable Next button as it is an execution panel.
            Return False
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPanel.ValidateOnBack
        Get
            Return False
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Starts the cleanup process on a background thread.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartCleanup()
        ' Only failures in preparing or starting the thread are caught here; exceptions inside the
        ' worker thread do not reach this handler.
        Try
            'Show the progress bar.
            CleanupProgress.Visible = True

            'Disable Cancel, Finish and Back buttons until the background task is complete.
            canCancel = False
            canFinish = False
            canGoBack = False

            'Refresh the Navigator update to disable the Cancel button.
            Navigator.SendInvalidateRequest(Me)
            ' Repaints before the thread starts so the visible progress bar and disabled buttons
            ' show at once.
            Me.Refresh()
            ' The thread is not joined, so StartCleanup returns immediately and completion is
            ' signalled only through the sink.
            Dim workerThread As New System.Threading.Thread(AddressOf RunCleanupWorker)
            workerThread.Start()
        Catch ex As Exception
            Dim innerMessage As String = String.Empty
            If ex.InnerException IsNot Nothing Then
                innerMessage = ResourceStrings.InnerExceptionPrefix() & ex.InnerException.Message
            End If
            MessageBox.Show(ex.Message & innerMessage, ResourceStrings.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Public Sub RunCleanupWorker()
        Try
            ' Both steps always run, tasks first. For example, if task removal returns False and
            ' profile removal returns True, the file deletion is skipped.
            Dim tasksCleaned As Boolean = CleanWorkerFolders()
            Dim profilesCleaned As Boolean = CleanStoredProfiles()

            If tasksCleaned And profilesCleaned Then
                DeleteCleanupFiles()
            End If
        Catch ex As Exception
            ' The Finally block still runs before this wrapped exception leaves the worker thread.
            Throw New ApplicationException(ResourceStrings.CleanupFailedMessage(), ex)
        Finally
            canFinish = True
            completionSink.ProcessCompleted()
        End Try
    End Sub

    Public Function CleanWorkerFolders() As Boolean
        Dim success As Boolean = True
        Dim taskName As String = String.Empty
        ' Runs when either option is set; the options page checks and locks the scheduled-task
        ' option whenever worker files are chosen.
        If settings.CleanupScheduledTasks = True Or settings.CleanupWorkerFiles = True Then
            Try
                OnProcessStatusUpdate(ResourceStrings.RemovingScheduledTasksStatus())
                ' The runner path must be set before the task queries below use it.
                Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = System.Windows.Forms.Application.StartupPath & ResourceStrings.TaskSettingsRelativePath()
                'Get the list of all directories inside the common data folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.CommonDataFolder()) Then
                    ' Each subfolder of the common data folder is treated as one scheduled task.
                    Dim commonApplicationDataFolderFiles() As String = System.IO.Directory.GetDirectories(Utilities.ApplicationPaths.CommonDataFolder())
                    For Each applicationFolder As String In commonApplicationDataFolderFiles
                        ' The task name is the text after the last separator; a path ending in a
                        ' separator followed by Alpha yields Alpha. With no separator, LastIndexOf
                        ' gives -1, so the whole path is used.
                        taskName = applicationFolder.Substring(applicationFolder.LastIndexOf(ResourceStrings.PathSeparator()) + 1)
                        Try
                            ' Only tasks that exist and are not running are deleted; a running
                            ' task is skipped without marking failure. And evaluates both checks.
                            If Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(taskName, True) = True And Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskRunning(taskName) = False Then
                                OnProcessStatusUpdate(String.Format(ResourceStrings.DeletingTaskStatusFormat(), taskName))
                                Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanScheduledTasksMethodName(), String.Format(ResourceStrings.DeletingTaskStatusFormat(), taskName))
                                Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.DeleteTask(taskName)
                            End If
                        Catch ex As Exception
                            ' A failure on one folder marks the result False but the loop
                            ' continues with the next folder.
                            success = False
                            Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanScheduledTasksMethodName(), taskName, ex.Message)
                        End Try
                    Next

                End If
            Catch ex As Exception
                ' Reached when something outside the per-folder loop fails, such as listing the
                ' directories.
                success = False
                Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanScheduledTasksMethodName(), ex.Message)
            End Try
        End If
        ' Returns True when neither option is set, so file deletion is not blocked by a skipped
        ' step.
        Return success
    End Function

    ''' <summary>
    ''' Clean up the profile files which are earlier saved using expert mode.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CleanStoredProfiles() As Boolean
        Dim success As Boolean = True
        If settings.CleanupStoredProfiles = True Then
            Try
                OnProcessStatusUpdate(ResourceStrings.RemovingProfilesStatus())
                ' Each profile returned is removed in its own Try, so one failure does not stop
                ' the rest.
                Dim allfiles() As String = Pelvera.DMS.ProfileManagerBase.GetProfiles(False)
                For Each file As String In allfiles
                    Try
                        OnProcessStatusUpdate(String.Format(ResourceStrings.DeletingProfileStatusFormat(), file))
                        Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanStoredProfilesMethodName(), String.Format(ResourceStrings.DeletingProfileLogFormat(), file))
                        Pelvera.DMS.ProfileManagerBase.RemoveProfile(file)
                    Catch ex As Exception
                        success = False
                        Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanStoredProfilesMethodName(), file, ex.Message)
                    End Try
                Next

            Catch ex As Exception
                success = False
                Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.CleanStoredProfilesMethodName(), ex.Message)
            Finally
            End Try
        End If
        ' Returns True when stored-profile cleanup was not requested.
        Return success
    End Function
    ''' <summary>
    ''' Delete all the files of the product from the disk.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteCleanupFiles()
        ' The folders are deleted in order inside one Try, so the first failure skips every later
        ' deletion; the failure is only logged and the caller gets no result.
        If settings.CleanupWorkerFiles = True Then
            Try
                OnProcessStatusUpdate(ResourceStrings.DeletingFilesStatus())
                'Common data folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.CommonDataFolder()) Then
                    ' Recursive delete removes the folder with all its subfolders and files.
                    System.IO.Directory.Delete(Utilities.ApplicationPaths.CommonDataFolder(), True)
                End If

                'Temp folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.TempFolder()) Then
                    System.IO.Directory.Delete(Utilities.ApplicationPaths.TempFolder(), True)
                End If

                'Crash dumps folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.CrashDumpsFolder()) Then
                    System.IO.Directory.Delete(Utilities.ApplicationPaths.CrashDumpsFolder(), True)
                End If

                'Setup carry files folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.SetupFilesFolder()) Then
                    System.IO.Directory.Delete(Utilities.ApplicationPaths.SetupFilesFolder(), True)
                End If

                'Cleanup log file folder.
                If System.IO.Directory.Exists(Utilities.ApplicationPaths.LogFolder()) Then
                    System.IO.Directory.Delete(Utilities.ApplicationPaths.LogFolder(), True)
                End If
                'Delete the product files in the installation folder.
                If System.IO.File.Exists(Utilities.ApplicationPaths.InstallationFolder() & ResourceStrings.ProductFileName()) Then
                    ' The file path is the installation folder joined directly to the resource
                    ' file name, so any separator must come from one of those two values.
                    System.IO.File.Delete(Utilities.ApplicationPaths.InstallationFolder() & ResourceStrings.ProductFileName())
                End If
                If System.IO.File.Exists(Utilities.ApplicationPaths.InstallationFolder() & ResourceStrings.ProductSecondaryFileName()) Then
                    System.IO.File.Delete(Utilities.ApplicationPaths.InstallationFolder() & ResourceStrings.ProductSecondaryFileName())
                End If
            Catch ex As Exception
                Logging.AppLogger.Instance.WriteToLog(ResourceStrings.CleanupLogSource(), ResourceStrings.DeleteCleanupFilesMethodName(), ex.Message)
            Finally
                ' Whether or not the deletions succeeded, the process working directory is moved
                ' to the user's desktop folder.
                Environment.CurrentDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            End Try
        End If
    End Sub

#Region " Process Status Update "
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on OnStatusUpdated attaches to whichever object is
    ''' assigned here.
    ''' </summary>
    Private WithEvents updatableObject As IProcessStatusUpdatable

    Public Event ProcessStatusUpdate(ByVal obj As Object, ByVal args As ProcessStatusEventArgs) Implements IProcessStatusUpdatable.ProcessStatusUpdate


    ''' <summary>
    ''' Both overloads raise the same event; only this one, without a percentage, is called in this
    ''' class.
    ''' </summary>
    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusEventArgs(statusText))
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusEventArgs(statusText, percentageCompleted))
    End Sub

    ''' <summary>
    ''' Raised synchronously by OnProcessStatusUpdate, so it runs on the thread that reported the
    ''' status.
    ''' </summary>
    Private Sub OnStatusUpdated(ByVal sender As Object, ByVal args As ProcessStatusEventArgs) Handles updatableObject.ProcessStatusUpdate
        CleanupProcessLabel.Text = args.StatusText
        CleanupProcessLabel.Refresh()
        ' ProgressBar throws if Value lies outside its Minimum and Maximum range.
        CleanupProgress.Value = args.PercentageCompleted
    End Sub
#End Region
End Class
End Namespace
