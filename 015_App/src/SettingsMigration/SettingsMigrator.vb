' Runs the product's usage evaluation at startup and migrates stored settings when the evaluator
' reports a new data location. StartTracking configures an evaluator and starts it with two shared
' callbacks. It then calls EvaluateUsage, which copies the evaluator's result, counters, interval
' settings, messages and version into ApplicationInfo and returns whether use is allowed.
' Copysettingscall points the data paths at a new folder and copies or moves the old folder's
' contents there through the recursive copysync, while OnUsageResult raises the shared
' isUsageExpired flag. When StartTracking finds that flag set, it reloads the evaluation timer,
' seeds it from values EvaluateUsage stored, saves it and starts it.
Imports System.IO
Imports System.Globalization

Imports Pelvera.Windows.Application.Usage
Imports App.Strings

Namespace SettingsMigration
Public Class SettingsMigrator

    ''' <summary>
    ''' Both delegates are kept in shared fields, so each StartTracking call passes the same
    ''' instances to StartEvaluation and they stay referenced while the type is loaded.
    ''' </summary>
    Private Shared settingsMigrationHandler As UsageEvaluator.SettingsMigrationCallback = AddressOf Copysettingscall
    Private Shared usageResultHandler As UsageEvaluator.UsageResultCallback = AddressOf OnUsageResult
    Private Shared strOldStorePath As String = String.Empty
    ''' <summary>
    ''' Set only by OnUsageResult for results 1, 3 or 5 and cleared only at the start of
    ''' StartTracking, so it reflects callbacks received since the latest StartTracking call.
    ''' </summary>
    Private Shared isUsageExpired As Boolean = False

    ''' <summary>
    ''' Any exception in setup, evaluation or timer handling is logged and shown in the same
    ''' initialization-failed message box. Nothing is rethrown, so callers cannot tell success from
    ''' failure.
    ''' </summary>
    Public Shared Sub StartTracking(ByVal r As System.Windows.Forms.Form, ByVal icon As System.Drawing.Bitmap, Optional ByVal IsDemo As Boolean = False)
        Dim uses As EvalTypeEnum
        Dim rr As UsageEvaluator = Nothing
        ' Reset before StartEvaluation so that a result delivered during an earlier call cannot
        ' trigger the timer block below.
        isUsageExpired = False
        Try
            rr = New UsageEvaluator
            If rr IsNot Nothing Then
                rr.SetLicenseFolder(ConfigHelpers.AppDataPaths.GetLicenseFolder())
                rr.SetProductName(ApplicationInfo.ProductName)
                rr.SetApplicationTitle(ApplicationInfo.ApplicationTitle)
                rr.SetProductCode(ApplicationInfo.ProductCode)
                rr.SetProductId(ApplicationInfo.ProductId)
                rr.Initialize(ApplicationInfo.GetApplicationTitle(), False)
                uses = ApplicationInfo.EvalType

                ' The shared handlers are the last two arguments, and they are the only way the
                ' evaluator reaches Copysettingscall and OnUsageResult.
                rr.StartEvaluation(r, IsDemo, icon, ConfigHelpers.AppDataPaths.GetComputerName(), ConfigHelpers.AppDataPaths.GetLicenseFolder(), ConfigHelpers.AppDataPaths.GetDataFolder(), StringTable.DecodeAt446Len14(), IsDemo, settingsMigrationHandler, usageResultHandler)
                ' Must run before the expiry block because it refreshes
                ' ApplicationInfo.EvaluationInMinutes, which that block reads. Its Boolean result
                ' is not used here.
                EvaluateUsage(False, False)
                If isUsageExpired Then
                    Dim leaveratio As Double = 0.0
                    Dim leftdays As Double = 0.0

                    Dim TimeLeft As Double = 0.0
                    Dim intervalratio As Double = 0.0

                    EvaluationTimer.Load()

                    leaveratio = ProductVersionInfo.GetLeaveRatio()

                    ' CDbl converts the string stored by EvaluateUsage, so "30" gives 30.0. An
                    ' empty or non-numeric value throws and lands in the catch, and the timer is
                    ' then never started.
                    intervalratio = CDbl(ApplicationInfo.EvaluationInMinutes)


                    ' A stored time left wins, and the timer's default applies only when none is
                    ' saved. Double.Parse and ToString both use the current culture, so a stored
                    ' "2.5" reads as 2.5 and is written back as "2.5".
                    If String.IsNullOrEmpty(EvaluationTimer.GetTimeLeft()) Then
                        leftdays = EvaluationTimer.GetDefaultTimeLeft()
                    Else
                        leftdays = Double.Parse(EvaluationTimer.GetTimeLeft())
                    End If

                    EvaluationTimer.SetInterval(intervalratio.ToString())
                    EvaluationTimer.SetTimeLeft(leftdays.ToString())
                    ' Values are saved before Start, so the persisted interval and time left match
                    ' what the running timer begins with.
                    EvaluationTimer.Save()
                    EvaluationTimer.Start()
                End If

                rr = Nothing
            Else
                MessageBox.Show(StringTable.InitializationFailedMessage(), ApplicationInfo.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt77782Len16(), StringTable.LogSourceStartTracking(), ex.Message)
            MessageBox.Show(StringTable.InitializationFailedMessage(), ApplicationInfo.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills ApplicationInfo from a freshly configured evaluator and returns whether use is
    ''' allowed. With updaterefrence True it reuses the last stored result instead of running a new
    ''' evaluation. On an exception it shows the failure message and returns whatever result had
    ''' reached, which is False if the failure came before the EvalType check.
    ''' </summary>
    Public Shared Function EvaluateUsage(Optional ByVal updaterefrence As Boolean = False, Optional ByVal IsProductInstalled As Boolean = True) As Boolean
        Dim result As Boolean = False
        Dim count As Integer
        Dim value As Integer
        Dim rr As UsageEvaluator = Nothing
        Try
            rr = New UsageEvaluator
            If rr IsNot Nothing Then

                rr.SetLicenseFolder(ConfigHelpers.AppDataPaths.GetLicenseFolder())
                rr.SetProductName(ApplicationInfo.ProductName)
                rr.SetApplicationTitle(ApplicationInfo.ApplicationTitle)
                rr.SetProductCode(ApplicationInfo.ProductCode)
                rr.SetProductId(ApplicationInfo.ProductId)
                rr.Initialize(ApplicationInfo.GetApplicationTitle(), False)
                If updaterefrence Then
                    count = rr.GetLastEvaluationResult()

                    ' A last result of 0 falls back to the EvalType already in ApplicationInfo, so
                    ' a last result of 0 with a current EvalType of 2 keeps 2.
                    If count = 0 Then
                        count = ApplicationInfo.EvalType
                    End If

                Else
                    ' The installed flag becomes a Short: True passes 0 and False passes 1.
                    count = rr.GetEvaluationResult(ApplicationInfo.ApplicationTitle, ApplicationInfo.ProductCode, CShort(IIf(IsProductInstalled, 0, 1)))
                End If


                ' The count chosen above is always written back, so later readers of EvalType see
                ' this evaluation's value.
                ApplicationInfo.EvalType = count
                ApplicationInfo.Counter = rr.GetCounter()
                ApplicationInfo.IsFirstTimeUseExpired = rr.IsFirstTimeUseExpired()

                ' The result depends on EvalType. A value of 0 gives False, 1 or 3 give True
                ' unless first-time use has expired, and every other value gives True. For
                ' example, EvalType 3 with expired first use returns False, and EvalType 2 returns
                ' True.
                If ApplicationInfo.EvalType = 0 Then
                    result = False
                ElseIf ApplicationInfo.EvalType = 1 Or ApplicationInfo.EvalType = 3 Then
                    If rr.IsFirstTimeUseExpired() Then
                        result = False
                    Else
                        result = True
                    End If
                Else
                    result = True
                End If


                'Timer specific code
                ApplicationInfo.leastinterval = rr.GetLeastInterval()
                ApplicationInfo.adjustedinterval = rr.GetAdjustedInterval()
                ApplicationInfo.WaitingCallbackinterval = rr.GetWaitingCallbackInterval()
                ApplicationInfo.TimerReference = rr.GetTimerReference()
                ApplicationInfo.TimingCallback = rr.GetTimingCallback()
                ApplicationInfo.EvaluationInMinutes = CStr(rr.GetEvaluationMinutes())

                ' value is 1 when the least interval matches either unit name from the string
                ' table, ignoring case, and 0 otherwise. A value of 1 selects the evaluator's
                ' interval text and 0 selects the default text.
                If Not String.Equals(rr.GetLeastInterval(), StringTable.IntervalUnitName1(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(rr.GetLeastInterval(), StringTable.IntervalUnitName2(), StringComparison.InvariantCultureIgnoreCase) Then
                    value = 0
                Else
                    value = 1
                End If

                ApplicationInfo.EvaluationinMinutesText = IIf(value <> 0, rr.GetIntervalText(), rr.GetDefaultIntervalText())

                ' Both success messages are built from the evaluation minutes on every call, so
                ' they always reflect the latest evaluation.
                ApplicationInfo.GourceUpdateSuccess = StringTable.UpdateSuccessPrefix() & rr.GetEvaluationMinutes() & StringTable.UpdateSuccessMiddle() & ApplicationInfo.ProductName & StringTable.DecodeAt184Len2()
                ApplicationInfo.LeastIntervalSuccess = StringTable.IntervalSuccessPrefix() & ApplicationInfo.EvaluationinMinutesText & StringTable.IntervalSuccessMiddle() & rr.GetEvaluationMinutes() & StringTable.IntervalSuccessSuffix()
                ApplicationInfo.EnableSignaling = rr.IsSignalingEnabled()
                ' Empty titles from the evaluator fall back to string-table defaults, while the
                ' error message itself is copied as is, even when empty.
                ApplicationInfo.ErrorDescriptionTitle = IIf(String.IsNullOrEmpty(rr.GetErrorDescriptionTitle()), StringTable.DefaultErrorDescriptionTitle(), rr.GetErrorDescriptionTitle())
                ApplicationInfo.ErrorDescriptionMessage = rr.GetErrorDescriptionMessage()
                ApplicationInfo.FailedToStartDSTitle = IIf(String.IsNullOrEmpty(rr.GetFailedToStartDSTitle()), StringTable.DefaultFailedToStartTitle(), rr.GetFailedToStartDSTitle())

                ' Version parsing has its own handler, so a bad version does not discard the
                ' values already stored above. An empty version stores -1.0, "1.5" parses with the
                ' invariant culture to 1.5, and an unparseable value stores 0.5 and is logged.
                Try
                    If String.IsNullOrEmpty(rr.GetProductVersion()) Then
                        ProductVersionInfo.SetCurrentVersion(-1.0)
                    Else
                        ProductVersionInfo.SetCurrentVersion(Convert.ToDouble(rr.GetProductVersion(), CultureInfo.InvariantCulture))
                    End If
                Catch ex As Exception
                    ProductVersionInfo.SetCurrentVersion(0.5)
                    Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceEvaluateUsage(), ex.Message)
                End Try
                rr = Nothing
            Else
                MessageBox.Show(StringTable.InitializationFailedMessage(), ApplicationInfo.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(StringTable.InitializationFailedMessage(), ApplicationInfo.GetApplicationTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Receives the old settings folder and the new user data path from the evaluator. It repoints
    ''' the data paths at targetpath, then copies or moves the old folder's contents into the new
    ''' data folder when the checks pass. Errors are shown in a warning and logged, not rethrown.
    ''' </summary>
    Private Shared Sub Copysettingscall(ByVal path As String, ByVal targetpath As String)
        Dim currentdirectory As DirectoryInfo
        Dim istargetsubdir As Boolean
        Dim sourcedirectory As DirectoryInfo
        Dim settingscopydialog As App.ImportOptions.SettingsCopierDialog
        Dim movesettingsorcreatecopy As Boolean
        Try
            ' The new path is stored before Reload so that every folder read afterwards, including
            ' the data and error log folders, comes from the new location.
            ConfigHelpers.StoreSettings.Current.CommonUserDataPath = targetpath
            ConfigHelpers.StoreSettings.SetLogOptions()
            ConfigHelpers.AppDataPaths.Reload()
            If Not Directory.Exists(ConfigHelpers.AppDataPaths.GetDataFolder()) Then

                Directory.CreateDirectory(ConfigHelpers.AppDataPaths.GetDataFolder())
            End If

            ' The process working directory follows the new data folder.
            Environment.CurrentDirectory = ConfigHelpers.AppDataPaths.GetDataFolder()
            currentdirectory = New DirectoryInfo(ConfigHelpers.AppDataPaths.GetDataFolder())
            sourcedirectory = New DirectoryInfo(path)
            ' True when the data folder path begins with the source path plus a string-table
            ' suffix. Copying in that case would put the target inside the tree being enumerated,
            ' so the copy is skipped.
            istargetsubdir = currentdirectory.FullName.StartsWith(sourcedirectory.FullName & StringTable.DecodeAt8050Len2(), StringComparison.InvariantCultureIgnoreCase)
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopySettings(), StringTable.SourceFolderLogText(), sourcedirectory.FullName)
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopySettings(), StringTable.TargetFolderLogText(), currentdirectory.FullName)
            ' Copying happens only when all three conditions hold: source and target differ
            ' ignoring case, the source path ends with the settings folder suffix, and the target
            ' is not under the source. Otherwise only a log line is written.
            If String.Compare(sourcedirectory.FullName, currentdirectory.FullName, StringComparison.InvariantCultureIgnoreCase) <> 0 AndAlso path.EndsWith(StringTable.SettingsFolderSuffix(), StringComparison.InvariantCultureIgnoreCase) AndAlso Not istargetsubdir Then

                ' When another client process is running, or the check fails, the user can only
                ' agree to a copy. Moving is offered only through the dialog when no other
                ' instance is found.
                If IsOtherInstanceRunning() Then
                    If MessageBox.Show(StringTable.CopyWhileRunningQuestion(), StringTable.CopySettingsCaption(), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        strOldStorePath = sourcedirectory.FullName
                        copysync(sourcedirectory, currentdirectory)
                    End If
                Else
                    settingscopydialog = New App.ImportOptions.SettingsCopierDialog
                    If settingscopydialog.ShowDialog() = DialogResult.OK Then
                        ' Only the MoveSettings choice moves files, and any other confirmation
                        ' copies them. Cancelling the dialog leaves both folders untouched.
                        movesettingsorcreatecopy = settingscopydialog.SettingsCopierConfirmationDialogResult = Pelvera.SPListX.UIManagement.SettingsCopierConfirmationType.MoveSettings
                        strOldStorePath = sourcedirectory.FullName
                        copysync(sourcedirectory, currentdirectory, movesettingsorcreatecopy)
                    End If
                End If
            Else
                Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopySettings(), StringTable.CopyNotNeededLogText())
            End If
            ' Reached whether or not a copy ran, and points the error log at the folder under the
            ' new data path.
            ErrorLogPath(ConfigHelpers.AppDataPaths.GetErrorLogFolder())
        Catch ex As Exception
            MessageBox.Show(StringTable.CopySettingsFailedMessage() & ex.Message, ApplicationInfo.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopySettings(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Any result other than 1, 3 or 5 leaves isUsageExpired as it was, so this handler never
    ''' clears the flag.
    ''' </summary>
    Private Shared Sub OnUsageResult(ByVal uses As UsageEvaluator.CReturn)
        Try
            Dim evalType As EvalTypeEnum = uses
            Select Case evalType
                Case 1, 3, 5
                    isUsageExpired = True
                    Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceUsageResult(), StringTable.UsageExpiredLogText())
            End Select
        Catch ex As Exception
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceUsageResult(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively copies, or with cut moves, the files and subfolders of selectedpath into
    ''' currentdir. Each file or subfolder failure is logged and skipped, so one bad item does not
    ''' stop the rest. CopyTo and MoveTo are called without overwrite, so a file that already exists
    ''' in the target fails, is logged, and its source stays in place.
    ''' </summary>
    Private Shared Sub copysync(ByVal selectedpath As DirectoryInfo, ByVal currentdir As DirectoryInfo, Optional ByVal cut As Boolean = False)
        Try
            If cut Then
                For Each srcfiles As FileInfo In selectedpath.GetFiles()
                    Try
                        srcfiles.MoveTo(Path.Combine(currentdir.FullName, srcfiles.Name))
                    Catch ex As Exception
                        Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.MoveFileFailedLogText(), srcfiles.FullName, currentdir.FullName, ex.Message)
                    End Try
                Next
            Else
                For Each srcfiles As FileInfo In selectedpath.GetFiles()
                    Try
                        srcfiles.CopyTo(Path.Combine(currentdir.FullName, srcfiles.Name))
                    Catch ex As Exception
                        Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.CopyFileFailedLogText(), srcfiles.FullName, currentdir.FullName, ex.Message)
                    End Try
                Next
            End If

            For Each subsrc As DirectoryInfo In selectedpath.GetDirectories()
                Try
                    ' CreateSubdirectory returns the folder if it already exists, so merging into
                    ' a partly filled target works. cut is passed down so the whole tree uses one
                    ' mode.
                    copysync(subsrc, currentdir.CreateSubdirectory(subsrc.Name), cut)
                Catch ex As Exception
                    Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.CopyFolderFailedLogText(), subsrc.FullName, currentdir.FullName)
                End Try
            Next

            ' A moved folder is deleted only when it holds no files and no subfolders. Children
            ' are handled first, so a fully successful move removes the tree from the bottom up.
            ' If A holds file f and subfolder B holds g, B is deleted after g moves, then A after
            ' f. If g fails to move, B stays, and A is kept and logged as still having subfolders.
            If cut Then
                Try
                    Dim folders() As String = Directory.GetDirectories(selectedpath.FullName)

                    If folders.Length = 0 Then
                        Dim files() As String = Directory.GetFiles(selectedpath.FullName)
                        If files.Length = 0 Then
                            selectedpath.Delete()
                        Else
                            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.DeleteFolderLogText(), selectedpath.FullName, StringTable.FolderHasFilesText())
                        End If

                    Else
                        Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.DeleteFolderLogText(), selectedpath.FullName, StringTable.FolderHasSubfoldersText())
                    End If
                Catch ex As Exception
                    Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), StringTable.DeleteFolderLogText(), selectedpath.FullName, currentdir.FullName, ex.Message)
                End Try
            End If
        Catch ex As Exception
            ' Reached for failures outside the per-item handlers, such as listing the files of
            ' selectedpath. The user is warned and both folders are logged.
            MessageBox.Show(StringTable.CopyFolderFailedMessage() & ex.Message, ApplicationInfo.ApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceCopyFolder(), selectedpath.FullName, currentdir.FullName, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True if a process exists under either client process name from the string table. Any
    ''' exception also returns True, so a failed check is treated as a running instance.
    ''' </summary>
    Public Shared Function IsOtherInstanceRunning() As Boolean
        Dim isLstxClientRunning As Boolean = False
        Dim gourceProcess() As Process = Nothing
        Try

            gourceProcess = System.Diagnostics.Process.GetProcessesByName(StringTable.ClientProcessName())

            If Not gourceProcess Is Nothing AndAlso gourceProcess.Length > 0 Then
                isLstxClientRunning = True
                ' Exit Try skips the second lookup once the first name matches.
                Exit Try
            End If

            gourceProcess = Nothing
            gourceProcess = System.Diagnostics.Process.GetProcessesByName(StringTable.AlternateClientProcessName())

            If Not gourceProcess Is Nothing AndAlso gourceProcess.Length > 0 Then
                isLstxClientRunning = True

            End If
        Catch ex As InvalidOperationException
            isLstxClientRunning = True
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceInstanceCheck(), ex.Message)
        Catch ex As Exception
            isLstxClientRunning = True
            Logging.ErrorLogger.GetInstance().WriteToLog(StringTable.LogCategory(), StringTable.LogSourceInstanceCheck(), ex.Message)
        End Try
        Return isLstxClientRunning
    End Function

    ''' <summary>
    ''' Points the shared logger at path and turns on its signaling. Any exception is ignored, so a
    ''' logger failure here never reaches the handler in Copysettingscall.
    ''' </summary>
    Private Shared Sub ErrorLogPath(path As String)
        Try
            Logging.ErrorLogger.GetInstance().ErrorLogPath = path
            Logging.ErrorLogger.GetInstance().EnableSignaling = True

        Catch ex As Exception

        End Try
    End Sub
End Class
End Namespace
