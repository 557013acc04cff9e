' Runs one scheduled task as a Windows Forms process. It sets the working directory and exception
' handlers, checks the gateway, evaluation and license state, creates a text error log, reads the
' command line into a task name and credential options, and loads that task's saved settings. The
' Friend fields hold this shared state (task, site, credentials, start time, log folder) for this
' module and the rest of the program. Main moves the log into a per-run folder, writes an
' in-progress history row, gets credentials with or without a login dialog, and runs the progress
' form. Its Finally block points the log back to the settings path and closes it.
Imports System.IO
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Schedule
Imports Pelvera.Windows.Application.Usage

Module Startup

#Region "Member Variables"
    ''' <summary>
    ''' Log writer built by CreateLog. Main switches its ErrorLogPath between the settings folder
    ''' and the per-run folder through ReconfigureLogPath, and closes it at the end of Main.
    ''' </summary>
    Private dLog As IErrorLogWriter
    Friend _taskName As String
    Friend _taskTitle As String
    Friend _siteUrl As String
    ''' <summary>
    ''' Set once on entry to Main. It is part of the history row key and of the log folder name and
    ''' description, so every history write for this run finds the same row.
    ''' </summary>
    Friend _startTime As Date
    ''' <summary>
    ''' Updated on each SaveTaskHistory call and stored next to the start time in the history row.
    ''' </summary>
    Friend _recordTime As Date
    Friend _logFolder As String
    Friend _logDescription As String
    Friend _pendingNote As String
    ''' <summary>
    ''' Holds either the last exception message from ReconfigureLogPath or the last status text
    ''' passed to SaveTaskHistory, which writes it into the history row.
    ''' </summary>
    Friend _lastError As String
    ''' <summary>
    ''' Value of the option that starts with TextAt2180x18, with its first nine characters removed.
    ''' It stays empty when that option is absent.
    ''' </summary>
    Friend _userArgument As String
    Friend _userName As String
    Friend _credentials As ICredentials
    Friend _password As String
    Friend _authMode As SPAuthenticationMode = 0
    Friend _stsProvider As StsProvider = 0
    ''' <summary>
    ''' Starts True. A command-line switch can clear it, and Main ANDs it with
    ''' Environment.UserInteractive, so a dialog is shown only when both allow it.
    ''' </summary>
    Friend _isInteractive As Boolean = True
    ''' <summary>
    ''' Set to True whenever the user-name option is present on the command line. When True, Main
    ''' builds a NetworkCredential from _userName and _password.
    ''' </summary>
    Friend _hasCredentialsArg As Boolean = False
    ''' <summary>
    ''' History row found or added by SaveTaskHistory; later calls overwrite this same row.
    ''' </summary>
    Friend _currentRow As DataRow = Nothing
    Friend _taskAlreadyRunning As Boolean = False
    ''' <summary>
    ''' Set when the loaded task title starts with the TextAt0x2 prefix, which LoadTaskSettings adds
    ''' for scaled-file tasks.
    ''' </summary>
    Friend _isSuppressed As Boolean = False
    Friend _extraText As String = ""
