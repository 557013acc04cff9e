' Starts one run of a saved task. It checks the license and environment, reads the task name and
' credential options from the command line, and loads the task's site settings. It then resolves
' source and destination credentials and shows a progress form that does the work. Main drives
' everything through module-level fields: GetTaskNameFromArguments and LoadTaskSettings fill them
' first and the credential branches fill them next, so those calls must come before the branches
' read them. RecordTaskHistory keeps one history row per task name and start time, updated as the
' run proceeds, and ArchiveHistory removes the running entry when a user cancels a login prompt.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model

Module AppBootstrap

    ''' <summary>
    ''' Set only by the first unflagged command-line argument; together with StartTime it keys the
    ''' history row.
    ''' </summary>
    Friend TaskName As String
    ''' <summary>
    ''' Filled from the task's settings by LoadTaskSettings; an empty value after loading makes
    ''' argument parsing report failure, and a leading marker character is stripped off and turns on
    ''' verbose logging.
    ''' </summary>
    Friend TaskKind As String
    Friend RetryParentNode As String
    ''' <summary>
    ''' Captured once at the top of Main and never changed, so every RecordTaskHistory call in a run
    ''' finds and updates the same row, and ArchiveHistory removes that same entry.
    ''' </summary>
    Friend StartTime As DateTime
    Friend LastRunTime As DateTime
    ''' <summary>
    ''' Per-run folder built from the history log path, task name and start time; the run's log file
    ''' and task history file both live under it.
    ''' </summary>
    Friend OutputFolder As String
    Friend ReservedText As String
    ''' <summary>
    ''' Holds either the exception message from a failed CheckPath or the latest status passed to
    ''' RecordTaskHistory, whichever was set last.
    ''' </summary>
    Friend LastError As String
    ''' <summary>
    ''' Host-path argument given before any scoping switch; it is the last file-based credential
    ''' fallback for both source and destination.
    ''' </summary>
    Friend DefaultStsUserName As String
    ''' <summary>
    ''' User argument given before any scoping switch; in each precedence chain it is applied to
    ''' both sides, and it pairs with SourcePasswordOverride.
    ''' </summary>
    Friend SourceUserOverride As String
    Friend SourcePasswordOverride As String
    ''' <summary>
    ''' Host-path argument given after the source-scoping switch; it names a credential file for the
    ''' source side only.
    ''' </summary>
    Friend StsUserName As String
    Friend SourceUserName As String
    Friend SourcePassword As String
    Friend SourceCredentials As ICredentials
    ''' <summary>
    ''' Host-path argument given after the destination-scoping switch; it names a credential file
    ''' for the destination side only.
    ''' </summary>
    Friend TargetStsUserName As String
    Friend DestinationUserName As String
    Friend DestinationPassword As String
    Friend DestinationCredentials As ICredentials
    ''' <summary>
    ''' Becomes True when a user argument follows the source-scoping switch, which gives
    ''' SourceUserName and SourcePassword top priority for the source side.
    ''' </summary>
    Friend UseSourceUserOverride As Boolean = False
    Friend SourceProvider As StsProvider = StsProvider.None
    Friend DestinationProvider As StsProvider = StsProvider.None
    Friend SourceUrl As String = String.Empty
    Friend DestinationUrl As String = String.Empty
    ''' <summary>
    ''' Becomes True when a user argument follows the destination-scoping switch, giving
    ''' DestinationUserName and DestinationPassword top priority for the destination side.
    ''' </summary>
    Friend UseDestinationUserOverride As Boolean = False
    Friend SourceAuthMode As SPAuthenticationMode
    Friend DestinationAuthMode As SPAuthenticationMode
    ''' <summary>
    ''' Cleared by a command-line switch and again ANDed with Environment.UserInteractive in Main,
    ''' so a session without a desktop is always treated as non-interactive.
    ''' </summary>
    Friend IsInteractive As Boolean = True
    ''' <summary>
    ''' Row in the task history table for this run, found or added by RecordTaskHistory.
    ''' </summary>
    Friend TaskHistoryRow As DataRow = Nothing
    ''' <summary>
    ''' Set only when the OS scheduler reports this task as existing and currently running.
    ''' </summary>
    Friend IsScheduledRun As Boolean = False
    Friend SingleInstanceGate As New Semaphore(1, 1, StringTable.SemaphoreNameText())
    Friend IsVerbose As Boolean = False
    Friend ReservedLabel As String = ""
    ''' <summary>
    ''' Logger created by SetLogger; Main points its ErrorLogPath first at the run's log file and
    ''' back at the error log at exit, and closes it in the Finally block.
    ''' </summary>
    Private _Logger As IErrorLogWriter

    <STAThread()> _
    Public Sub Main()
        Dim userName As String = Nothing
        Dim domain As String = Nothing
        StartTime = DateTime.Now
        ' Makes relative paths resolve against the executable's folder rather than whatever folder
        ' launched the process.
        Environment.CurrentDirectory = Application.StartupPath
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException
        ' Lets code running on other threads touch controls without the cross-thread check raising
        ' an exception.
        Control.CheckForIllegalCrossThreadCalls = False
        Application.EnableVisualStyles()

        If Not LicenseValidator.Validate(AppInfo.ProductName) Then
            Return
        End If

        AppEnvironment.CreateDirectoryIfNotExists(SettingsStore.GetTemporaryPath() & StringTable.TempFolderText())

        ' Must run before SetLogger, because the logger copies the product name, long name and
        ' version from AppInfo at creation.
        SetTaskHost()

        ' Main ends at once, before any logger exists, whenever the settings store reports a
        ' non-empty task log file path.
        If Not String.IsNullOrEmpty(SettingsStore.GetTaskLogFilePath()) Then
            Return
        End If

        ' The logger has to exist before argument parsing, because the failure branch just below
        ' writes through _Logger.
        If Not SetLogger() Then
            Return
        End If

        Dim HeaderRows As ArrayList
        Dim TaskNeedsToBerun As Boolean
        Dim prxSettings As HttpProxySettings

        ' Parsing also loads the task's settings, so on success TaskKind, providers, URLs and
        ' authentication modes are all filled and TaskKind is not empty.
        If Not GetTaskNameFromArguments() Then
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.MainLogText(), IIf(Not (TaskName Is Nothing), TaskName, StringTable.NullValueText()), IIf(Not (SourceUserName Is Nothing), SourceUserName, StringTable.NullValueText()), StringTable.InteractivePrefixText() & CStr(IsInteractive), StringTable.ExitMarkerText())
            Return
        End If

        ' Connectivity is checked first and the environment readiness check runs only when it
        ' passes; each failure is logged with its own message before exiting.
        If ConnectivityChecker.IsReachable(False, False) Then
            If Not AppEnvironment.IsReady() Then
                _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.MainLogText(), StringTable.CheckFailedText())
                Return
            End If
        Else
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.MainLogText(), StringTable.UnavailableText())
            Return
        End If

        _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.InfoLogText(), AppInfo.IsRestricted.ToString())
        If AppInfo.IsRestricted Then
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.InfoLogText(), StringTable.UnavailableText())
            Return
        End If

        ' StartTime is passed as a format argument, so the folder name changes with every run of
        ' the same task.
        OutputFolder = String.Format(StringTable.OutputFolderFormatText(), SettingsStore.GetTaskHistoryLogPath(), TaskName, StartTime)

        HeaderRows = New ArrayList
        HeaderRows.Add(New LogHeader(StringTable.HeaderNameText(), TaskName))
        HeaderRows.Add(New LogHeader(StringTable.HeaderUrlText(), TaskKind.ToString()))
        ' The header list stays attached to the logger until the Finally block clears LogHeaders;
        ' setting HeaderRows to Nothing later only drops this local reference.
        _Logger.LogHeaders = HeaderRows
        Try
            TaskNeedsToBerun = False
            ' Redirects the logger to the run's own log file; if the setter throws, the Else
            ' branch records a not-scheduled status with the exception message kept in LastError.
            If CheckPath(OutputFolder & StringTable.LogFileSuffixText()) Then
                HeaderRows = Nothing
                _Logger.EnableSignaling = False
                ' First history write, which adds the row keyed by task name and StartTime; every
                ' later call in this run updates that same row.
                RecordTaskHistory(StringTable.RunningStatusText(), False)
                ServicePointManager.ServerCertificateValidationCallback = AddressOf SettingsStore.ValidateServerCertificate

                Try
                    ' Uses a saved proxy definition when both the proxy folder and its file exist.
                    ' Otherwise, or if reading the file throws, it keeps the default proxy and
                    ' gives it the process's default network credentials.
                    If Directory.Exists(SettingsStore.GetProxyFolder()) AndAlso File.Exists(SettingsStore.GetProxyFolder() & StringTable.ProxyFileText()) Then
                        prxSettings = SettingsDeserializer(Of HttpProxySettings).Deserialize(SettingsStore.GetProxyFolder() & StringTable.ProxyFileText())
                        WebRequest.DefaultWebProxy = prxSettings.GetWebProxy()
                    Else
                        WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultNetworkCredentials
                    End If
                Catch ex As Exception
                    LoggerFactory.GetLogger().WriteToLog(StringTable.ProxyLogText(), StringTable.ProxyErrorText(), ex.Message)
                    WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultNetworkCredentials
                End Try

                Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & StringTable.ScheduleFileText()
                ' A task that the OS scheduler reports as running is treated as a scheduled run.
                ' Both sides then use the process identity, so no prompt or argument-based
                ' credential is used.
                If Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskExists(TaskName, True) AndAlso Pelvera.Windows.Application.Schedule.ScheduleTaskSettings.IsTaskRunning(TaskName) Then
                    TaskNeedsToBerun = True
                    IsScheduledRun = True
                    SourceUserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
                    SourceCredentials = CredentialCache.DefaultCredentials
                    DestinationUserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
                    DestinationCredentials = CredentialCache.DefaultCredentials
                    RecordTaskHistory(StringTable.RunningStatusText(), False)
                Else
                    ' From here on, the non-interactive path builds credentials from arguments
                    ' alone and the interactive path shows prompts.
                    IsInteractive = IsInteractive And Environment.UserInteractive
                    If Not IsInteractive Then
                        TaskNeedsToBerun = True
                        ' Source precedence: source-scoped user and password, then the shared
                        ' override user and password, then the source credential file, then the
                        ' shared credential file, then the process's default credentials. A user
                        ' name that SplitUserName cannot split is logged and cancels the run.
                        If UseSourceUserOverride Then
                            If SettingsStore.SplitUserName(SourceUserName, userName, domain) Then
                                SourceCredentials = New NetworkCredential(userName, SourcePassword, domain)
                            Else
                                LoggerFactory.GetLogger().WriteToLog(StringTable.CredentialLogText(), StringTable.MainLogText(), StringTable.InvalidUserText(), SourceUserName)
                                TaskNeedsToBerun = False
                            End If
                        ElseIf SourceUserOverride <> String.Empty Then
                            If SettingsStore.SplitUserName(SourceUserOverride, userName, domain) Then
                                SourceCredentials = New NetworkCredential(userName, SourcePasswordOverride, domain)
                            Else
                                LoggerFactory.GetLogger().WriteToLog(StringTable.CredentialLogText(), StringTable.MainLogText(), StringTable.InvalidUserText(), SourceUserName)
                                TaskNeedsToBerun = False
                            End If
                        ElseIf StsUserName <> String.Empty Then
                            SourceCredentials = CredentialFactory.GetCredentialsFromFile(StsUserName)
                        ElseIf DefaultStsUserName <> String.Empty Then
                            SourceCredentials = CredentialFactory.GetCredentialsFromFile(DefaultStsUserName)
                        Else
                            SourceCredentials = CredentialCache.DefaultCredentials
                        End If

                        ' Destination follows the same order, using destination-scoped values, the
                        ' shared override, the target credential file, the shared credential file,
                        ' then default credentials; once any split has failed, the run stays
                        ' cancelled.
                        If UseDestinationUserOverride Then
                            If SettingsStore.SplitUserName(DestinationUserName, userName, domain) Then
                                DestinationCredentials = New NetworkCredential(userName, DestinationPassword, domain)
                            Else
                                LoggerFactory.GetLogger().WriteToLog(StringTable.CredentialLogText(), StringTable.MainLogText(), StringTable.InvalidUserText(), DestinationUserName)
                                TaskNeedsToBerun = False
                            End If
                        ElseIf SourceUserOverride <> String.Empty Then
                            If SettingsStore.SplitUserName(SourceUserOverride, userName, domain) Then
                                DestinationCredentials = New NetworkCredential(userName, SourcePasswordOverride, domain)
                            Else
                                LoggerFactory.GetLogger().WriteToLog(StringTable.CredentialLogText(), StringTable.MainLogText(), StringTable.InvalidUserText(), DestinationUserName)
                                TaskNeedsToBerun = False
                            End If
                        ElseIf TargetStsUserName <> String.Empty Then
                            DestinationCredentials = CredentialFactory.GetCredentialsFromFile(TargetStsUserName)
                        ElseIf DefaultStsUserName <> String.Empty Then
                            DestinationCredentials = CredentialFactory.GetCredentialsFromFile(DefaultStsUserName)
                        Else
                            DestinationCredentials = CredentialCache.DefaultCredentials
                        End If
                    Else
                        ' When either site uses the ADFS provider, password forms and the STS
                        ' dialog replace the combined login form. The ADFS side is asked first,
                        ' and the other side is asked only if the first prompt was accepted.
                        If SourceProvider = StsProvider.ADFS OrElse DestinationProvider = StsProvider.ADFS Then
                            Using stsDialog As New CredentialDialog
                                If SourceProvider = StsProvider.ADFS Then
                                    Using passwordDialog As New PasswordForm(SourceUrl)
                                        passwordDialog.SetCaption(StringTable.PasswordTitleText())
                                        passwordDialog.SetDescription(StringTable.SourcePasswordText())
                                        ' On cancel, TaskNeedsToBerun is still False from its
                                        ' initialization before the branches, so archiving the
                                        ' history is all that is needed.
                                        If passwordDialog.ShowDialog() = DialogResult.OK Then
                                            TaskNeedsToBerun = True
                                            RecordTaskHistory(StringTable.RunningStatusText(), False)
                                        Else
                                            ArchiveHistory()
                                        End If
                                    End Using
                                    ' The destination and source URLs are passed in the opposite
                                    ' order to the destination-only branch below, along with a
                                    ' False flag instead of True.
                                    stsDialog.CreateSTSCredentialFile(TaskName, TaskKind, DestinationUrl, SourceUrl, False)
                                    ' The user name prefilled in the dialog follows the same
                                    ' precedence as the non-interactive destination chain, with
                                    ' the current domain user as the last choice.
                                    If UseDestinationUserOverride Then
                                        stsDialog.UserName = DestinationUserName
                                    ElseIf SourceUserOverride <> String.Empty Then
                                        stsDialog.UserName = SourceUserOverride
                                    ElseIf TargetStsUserName <> String.Empty Then
                                        stsDialog.UserName = TargetStsUserName
                                    Else
                                        stsDialog.UserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
                                    End If
                                    stsDialog.SetAuthenticationMode(DestinationAuthMode)
                                    If TaskNeedsToBerun Then
                                        ' With both sides on ADFS, both credential fields become
                                        ' the process's default credentials and both user names
                                        ' are blanked, and then a second password form is shown
                                        ' for the destination URL.
                                        If DestinationProvider = StsProvider.ADFS Then
                                            TaskNeedsToBerun = True
                                            SourceCredentials = CredentialCache.DefaultCredentials
                                            SourceUserName = StringTable.BlankUserText()
                                            DestinationUserName = StringTable.BlankUserText()
                                            DestinationCredentials = CredentialCache.DefaultCredentials
                                            Using passwordDialog As New PasswordForm(DestinationUrl)
                                                passwordDialog.SetCaption(StringTable.PasswordTitleText())
                                                passwordDialog.SetDescription(StringTable.DestinationPasswordText())
                                                If passwordDialog.ShowDialog() = DialogResult.OK Then
                                                    TaskNeedsToBerun = True
                                                    RecordTaskHistory(StringTable.RunningStatusText(), False)
                                                Else
                                                    TaskNeedsToBerun = False
                                                    ArchiveHistory()
                                                End If
                                            End Using
                                        ElseIf stsDialog.ShowDialog() = DialogResult.OK Then
                                            TaskNeedsToBerun = True
                                            DestinationCredentials = stsDialog.Credentials
                                            SourceUserName = StringTable.BlankUserText()
                                            DestinationUserName = stsDialog.UserName
                                            DestinationAuthMode = stsDialog.GetAuthenticationMode()
                                            RecordTaskHistory(StringTable.RunningStatusText(), False)
                                        Else
                                            TaskNeedsToBerun = False
                                            ArchiveHistory()
                                        End If
                                    End If
                                ElseIf DestinationProvider = StsProvider.ADFS Then
                                    ' Destination-only ADFS: the STS dialog collects source
                                    ' credentials first, and the destination password form is
                                    ' shown only if that dialog was accepted.
                                    stsDialog.CreateSTSCredentialFile(TaskName, TaskKind, SourceUrl, DestinationUrl, True)
                                    ' Prefill follows the non-interactive source precedence:
                                    ' source-scoped user, shared override, source credential file
                                    ' name, then the current domain user.
                                    If UseSourceUserOverride Then
                                        stsDialog.UserName = SourceUserName
                                    ElseIf SourceUserOverride <> String.Empty Then
                                        stsDialog.UserName = SourceUserOverride
                                    ElseIf StsUserName <> String.Empty Then
                                        stsDialog.UserName = StsUserName
                                    Else
                                        stsDialog.UserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
                                    End If
                                    stsDialog.SetAuthenticationMode(SourceAuthMode)
                                    If stsDialog.ShowDialog() = DialogResult.OK Then
                                        TaskNeedsToBerun = True
                                        SourceCredentials = stsDialog.Credentials
                                        SourceUserName = stsDialog.UserName
                                        SourceAuthMode = stsDialog.GetAuthenticationMode()
                                        DestinationUserName = StringTable.BlankUserText()
                                        RecordTaskHistory(StringTable.RunningStatusText(), False)
                                    Else
                                        TaskNeedsToBerun = False
                                        ArchiveHistory()
                                    End If
                                    If TaskNeedsToBerun Then
                                        Using passwordDialog As New PasswordForm(DestinationUrl)
                                            passwordDialog.SetCaption(StringTable.PasswordTitleText())
                                            passwordDialog.SetDescription(StringTable.DestinationPasswordText())
                                            If passwordDialog.ShowDialog() = DialogResult.OK Then
                                                TaskNeedsToBerun = True
                                                RecordTaskHistory(StringTable.RunningStatusText(), False)
                                            Else
                                                TaskNeedsToBerun = False
                                                ArchiveHistory()
                                            End If
                                        End Using
                                    End If
                                End If
                            End Using
                        Else
                            ' Neither side uses ADFS, so one combined form is prefilled with both
                            ' URLs, user names and authentication modes, using the same
                            ' precedences as above.
                            Dim loginForm As New ProviderLoginForm(SourceProvider, DestinationProvider)
                            loginForm.SetTaskName(TaskName)
                            loginForm.SetUrls(SourceUrl, DestinationUrl)

                            If UseSourceUserOverride Then
                                loginForm.SetSourceUserName(SourceUserName)
                            ElseIf SourceUserOverride <> String.Empty Then
                                loginForm.SetSourceUserName(SourceUserOverride)
                            ElseIf StsUserName <> String.Empty Then
                                loginForm.SetSourceUserName(StsUserName)
                            Else
                                loginForm.SetSourceUserName(Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName)
                            End If

                            If UseDestinationUserOverride Then
                                loginForm.SetDestinationUserName(DestinationUserName)
                            ElseIf SourceUserOverride <> String.Empty Then
                                loginForm.SetDestinationUserName(SourceUserOverride)
                            ElseIf TargetStsUserName <> String.Empty Then
                                loginForm.SetDestinationUserName(TargetStsUserName)
                            Else
                                loginForm.SetDestinationUserName(Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName)
                            End If

                            loginForm.SetDestinationAuthMode(DestinationAuthMode)
                            loginForm.SetSourceAuthMode(SourceAuthMode)

                            ' For task kinds that contain this marker, the dialog is never shown.
                            ' Only the prefilled user names are taken, the credential fields keep
                            ' their earlier values, and no further history update is written, so
                            ' the row keeps the names written at the first write.
                            If TaskKind.Contains(StringTable.TextAt852Len8()) Then
                                TaskNeedsToBerun = True
                                SourceUserName = loginForm.GetSourceUserName()
                                DestinationUserName = loginForm.GetDestinationUserName()
                            ElseIf loginForm.ShowDialog() = DialogResult.OK Then
                                TaskNeedsToBerun = True
                                SourceCredentials = loginForm.GetSourceCredentials()
                                DestinationCredentials = loginForm.GetDestinationCredentials()
                                SourceUserName = loginForm.GetSourceUserName()
                                DestinationUserName = loginForm.GetDestinationUserName()
                                SourceAuthMode = loginForm.GetSourceAuthMode()
                                DestinationAuthMode = loginForm.GetDestinationAuthMode()
                                RecordTaskHistory(StringTable.RunningStatusText(), False)
                            Else
                                ArchiveHistory()
                            End If
                            ' The form is not in a Using block, so it is closed and disposed here
                            ' after whichever path above was taken.
                            If loginForm IsNot Nothing Then
                                loginForm.Close()
                                loginForm.Dispose()
                                loginForm = Nothing
                            End If
                        End If
                    End If
                End If

                ' Runs only when some branch above left the flag True. Application.Run blocks
                ' until the progress form closes, and only then does the Finally block run.
                If TaskNeedsToBerun Then
                    ServicePointManager.ServerCertificateValidationCallback = AddressOf SettingsStore.ValidateServerCertificate
                    ' Sets credentials on whichever default proxy is in place now, including one
                    ' built from the saved proxy file.
                    WebRequest.DefaultWebProxy.Credentials = CredentialCache.DefaultNetworkCredentials
                    Application.Run(New ProgressForm())
                End If
            Else
                ' Reached when the run's log path could not be set; LastError holds that
                ' exception's message here, because RecordTaskHistory has not yet overwritten it.
                RecordTaskHistory(StringTable.NotScheduledText() & LastError, True)
            End If
            HeaderRows = Nothing
        Catch ex As Exception
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.MainLogText(), ex.Message)
        Finally
            ' Errors while restoring the logger are swallowed so that CloseLogger always runs. The
            ' exit record is written only if the logger can be pointed back at the error log file,
            ' with signaling turned back on.
            Try
                _Logger.LogHeaders = Nothing
                If CheckPath(SettingsStore.GetErrorLogFilePath()) Then
                    _Logger.EnableSignaling = True
                    _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.MainLogText(), TaskName, TaskKind, StringTable.ExitMarkerText())
                End If
            Catch ex As Exception

            End Try
            LoggerFactory.CloseLogger(_Logger)
        End Try

    End Sub

    ''' <summary>
    ''' Reads product details from the running executable's version resource; if that throws,
    ''' AppInfo receives four empty strings instead.
    ''' </summary>
    Private Sub SetTaskHost()

        Dim fvi As FileVersionInfo = Nothing
        Try
            fvi = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Catch ex As Exception
            fvi = Nothing
        End Try
        If fvi IsNot Nothing Then
            AppInfo.SetProductInfo(fvi)
        Else
            AppInfo.SetProductInfo("", "", "", "")
        End If
    End Sub
    ''' <summary>
    ''' Builds a text logger that carries the product details and writes to the error log path with
    ''' signaling on. Any exception yields False, and Main then exits without logging.
    ''' </summary>
    Private Function SetLogger() As Boolean
        SetLogger = False
        Try
            _Logger = LoggerFactory.CreateLogger(LogFileType.Text)
            _Logger.ProductName = AppInfo.ProductName
            _Logger.ProductLongName = AppInfo.ProductLongName
            _Logger.ProductVersion = AppInfo.ProductVersion
            _Logger.GatewaySignalName = StringTable.SignalNameText()
            _Logger.EnableSignaling = True
            _Logger.ErrorLogPath = SettingsStore.GetErrorLogFilePath()
            SetLogger = True
        Catch ex As Exception
            SetLogger = False
        End Try
    End Function
    ''' <summary>
    ''' Success means only that the logger accepted the path as its ErrorLogPath; on an exception
    ''' the message is kept in LastError and False is returned.
    ''' </summary>
    Private Function CheckPath(ByVal Path As String) As Boolean
        CheckPath = False
        Try
            _Logger.ErrorLogPath = Path
            CheckPath = True
        Catch ex As Exception
            CheckPath = False
            LastError = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Convert DateTime into MM/DD/YYYY HH:MM:SS format 
    ''' </summary>
    ''' <param name="DT"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertDateTime(ByVal DT As Date) As String
        ' The parts are neither zero-padded nor culture-formatted. For example, 3 March at 9:05:07
        ' yields month "3", day "3", hour "9", minute "5" and second "7", joined by the separators
        ' from the string table.
        Dim DTstring As String
        DTstring = CType(Month(DT), String) + StringTable.TextAt3750Len2() + CType(DateAndTime.Day(DT), String) + StringTable.TextAt3750Len2() + CType(Year(DT), String)
        DTstring = DTstring + StringTable.TextAt26Len2() + CType(Hour(DT), String) + StringTable.TimeSeparatorText() + CType(Minute(DT), String) + StringTable.TimeSeparatorText() + CType(Second(DT), String)
        Return DTstring
    End Function
    ''' <summary>
    ''' Resets every credential field, then parses the arguments and loads the task's settings. It
    ''' returns True only when a non-empty task name was found and LoadTaskSettings produced a
    ''' non-empty TaskKind.
    ''' </summary>
    Private Function GetTaskNameFromArguments() As Boolean
        SourceUserOverride = String.Empty
        SourceUserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
        DestinationUserName = Environment.UserDomainName & StringTable.TextAt970Len2() & Environment.UserName
        SourcePasswordOverride = String.Empty
        SourcePassword = String.Empty
        DestinationPassword = String.Empty
        StsUserName = String.Empty
        TargetStsUserName = String.Empty

        Dim isTaskNameFound As Boolean = False
        ' The count includes the executable path, so between one and eight real arguments are
        ' accepted; any other count shows an error box and returns False.
        If Environment.GetCommandLineArgs().Length >= 2 And Environment.GetCommandLineArgs().Length <= 9 Then
            ' Switch arguments set this tri-state, which decides which fields the later user,
            ' password and host-path arguments fill. The state is only known at the value, so a
            ' switch must come before the values it applies to.
            Dim UseNTLMPresent As TriState
            Dim IsFirstCommandLineArg As Boolean = True
            UseNTLMPresent = TriState.UseDefault
            Dim userValue As String
            Dim passwordValue As String
            Dim hostPathValue As String

            For Each _argument As String In Environment.GetCommandLineArgs()
                _argument = _argument.Trim
                ' The first element is the executable path and is skipped.
                If IsFirstCommandLineArg Then
                    IsFirstCommandLineArg = False
                ElseIf String.Compare(_argument, StringTable.TextAt4404Len18(), True, CultureInfo.InvariantCulture) = 0 Then
                    IsInteractive = False
                ElseIf String.Compare(_argument, StringTable.TextAt4182Len14(), True, CultureInfo.InvariantCulture) = 0 Then
                    UseNTLMPresent = TriState.True
                ElseIf String.Compare(_argument, StringTable.TextAt4114Len24(), True, CultureInfo.InvariantCulture) = 0 Then
                    UseNTLMPresent = TriState.False
                ElseIf _argument.StartsWith(StringTable.TextAt3888Len6(), True, CultureInfo.InvariantCulture) Then
                    ' The first three characters of the trimmed argument are dropped; a
                    ' 10-character argument leaves 7 characters, and one of three characters or
                    ' fewer leaves an empty string.
                    userValue = CStr(IIf(_argument.Length > 3, _argument.Trim.Substring(3), ""))
                    ' Unscoped values fill the shared override; source-scoped values set the
                    ' source user and the flag that gives it top priority; destination-scoped
                    ' values do the same for the destination.
                    Select Case UseNTLMPresent
                        Case TriState.UseDefault
                            SourceUserOverride = userValue
                        Case TriState.True
                            SourceUserName = userValue
                            UseSourceUserOverride = True
                        Case TriState.False
                            DestinationUserName = userValue
                            UseDestinationUserOverride = True
                    End Select
                ElseIf _argument.StartsWith(StringTable.TextAt3796Len6(), True, CultureInfo.InvariantCulture) Then
                    passwordValue = CStr(IIf(_argument.Length > 3, _argument.Trim.Substring(3), ""))
                    Select Case UseNTLMPresent
                        Case TriState.UseDefault
                            SourcePasswordOverride = passwordValue
                        Case TriState.True
                            SourcePassword = passwordValue
                        Case TriState.False
                            DestinationPassword = passwordValue
                    End Select
                ElseIf _argument.StartsWith(StringTable.TextAt3750Len18(), True, CultureInfo.InvariantCulture) Then
                    ' The first nine characters are dropped; an argument of nine characters or
                    ' fewer gives an empty host path.
                    hostPathValue = CStr(IIf(_argument.Length > 9, _argument.Trim.Substring(9), ""))
                    Select Case UseNTLMPresent
                        Case TriState.UseDefault
                            DefaultStsUserName = hostPathValue
                        Case TriState.True
                            StsUserName = hostPathValue
                        Case TriState.False
                            TargetStsUserName = hostPathValue
                    End Select
                Else
                    'This condition is added to check if user runs the Task Runner without adding "" to the taskname which has space in task name
                    If isTaskNameFound = False AndAlso Not _argument.StartsWith(StringTable.TextAt3750Len2(), True, CultureInfo.InvariantCulture) Then
                        TaskName = _argument
                        isTaskNameFound = True
                    Else
                        LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), StringTable.TextAt2858Len58(), _argument)
                    End If
                End If
            Next
            If isTaskNameFound AndAlso TaskName <> String.Empty Then
                ' Cleared first, so a task that LoadTaskSettings cannot find leaves TaskKind empty
                ' and parsing fails.
                TaskKind = String.Empty
                LoadTaskSettings()
                If TaskKind <> String.Empty Then
                    If TaskKind.StartsWith(StringTable.TextAt584Len2()) Then
                        IsVerbose = True
                        ' Exactly one character is removed whatever the marker's length, and the
                        ' remainder is used as TaskKind from here on.
                        TaskKind = TaskKind.Substring(1)
                    End If
                    If IsVerbose Then
                        LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), TaskName, TaskKind, StringTable.TextAt2294Len28())
                    Else
                        LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), TaskName, TaskKind, StringTable.TextAt2042Len10())
                    End If
                    Return True
                End If
                LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), StringTable.TextAt1830Len122())
                Return False
            End If
            LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), StringTable.TextAt338Len76())
            Return False
        End If
        MessageBox.Show(StringTable.TextAt4138Len44() & AppInfo.ProductName & StringTable.TextAt3802Len30(), AppInfo.GetProductTitle(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt3552Len46(), StringTable.TextAt3476Len30())
        Return False
    End Function

    ''' <summary>
    ''' Upserts this run's history row, keyed by task name and StartTime, with status, times, user
    ''' names, schedule flag, output folder and retry node, then saves the history file. Errors are
    ''' logged, not thrown.
    ''' </summary>
    Public Sub RecordTaskHistory(ByVal ResultStatus As String, Optional ByVal isScheduleEnabled As Boolean = False)
        Dim settings As TaskSettings
        Dim TaskHistoryDatatable As DataTable
        Try
            LastRunTime = DateTime.Now
            LastError = ResultStatus
            ' The retry parent node is read from the task's settings only for task kinds
            ' containing this marker; every other kind uses a fixed value.
            If Not TaskKind.Contains(StringTable.TextAt852Len8()) Then
                RetryParentNode = StringTable.TextAt3124Len6()
            Else
                settings = TaskSettings.GetTaskLevelSetting(TaskName, StringTable.TextAt2944Len14())
                RetryParentNode = settings.retry.ParentNode
            End If
            Using taskhistory As New TaskHistoryBase(TaskName, TaskKind, Path.Combine(OutputFolder, StringTable.TextAt2814Len30()))
                TaskHistoryDatatable = taskhistory.TaskHistoryTable
                If Not TaskHistoryDatatable Is Nothing Then
                    ' The Find call with two values requires the table's primary key to be task
                    ' name then start time; a missing row is added, and an existing row has all
                    ' eleven columns replaced in the same order.
                    TaskHistoryRow = TaskHistoryDatatable.Rows.Find(New Object() {TaskName, StartTime})
                    If TaskHistoryRow Is Nothing Then
                        TaskHistoryRow = TaskHistoryDatatable.Rows.Add(TaskName, TaskKind, StartTime, LastRunTime, LastError, SourceUserName, DestinationUserName, isScheduleEnabled, True, OutputFolder, RetryParentNode)
                    Else
                        TaskHistoryRow.ItemArray = New Object() {TaskName, TaskKind, StartTime, LastRunTime, LastError, SourceUserName, DestinationUserName, isScheduleEnabled, True, OutputFolder, RetryParentNode}
                    End If
                    taskhistory.SaveHistory()
                End If

                TaskHistoryDatatable = Nothing
            End Using
        Catch ex As Exception
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt2556Len34(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Called when a login prompt is cancelled. It removes the running entry for this task and
    ''' start time from the log table, but only when the table loaded and the log file check on the
    ''' output folder returns True.
    ''' </summary>
    Public Sub ArchiveHistory()
        Dim store As SettingsStore = Nothing
        Dim TaskHistoryDatatable As DataTable = Nothing
        Try
            store = New SettingsStore
            TaskHistoryDatatable = store.GetLogTable()
            If Not TaskHistoryDatatable Is Nothing AndAlso SettingsStore.IsLogFileLocked(OutputFolder, True) Then
                ' The start time is passed as a string through CStr, so the match depends on the
                ' text form the stored entry uses.
                SettingsStore.RemoveTaskFromRunningHistory(TaskName, CStr(StartTime), TaskHistoryDatatable)
            End If
        Catch ex As Exception
            _Logger.WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt2194Len38(), ex.Message)
        Finally
            ' The table and the store's log handle are disposed even when the lookup or removal
            ' throws.
            If Not TaskHistoryDatatable Is Nothing Then
                TaskHistoryDatatable.Dispose()
                TaskHistoryDatatable = Nothing
            End If
            If store IsNot Nothing Then
                store.GetLogHandle().Dispose()
                store = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills TaskKind, both providers, URLs and authentication modes from the saved task; if the
    ''' name is empty or the task does not exist, nothing changes.
    ''' </summary>
    Public Sub LoadTaskSettings()
        Dim basesettings As New SettingsStore
        If Not TaskName Is Nothing AndAlso Not String.IsNullOrEmpty(TaskName) AndAlso SettingsStore.IsTaskExist(TaskName) Then
            Dim taskLevelSetting As TaskSettings = TaskSettings.GetTaskLevelSetting(TaskName, StringTable.TextAt2944Len14())
            TaskKind = taskLevelSetting.GetWebApplication()
            SourceProvider = taskLevelSetting.SourceSite.Provider
            DestinationProvider = taskLevelSetting.DestinationSite.Provider
            SourceUrl = taskLevelSetting.SourceSite.URL
            DestinationUrl = taskLevelSetting.DestinationSite.URL
            SourceAuthMode = taskLevelSetting.SourceSite.AuthenticationMode
            DestinationAuthMode = taskLevelSetting.DestinationSite.AuthenticationMode
        End If
    End Sub
    ''' <summary>
    ''' Logs UI-thread exceptions through the shared logger when one exists, and swallows any
    ''' failure so the handler itself never throws.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Try
            Dim ex As Exception = e.Exception
            If LoggerFactory.GetLogger() IsNot Nothing Then
                LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt1166Len34(), ex)
            End If
        Catch _uiThreadEx As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Does the same for unhandled exceptions on any thread; the cast assumes the thrown object is
    ''' an Exception, and a failed cast is swallowed like any other error.
    ''' </summary>
    Private Sub CurrentDomain_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Try
            Dim ex As Exception = CType(e.ExceptionObject, Exception)
            If LoggerFactory.GetLogger() IsNot Nothing Then
                LoggerFactory.GetLogger().WriteToLog(StringTable.TextAt2590Len14(), StringTable.TextAt1200Len40(), ex)
            End If
        Catch _uiThreadEx As Exception
        End Try
    End Sub

End Module