#End Region

    ''' <summary>
    ''' The Main entry point for the scheduled program
    ''' </summary>
    ''' <remarks></remarks>
    <STAThread()> Public Sub Main()
        Dim domainName As String
        Dim accountName As String
        ' Captured first so the log folder, the log description and the history key all use one
        ' timestamp.
        _startTime = Date.Now

        'there have been reports that current directory is changing to system32
        'forcefully setting it to product directory
        Environment.CurrentDirectory = Application.StartupPath
        ' With CatchException mode, UI-thread exceptions go to Application_ThreadException instead
        ' of the default dialog. SetUnhandledExceptionMode must run before any form is created.
        ' Exceptions on other threads reach the AppDomain handler.
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomain_UnhandledException

        Control.CheckForIllegalCrossThreadCalls = False

        Application.EnableVisualStyles()

        ' Stops without logging, because no log writer exists until CreateLog runs.
        If Not ProductStatisticsManager.CreateGatewayObject(StringTable.TextAt140x12()) Then
            Exit Sub
        End If
        ' Path of the evaluation restriction file, built from the base directory.
        ' EvalRestrictor.CanAllowFileImport uses it later.
        EvalRestrictor.EvalRestrictFile = HostHelper.GetBaseDirectory() & StringTable.EvalRestrictFileName()

        Dim lDetailsMessage As String = HostHelper.GetEvaluationDetails()
        ' Must run before CreateLog, because the log writer copies Product.ShortName, FullName and
        ' Version.
        InitializeProductInfo()
        If Not String.IsNullOrEmpty(HostHelper.CheckForProductEvaluationExpire()) Then
            Exit Sub
        End If
        If Not CreateLog() Then
            Exit Sub
        End If
        ' GetScheduleTaskDetails parses the arguments and loads the task settings. On failure the
        ' closing entry shows the task and user, or a not-available placeholder when either is
        ' Nothing, plus the interactive flag.
        If Not GetScheduleTaskDetails() Then

            dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), _
                    IIf(Not _taskName Is Nothing, _taskName, StringTable.NotAvailableText()), _
                    IIf(Not _userName Is Nothing, _userName, StringTable.NotAvailableText()), _
                     StringTable.ActivityTraceText() & _isInteractive, _
                      StringTable.ClosingText())
            Exit Sub
        End If
        ProductStatisticsManager.CreateInstance()

        ' License and evaluation-import failures are logged and end the run. These exits come
        ' before the Try, so the Finally that resets and closes the log does not run for them.
        If LicenseChecker.ValidateForLicense(False, False) Then
            If Not EvalRestrictor.CanAllowFileImport Then
                dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), StringTable.EvalExpiredText())
                Exit Sub
            End If
        Else
            dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), StringTable.LicenseFailedText())
            Exit Sub
        End If

        'Assign properties to the log object
        _logFolder = String.Format(StringTable.LogFolderFormat(), HostHelper.GetProductName(), _taskName, _startTime)
        _logDescription = String.Format(StringTable.LogDescriptionFormat(), _taskName, _startTime)

        ' _taskTitle is never Nothing here: GetScheduleTaskDetails returns True only when the
        ' title is not empty.
        Dim loLogHeader As ArrayList = New ArrayList
        loLogHeader.Add(New LogHeader(StringTable.TaskNameHeader(), _taskName))
        loLogHeader.Add(New LogHeader(StringTable.TaskTitleHeader(), _taskTitle.ToString()))
        dLog.LogHeaders = loLogHeader
        Try

            '*****************************************************************************************************************************
            Dim bRunIt As Boolean = False
            ' Moves the log into the run folder. If this fails, the message that
            ' ReconfigureLogPath saved in _lastError is written to history with the tracked flag
            ' set.
            If ReconfigureLogPath(_logFolder & StringTable.LogFolderSuffix()) Then
                loLogHeader = Nothing
                ' Signaling stays off while the log sits in the run folder. The Finally turns it
                ' back on after the log returns to the settings path.
                dLog.EnableSignaling = False
                ' First history write: it adds the row keyed on task name and start time, marked
                ' in progress.
                SaveTaskHistory(StringTable.InProgressText(), False)
                ' The scheduler handle and runner path must be set before the IsTaskExists and
                ' IsTaskRunning checks below.
                ScheduleTaskSettings.AssociateProductScheduleHandle(HostHelper.GetScheduleTaskOwner(), HostHelper.GetScheduleTaskId())
                ScheduleTaskSettings.ScheduleTaskRunnerAbsolutePath = Application.StartupPath & StringTable.RunnerFileName()
                ' If the scheduler says this task is already running, no prompt is shown. The run
                ' uses the current process identity and default credentials.
                If ScheduleTaskSettings.IsTaskExists(_taskName, True) AndAlso ScheduleTaskSettings.IsTaskRunning(_taskName) Then
                    bRunIt = True
                    _taskAlreadyRunning = True
                    _userName = Environment.UserDomainName & StringTable.TextAt342x2() & Environment.UserName
                    _credentials = CredentialCache.DefaultCredentials

                Else
                    'check whether the user is interactive
                    _isInteractive = _isInteractive And Environment.UserInteractive

                    ' Non-interactive order: an explicit user plus password gives a
                    ' NetworkCredential; otherwise a valid user argument gives impersonation
                    ' credentials; otherwise default credentials are used. A name that cannot be
                    ' split, or an invalid user argument, clears bRunIt, so the form never starts.
                    If Not _isInteractive Then 'the most probable case, so doing it first
                        bRunIt = True
                        If _hasCredentialsArg Then
                            ' TrySplitUserName fills accountName and domainName from the combined
                            ' name.
                            If HostHelper.TrySplitUserName(_userName, accountName, domainName) Then
                                _credentials = New NetworkCredential(accountName, _password, domainName)
                            Else
                                bRunIt = False
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), StringTable.CredentialsMissingText())
                                _credentials = CredentialCache.DefaultCredentials
                            End If

                        ElseIf _userArgument <> String.Empty Then

                            If CredentialHelper.IsUserNameValid(_userArgument) Then

                                _credentials = CredentialHelper.GetImpersonationCredentials(_userArgument)

                            Else
                                bRunIt = False

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), StringTable.UserPrefixText() & _userArgument & StringTable.InvalidUserText())

                                _credentials = CredentialCache.DefaultCredentials
                            End If
                        Else
                            _credentials = CredentialCache.DefaultCredentials
                        End If

                    Else
                        ' Provider value 1 uses the site login form bound to _siteUrl and does not
                        ' set _credentials here. A cancelled dialog deletes the run's log folder.
                        If _stsProvider = 1 Then
                            Using loginForm As New SiteLoginForm(_siteUrl)

                                loginForm.SetCredentials(StringTable.SiteLoginText())
                                If loginForm.ShowDialog() = DialogResult.OK Then
                                    bRunIt = True
                                    ' Second write to the same row, found again by task name and
                                    ' start time.
                                    SaveTaskHistory(StringTable.InProgressText(), False)
                                Else
                                    DeleteLogFolder()
                                End If
                            End Using
                        Else

                            ' Otherwise CredentialsForm runs. The impersonation name is taken from
                            ' the explicit user option, else the user argument, else the current
                            ' domain user, and _userName is aligned in the latter two cases.
                            Dim objOpenForm As New CredentialsForm(False)
                            Dim loginStructureSite As String = _userName
                            objOpenForm.Text = _taskName & StringTable.LoginTitleSuffix()
                            objOpenForm.LoginUI_Mode(_authMode)
                            If _hasCredentialsArg AndAlso Not String.IsNullOrEmpty(loginStructureSite) Then
                                objOpenForm.SetImpersonationName(loginStructureSite)
                            ElseIf _userArgument <> String.Empty Then
                                objOpenForm.SetImpersonationName(_userArgument)
                                _userName = _userArgument
                            Else
                                objOpenForm.SetImpersonationName(Environment.UserDomainName & StringTable.TextAt342x2() & Environment.UserName)
                                _userName = Environment.UserDomainName & StringTable.TextAt342x2() & Environment.UserName
                            End If

                            ' On OK, the credentials, login name and auth mode come from the form,
                            ' and the history row is rewritten with the confirmed user. On cancel,
                            ' the run's log folder is removed.
                            If objOpenForm.ShowDialog() = DialogResult.OK Then
                                bRunIt = True
                                _credentials = objOpenForm.GetComputedCredential()
                                _userName = objOpenForm.GetUserLogIn()
                                _authMode = objOpenForm.Authentication
                                SaveTaskHistory(StringTable.InProgressText(), False)
                            Else
                                DeleteLogFolder()
                            End If
                            ' The form is not in a Using block, so it is closed and disposed here
                            ' explicitly.
                            If Not objOpenForm Is Nothing Then
                                objOpenForm.Close()
                                objOpenForm.Dispose()
                                objOpenForm = Nothing
                            End If
                        End If
                    End If
                End If

                If bRunIt Then
                    ' Installs a process-wide certificate validation callback before the progress
                    ' form starts making requests.
                    ServicePointManager.ServerCertificateValidationCallback = AddressOf HostHelper.ValidateRemoteCertificate
                    ' Blocks until the progress form closes; the Return below then passes through
                    ' the Finally.
                    Application.Run(New MigrationProgressForm())
                End If
            Else
                ' Log path failure: only a history entry is written, with the run marked for
                ' tracking.
                SaveTaskHistory(StringTable.LogPathErrorText() & _lastError, True)
            End If
            '*****************************************************************************************************************************

            loLogHeader = Nothing

            Return
        Catch ex As Exception
            ' Any exception from the Try body goes to whichever path the log points at then.
            dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), ex.Message)
        Finally
            Try
                ' Headers are cleared so the closing entry in the settings log does not carry this
                ' run's headers.
                dLog.LogHeaders = Nothing

                ' The closing entry is written only if the log can return to the settings path.
                ' The empty Catch lets CloseErrorLogWriter still run if this step throws.
                If ReconfigureLogPath(HostHelper.GetSettingsPath()) Then
                    dLog.EnableSignaling = True
                    dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.MainLogSource(), _taskName, _taskTitle, StringTable.ClosingText())
                End If
            Catch ex As Exception

            End Try

            ErrorLog.CloseErrorLogWriter(dLog)
        End Try
    End Sub
    ''' <summary>
    ''' To initialize the product information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeProductInfo()
        ' Version data comes from the running executable. Any failure falls back to fixed
        ' StringTable names and a default version.
        Dim versionInfo As FileVersionInfo = Nothing
        Try
            versionInfo = FileVersionInfo.GetVersionInfo(Application.ExecutablePath)
        Catch ex As Exception
            versionInfo = Nothing
        End Try
        If Not versionInfo Is Nothing Then
            Product.InitializeProductInfo(versionInfo)
        Else
            Product.InitializeProductInfo(StringTable.TextAt140x12(), StringTable.TextAt140x12(), StringTable.ProductFullName(), StringTable.DefaultVersionText())
        End If
    End Sub

    ''' <summary>
    ''' To create the log object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateLog() As Boolean
        ' Any exception while building or configuring the writer returns False, and Main then
        ' exits without a log.
        Dim bLogSuccess As Boolean = False
        Try
            dLog = ErrorLog.CreateErrorLogWriter(Pelvera.Windows.Application.Logging.LogFileType.Text)
            dLog.ProductName = Product.ShortName
            dLog.ProductLongName = Product.FullName
            dLog.ProductVersion = Product.Version
            dLog.GatewaySignalName = StringTable.TextAt2998x60()
            dLog.EnableSignaling = True
            ' The writer starts in the settings path; Main later moves it into the run folder.
            dLog.ErrorLogPath = HostHelper.GetSettingsPath()
            bLogSuccess = True

        Catch ex As Exception
            bLogSuccess = False
        End Try
        Return bLogSuccess
    End Function
    ''' <summary>
    ''' To reconfigure the log object according to need
    ''' </summary>
    ''' <param name="sErrorLogPath">Location to which the Log should be pointed</param>
    ''' <returns>True or False depending on the Output</returns>
    ''' <remarks></remarks>
    Private Function ReconfigureLogPath(ByVal sErrorLogPath As String) As Boolean
        ' An exception from setting the path is caught, and its message is kept in _lastError for
        ' Main to report through SaveTaskHistory.
        Dim bLogSuccess As Boolean = False
        Try
            dLog.ErrorLogPath = sErrorLogPath
            bLogSuccess = True
        Catch ex As Exception
            bLogSuccess = False
            _lastError = ex.Message
        End Try
        Return bLogSuccess
    End Function

    ''' <summary>
    ''' To format the log file name 
    ''' </summary>
    ''' <param name="dtNow">Current date and time</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FormatLogFileName(ByVal dtNow As Date) As String
        Dim logFileName As String
        'formatting the current date to fit it to log file name
        logFileName = Month(dtNow) & StringTable.TextAt1976x2() & DateAndTime.Day(dtNow) & StringTable.TextAt1976x2() & Year(dtNow)
        logFileName = logFileName & StringTable.TextAt40x2() & Hour(dtNow) & StringTable.TextAt72x2() & _
                    Minute(dtNow) & StringTable.TextAt72x2() & Second(dtNow)
        Return logFileName
    End Function

    ''' <summary>
    ''' To validate the passed parameters and pick the Task name 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetScheduleTaskDetails() As Boolean
        ' Defaults: the current domain user joined with the TextAt342x2 separator, an empty
        ' password and an empty user argument. Options can then override these.
        _userName = Environment.UserDomainName + StringTable.TextAt342x2() + Environment.UserName
        _password = String.Empty
        _userArgument = String.Empty
        Dim bTaskDataFound As Boolean = False
        ' Accepts one to four arguments after element zero, which is the executable path;
        ' bSkipLoop skips that element.
        If (Environment.GetCommandLineArgs.Length = 2 Or _
            Environment.GetCommandLineArgs.Length = 3 Or _
            Environment.GetCommandLineArgs.Length = 4 Or _
            Environment.GetCommandLineArgs.Length = 5) Then
            Dim bSkipLoop As Boolean = True
            Dim CommandArguments As String

            For Each CommandArguments In Environment.GetCommandLineArgs()
                ' Options are matched case-insensitively and checked before the task-name test, so
                ' an argument with an option prefix never becomes the task name. The first other
                ' argument not starting with the TextAt1976x2 prefix becomes the task name. Later
                ' ones are logged and ignored.
                CommandArguments = CommandArguments.Trim()
                If bSkipLoop Then
                    bSkipLoop = False
                ElseIf (CommandArguments.StartsWith(StringTable.TextAt2174x6(), True, System.Globalization.CultureInfo.InvariantCulture)) Then
                    'assign login name or domain name
                    _userName = IIf(((CommandArguments.Length) > 3), CommandArguments.Trim().Substring(3), "")
                    If _userName.IndexOf(StringTable.TextAt342x2()) = -1 And _userName.IndexOf(StringTable.TextAt2312x2()) = -1 Then
                        _hasCredentialsArg = True
                    Else
                        _hasCredentialsArg = True
                    End If
                ElseIf (CommandArguments.StartsWith(StringTable.TextAt2306x6(), True, System.Globalization.CultureInfo.InvariantCulture)) Then
                    'assign the password
                    _password = IIf(((CommandArguments.Length) > 3), CommandArguments.Trim().Substring(3), "")

                ElseIf (CommandArguments.StartsWith(StringTable.TextAt2180x18(), True, System.Globalization.CultureInfo.InvariantCulture)) Then
                    'assign the domain/user name

                    _userArgument = IIf(((CommandArguments.Length) > 9), CommandArguments.Trim().Substring(9), "")
                    ' Clearing _userName lets Main's CredentialsForm path take the user name from
                    ' _userArgument instead.
                    _userName = String.Empty

                ElseIf String.Compare(CommandArguments, StringTable.TextAt1976x18(), True, System.Globalization.CultureInfo.InvariantCulture) = 0 Then
                    'Disable User Interactive Mode

                    _isInteractive = False

                ElseIf Not bTaskDataFound AndAlso Not CommandArguments.StartsWith(StringTable.TextAt1976x2(), True, System.Globalization.CultureInfo.InvariantCulture) Then
                    _taskName = CommandArguments
                    bTaskDataFound = True
                Else
                    'Error
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), StringTable.TextAt1096x58(), CommandArguments)
                End If

            Next

            ' LoadTaskSettings fills _taskTitle from the saved task. An empty title after that
            ' call is treated as the task not being found.
            If bTaskDataFound AndAlso _taskName <> String.Empty Then
                _taskTitle = String.Empty
                LoadTaskSettings()
                'if the task is found proceed
                If _taskTitle <> String.Empty Then
                    ' The prefix marks a suppressed run. Only the first character is removed, and
                    ' the log entry wording differs for suppressed runs.
                    If _taskTitle.StartsWith(StringTable.TextAt0x2()) Then

                        _isSuppressed = True
                        _taskTitle = _taskTitle.Substring(1)
                    End If
                    If _isSuppressed Then

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), _taskName, _taskTitle, StringTable.TextAt426x28())
                    Else

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), _taskName, _taskTitle, StringTable.TextAt86x10())
                    End If
                    Return True
                Else

                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), StringTable.TextAt4438x122())
                    Return False
                End If
            Else
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), StringTable.TextAt3154x76())
                Return False
            End If
        Else
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1762x46(), StringTable.TextAt2548x30())
            Return False
        End If
    End Function

    ''' <summary>
    '''  This Method gets used to Add To runnerHistory File Creating a new line depending on the outcome of the runner.
    '''  This function reflects the status of the runner in the UI.
    ''' </summary>
    ''' <param name="strLine">This Variable takes the text</param>
    ''' <remarks></remarks>
    Public Sub SaveTaskHistory(ByVal strLine As String, Optional ByVal ishistoryNeedtobetracked As Boolean = False)
        Try
            ' Code to Update Task History for Runner
            _recordTime = Date.Now
            ' The status text is stored as _lastError, which fills the history row's status
            ' column.
            _lastError = strLine
            ' Each call opens the history store under the run's log folder, so _logFolder must
            ' already be set.
            Using objTrackRunHistory As New Pelvera.DocKIT.TaskHistoryBase(_taskName, _taskTitle, Path.Combine(_logFolder, StringTable.TextAt1536x30()))
                Dim dtbRunHistory As DataTable = objTrackRunHistory.TaskHistoryTable
                If Not dtbRunHistory Is Nothing Then
                    ' Rows.Find needs a primary key on the table; here that key is task name plus
                    ' start time. The first call adds the row, and later calls replace its values
                    ' in the same column order.
                    _currentRow = dtbRunHistory.Rows.Find(New Object() {_taskName, _startTime})
                    If _currentRow Is Nothing Then
                        ' Column order: task name, title, start, record time, status, user,
                        ' tracked flag, a fixed True, log description.
                        _currentRow = dtbRunHistory.Rows.Add(New Object() {_taskName, _
                                                                            _taskTitle, _
                                                                            _startTime, _
                                                                            _recordTime, _
                                                                            _lastError, _
                                                                            _userName, _
                                                                            ishistoryNeedtobetracked, True, _
                                                                            _logDescription})


                    Else
                        With _currentRow
                            .ItemArray = New Object() {_taskName, _
                                                        _taskTitle, _
                                                        _startTime, _
                                                        _recordTime, _
                                                        _lastError, _
                                                        _userName, _
                                                        ishistoryNeedtobetracked, True, _
                                                        _logDescription}


                        End With
                    End If

                    ' Each status change is saved right away. Any failure is logged to dLog
                    ' instead of stopping the run.
                    objTrackRunHistory.SaveHistory()
                End If
                dtbRunHistory = Nothing
            End Using
        Catch ex As Exception
            dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1886x34(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' To delete the log folder of the task
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DeleteLogFolder()
        Try
            ' Recursive delete of the run folder, used when a login dialog is cancelled. Errors
            ' are logged only.
            HostHelper.DeleteDirectory(_logFolder, True)

        Catch ex As Exception
            dLog.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt1566x38(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    '''  To get Schedule task MetaDetails
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadTaskSettings()
        Dim objTaskSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
        Try
            Dim objCSite As HostHelper = New HostHelper


            ' Works only with a non-empty task name that HostHelper reports as existing.
            If _taskName IsNot Nothing AndAlso Not String.IsNullOrEmpty(_taskName) Then
                If (HostHelper.IsTaskExists(_taskName)) Then

                    ' Titles of scaled-file tasks get the TextAt0x2 prefix, which
                    ' GetScheduleTaskDetails detects and strips.
                    Dim savedTask As TaskLoader = New TaskLoader(_taskName, StringTable.TextAt1026x14())

                    If savedTask IsNot Nothing Then
                        If savedTask.IsScaledFile() Then
                            _taskTitle = String.Concat(StringTable.TextAt0x2(), savedTask.ScheduleProfile)

                        Else
                            _taskTitle = savedTask.ScheduleProfile

                        End If
                        ' Auth mode, provider and URL decide which login path Main takes and which
                        ' site it shows.
                        _authMode = savedTask.DestinationSite.Authentication
                        _stsProvider = savedTask.DestinationSite.Provider
                        _siteUrl = savedTask.DestinationSite.URL
                        ' Only settings are read, so the history, log and file manager objects the
                        ' loader opened are disposed.
                        If savedTask.TaskHistory IsNot Nothing Then
                            savedTask.TaskHistory.Dispose()
                        End If
                        If savedTask.TaskLog IsNot Nothing Then
                            savedTask.TaskLog.Dispose()
                        End If
                        If savedTask.FileManager IsNot Nothing Then
                            savedTask.FileManager.Dispose()
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt818x32(), _taskName, ex.Message)
        Finally

            ' Runs even after an exception. If the title still equals the TextAt1026x14 value, the
            ' settings are read again through TaskSettings.CreateInstance.
            If _taskTitle = StringTable.TextAt1026x14() Then

                objTaskSettings = Pelvera.DocKIT.AllList.Updating.Model.TaskSettings.CreateInstance(_taskName, StringTable.TextAt1026x14())
                If Not objTaskSettings Is Nothing Then
                    _taskTitle = objTaskSettings.ScheduleProfile
                    _stsProvider = objTaskSettings.DestinationSite.Provider
                    _siteUrl = objTaskSettings.DestinationSite.URL
                    _authMode = objTaskSettings.DestinationSite.Authentication
                End If
            End If
        End Try


    End Sub

    ''' <summary>
    ''' UI-thread exceptions are logged when an active writer exists. A message box appears only
    ''' when logging itself throws.
    ''' </summary>
    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Try
            Dim ex As Exception = e.Exception
            If Not ErrorLog.ActiveErrorLogWriter Is Nothing Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt392x34(), ex)
            End If
        Catch exp As Exception
            MessageBox.Show(StringTable.TextAt28x32(), StringTable.TextAt140x12(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
        End Try
    End Sub

    Private Sub CurrentDomain_UnhandledException(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        Try
            ' If ExceptionObject is not an Exception, the DirectCast throws, and the Catch shows
            ' the message box instead.
            Dim ex As Exception = DirectCast(e.ExceptionObject, Exception)
            If Not ErrorLog.ActiveErrorLogWriter Is Nothing Then
                ErrorLog.ActiveErrorLogWriter.WriteToLog(StringTable.TextAt628x14(), StringTable.TextAt4084x40(), ex)
            End If
        Catch exp As Exception
            MessageBox.Show(StringTable.TextAt28x32(), StringTable.TextAt140x12(), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module
