' Holds the settings for one named scheduled task and moves them to and from a late-bound COM
' scheduler service, so the rest of the program can edit a schedule as plain properties. A task
' starts from defaults, either through a constructor or InitializeDefaultScheduleSettings.
' LoadScheduleSettings then fills it from an existing task. SaveScheduleSettings writes it back to
' the service, or deletes the task when the schedule is disabled. The shared helpers check whether
' a task exists, is enabled, is running or refuses access, and they format run times. Every
' service call connects with the shared ProgID and handle, which AssociateProductScheduleHandle
' replaces for all instances and ResetToDefaultScheduleHandle restores. The shared runner path
' ties tasks to this program: Save writes it into each task's Comment, and IsTaskExists compares
' against it.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.Windows.Application.Schedule
<Serializable()> <Xml.Serialization.XmlType("ScheduleTaskSettings", Namespace:="http://schemas.pelvera.com/application/schedule/")> _
Partial Public Class ScheduleTaskSettings : Implements IScheduleTaskSettings, ISchedulePasswordSettings, IScheduleMonthOptions, IScheduleAdvancedOptions

#Region " Declarations "
    ''' <summary>
    ''' Shared by all instances. When True, IsTaskExists accepts a task whose Comment holds the
    ''' runner path and does not compare its Parameters.
    ''' </summary>
    Private Shared _suppressTaskParameterCheck As Boolean = False
    ''' <summary>
    ''' Shared runner path that Save writes, quoted, into each task's Comment and that IsTaskExists
    ''' compares against. It must be set before Load or Save, or no task will be recognised as
    ''' belonging to this program.
    ''' </summary>
    Private Shared _scheduleTaskRunnerAbsolutePath As String
    ''' <summary>
    ''' ProgID passed to every CreateObject call in this class. Because it is shared, changing it
    ''' redirects every instance and every shared helper at once.
    ''' </summary>
    Private Shared _jobSchedulerProgID As String = My.msgs.DefaultSchedulerProgId
    ''' <summary>
    ''' Value assigned to the service's Connect property right after each object is created,
    ''' alongside the ProgID above.
    ''' </summary>
    Private Shared _jobSchedulerHandle As String = My.msgs.DefaultSchedulerHandle
    Private _scheduleTaskName As String
    Private _scheduleTaskType As Integer
    Private _scheduleParameter As String
    Private _enableSchedule As Boolean
    ''' <summary>
    ''' Account that Save writes to the task, but only under the condition checked there; it must
    ''' not be Nothing when Save runs.
    ''' </summary>
    Private _userName As String
    Private _runType As ScheduleTaskRunType
    Private _dayOfMonth As Integer
    Private _daysInterval As Integer
    Private _selectedWeekDays As String
    Private _startTime As String
    Private _weekDays As ScheduleTaskWeekDays
    Private _weekPart As ScheduleTaskWeekPart
    Private _weeksInterval As Integer
    Private _idleInterval As Integer
    ''' <summary>
    ''' Set by the Password setter whenever the password is empty. It is read only through
    ''' IsErrorAccount, which also requires an empty password.
    ''' </summary>
    Private _isErrorAccount As Boolean
    Private _password As String
    ''' <summary>
    ''' Set by callers when the password has been edited. It makes Save rewrite the account even
    ''' when UserName matches the loaded account.
    ''' </summary>
    Private _hasPasswordChanged As Boolean
    Private _selectedMonths As String
    Private _startDate As String
    Private _hasEndDate As Boolean
    Private _endDate As String
    Private _isRepeated As Boolean
    Private _repeatedCount As Integer
    Private _repeatedDuration As Integer
    Private _stopTaskIfStillRunning As ScheduleTaskStopType
    Private _scheduleTaskDescription As String
    Private _enableDefaultScheduleParameter As Boolean = True
    ''' <summary>
    ''' Account name read by the last LoadScheduleSettings. Defaults clear it, so after a reset any
    ''' non-empty UserName counts as changed and gets written on Save.
    ''' </summary>
    Private _currentUserName As String
    ''' <summary>
    ''' Index 0 is an empty placeholder so that indexes 1 to 12 line up with month numbers. Both the
    ''' defaults and Save build the all-months list from entries 1 through 12.
    ''' </summary>
    Private _monthNames() As String = (New String() {"", My.msgs.MonthName1, My.msgs.MonthName2, My.msgs.MonthName3, My.msgs.MonthName4, My.msgs.MonthName5, My.msgs.MonthName6, My.msgs.MonthName7, My.msgs.MonthName8, My.msgs.MonthName9, My.msgs.MonthName10, My.msgs.MonthName11, My.msgs.MonthName12})
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Uses the resource default name and task type 0, then applies the same defaults as the other
    ''' constructor.
    ''' </summary>
    Public Sub New()
        ScheduleTaskName = My.msgs.DefaultTaskName
        ScheduleTaskType = 0
        InitializeDefaultScheduleSettings()
    End Sub

    ''' <summary>
    ''' The name given here is the key for every later lookup, load, save and delete against the
    ''' service.
    ''' </summary>
    Public Sub New(ByVal taskName As String, ByVal taskType As Integer)
        ScheduleTaskName = taskName
        ScheduleTaskType = taskType
        InitializeDefaultScheduleSettings()
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Shared across instances, so setting it once covers every task object in the process.
    ''' </summary>
    <Xml.Serialization.XmlElement()> Public Shared Property ScheduleTaskRunnerAbsolutePath() As String
        Get
            Return _scheduleTaskRunnerAbsolutePath
        End Get
        Set(ByVal value As String)
            _scheduleTaskRunnerAbsolutePath = value
        End Set
    End Property
#End Region

#Region " IScheduleTaskSettings "
    <Xml.Serialization.XmlElement()> Public Property ScheduleTaskName() As String Implements IScheduleTaskSettings.ScheduleTaskName
        Get
            Return _scheduleTaskName
        End Get
        Set(ByVal value As String)
            _scheduleTaskName = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property ScheduleTaskType() As Integer Implements IScheduleTaskSettings.ScheduleTaskType
        Get
            Return _scheduleTaskType
        End Get
        Set(ByVal value As Integer)
            _scheduleTaskType = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property ScheduleParameter() As String Implements IScheduleTaskSettings.ScheduleParameter
        Get
            Return _scheduleParameter
        End Get
        Set(ByVal value As String)
            _scheduleParameter = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property EnableSchedule() As Boolean Implements IScheduleTaskSettings.EnableSchedule
        Get
            Return _enableSchedule
        End Get
        Set(ByVal value As Boolean)
            _enableSchedule = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property UserName() As String Implements IScheduleTaskSettings.UserName
        Get
            Return _userName
        End Get
        Set(ByVal value As String)
            _userName = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property ScheduleRunType() As ScheduleTaskRunType Implements IScheduleTaskSettings.ScheduleRunType
        Get
            Return _runType
        End Get
        Set(ByVal value As ScheduleTaskRunType)
            _runType = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property DayOfMonth() As Integer Implements IScheduleTaskSettings.DayOfMonth
        Get
            Return _dayOfMonth
        End Get
        Set(ByVal value As Integer)
            _dayOfMonth = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property DaysInterval() As Integer Implements IScheduleTaskSettings.DaysInterval
        Get
            Return _daysInterval
        End Get
        Set(ByVal value As Integer)
            _daysInterval = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property SelectedWeekDays() As String Implements IScheduleTaskSettings.SelectedWeekDays
        Get
            Return _selectedWeekDays
        End Get
        Set(ByVal value As String)
            _selectedWeekDays = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property StartTime() As String Implements IScheduleTaskSettings.StartTime
        Get
            Return _startTime
        End Get
        Set(ByVal value As String)
            _startTime = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property WeekDays() As ScheduleTaskWeekDays Implements IScheduleTaskSettings.WeekDays
        Get
            Return _weekDays
        End Get
        Set(ByVal value As ScheduleTaskWeekDays)
            _weekDays = value
        End Set
    End Property

    <Xml.Serialization.XmlElement()> Public Property WeekPart() As ScheduleTaskWeekPart Implements IScheduleTaskSettings.WeekPart
        Get
            Return _weekPart
        End Get
        Set(ByVal value As ScheduleTaskWeekPart)
            _weekPart = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property WeeksInterval() As Integer Implements IScheduleTaskSettings.WeeksInterval
        Get
            Return _weeksInterval
        End Get
        Set(ByVal value As Integer)
            _weeksInterval = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property IdleInterval() As Integer Implements IScheduleTaskSettings.IdleInterval
        Get
            Return _idleInterval
        End Get
        Set(ByVal value As Integer)
            _idleInterval = value
        End Set
    End Property

    ''' <summary>
    ''' Resets the instance to a disabled daily schedule that starts about five minutes from now,
    ''' every day, with no end date and no repetition. LoadScheduleSettings also calls it when the
    ''' named task is missing or not associated with this program.
    ''' </summary>
    Public Sub InitializeDefaultScheduleSettings() Implements IScheduleTaskSettings.InitializeDefaultScheduleSettings
        EnableSchedule = False
        ' Builds the account as the domain environment variable, the separator, then the user-name
        ' environment variable. If a variable is unset, Environ yields an empty part.
        UserName = Environ(My.msgs.UserDomainVariable) & My.msgs.DomainSeparator & Environ(My.msgs.UserNameVariable)
        ' The mask placeholder is never sent to the service: Save skips writing the password while
        ' it still equals the mask.
        Password = My.msgs.PasswordMask
        _currentUserName = String.Empty
        ScheduleRunType = ScheduleTaskRunType.RunDaily
        ScheduleParameter = String.Empty
        ' Adds 300 seconds, so at 10:00 the start becomes 10:05 today. The resulting Date is
        ' converted to text, so StartTime holds a full date-and-time string until Load replaces it
        ' with the display format.
        StartTime = DateAdd(DateInterval.Second, 300, Date.Now)
        DaysInterval = 1
        WeeksInterval = 1
        SelectedWeekDays = My.msgs.DefaultWeekDays
        DayOfMonth = 1
        WeekPart = ScheduleTaskWeekPart.FirstWeek
        WeekDays = ScheduleTaskWeekDays.Monday
        StartDate = CStr(Date.Today)
        IdleInterval = 10
        StartDate = CStr(Date.Today)
        HasEndDate = False
        IsRepeated = False
        StopTaskIfStillRunning = ScheduleTaskStopType.DontKillJobAtDurationEnd
        SelectedMonths = String.Empty

        ' Appends months 1 to 11, each followed by the list separator, then month 12 with no
        ' trailing separator. The result is twelve upper-cased names joined by eleven separators.
        For Count As Integer = 1 To 11
            SelectedMonths = SelectedMonths & _monthNames(Count).ToUpper & My.msgs.ListSeparator
        Next Count
        SelectedMonths = SelectedMonths & _monthNames(12).ToUpper
    End Sub

    ''' <summary>
    ''' Reads the task's account, enabled flag, parameters and first trigger into this instance. The
    ''' existence check uses the product-association test, so a same-named task made by something
    ''' else is treated as absent and the instance is reset to defaults.
    ''' </summary>
    Public Sub LoadScheduleSettings() Implements IScheduleTaskSettings.LoadScheduleSettings
        Dim objService As Object = CreateObject(_jobSchedulerProgID)
        objService.Connect = _jobSchedulerHandle

        If Not IsTaskExists(ScheduleTaskName, True) Then
            EnableSchedule = False

            InitializeDefaultScheduleSettings()
            Exit Sub
        End If

        Dim objJob As Object = objService.Item(ScheduleTaskName)
        ' Only trigger 1 is read, which matches the single trigger Save creates with
        ' NewTrigger(1).
        Dim objlimit As Object = objJob.GetTrigger(1)
        ' These are Object locals because the late-bound Get methods fill them as ByRef out
        ' values. They shadow the properties of the same name, which is why the assignments below
        ' use the Me. prefix.
        Dim DaysInterval, WeeksInterval, MonthInterval, IdleInterval As Object
        Dim objTriggerType, weekDaysValue, monthsValue, objWeekPart, objWeekDays As Object
        Dim accountName As String

        ' Reading the account can throw, and a failure here becomes an empty account name instead
        ' of aborting the load.
        Try
            accountName = objJob.AccountName
        Catch ex As Exception
            accountName = String.Empty
        End Try

        Me.UserName = accountName
        ' Remembers the loaded account so that Save can tell whether the user changed it.
        _currentUserName = accountName
        EnableSchedule = IsTaskEnabled(ScheduleTaskName)
        ' The numeric trigger type is taken straight as the enum value. Save writes the literals 0
        ' to 7 per case, so a saved task loads back as the same run type only while the enum
        ' values match those literals.
        ScheduleRunType = objlimit.Type()
        ScheduleParameter = objJob.Parameters()

        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily
                objTriggerType = objlimit

                objTriggerType.GetDaily(DaysInterval)
                Me.DaysInterval = DaysInterval

            Case ScheduleTaskRunType.RunWeekly
                objTriggerType = objlimit
                objTriggerType.GetWeekly(WeeksInterval, weekDaysValue)
                Me.WeeksInterval = WeeksInterval
                Me.SelectedWeekDays = weekDaysValue

            Case ScheduleTaskRunType.RunMonthly
                objTriggerType = objlimit
                objTriggerType.GetMonthlyDate(MonthInterval, monthsValue)
                Me.DayOfMonth = MonthInterval

                ' A blank month list from the service leaves SelectedMonths as it already was on
                ' this instance.
                If Not (monthsValue.ToString.Trim = "") Then
                    Me.SelectedMonths = monthsValue.ToString
                End If

            Case ScheduleTaskRunType.RunMonthlyDayOfWeek
                objTriggerType = objlimit
                objTriggerType.GetMonthlyDOW(objWeekPart, objWeekDays, monthsValue)

                If Not (monthsValue.ToString.Trim = "") Then
                    Me.SelectedMonths = monthsValue.ToString
                End If

                ' The week part and week day come back as late-bound values and are converted to
                ' Integer before becoming enum values.
                Me.WeekPart = CInt(objWeekPart)

                Me.WeekDays = CInt(objWeekDays)
            Case ScheduleTaskRunType.RunOnce
                ' This raw boundary text is overwritten by the parsed short date in the next
                ' Select, which also covers RunOnce.
                Me.StartDate = objlimit.StartBoundary()

            Case ScheduleTaskRunType.RunAtStartup

            Case ScheduleTaskRunType.RunAtLogon

            Case ScheduleTaskRunType.RunOnIdle
                ' The idle minutes are read from the task, not from the trigger. The second out
                ' value lands in the local DaysInterval and is not stored on the instance.
                objJob.GetOnIdle(IdleInterval, DaysInterval)
                Me.IdleInterval = IdleInterval
        End Select

        ' Start date, start time, end date and repetition apply only to the five time-based types.
        ' Startup, logon and idle triggers clear the end-date and repetition flags instead.
        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, ScheduleTaskRunType.RunOnce
                ' ParseDate falls back to the current date when the text does not match the
                ' expected format, so an unreadable boundary shows as today.
                Me.StartDate = ParseDate(objlimit.StartBoundary()).ToShortDateString
                Me.StartTime = ParseTime(objlimit.StartTime).ToString(My.msgs.TimeDisplayFormat)
                ' An empty EndBoundary means no end date. In that case EndDate keeps whatever
                ' value it held before.
                HasEndDate = (objlimit.EndBoundary <> "")

                If HasEndDate Then
                    Me.EndDate = ParseDate(objlimit.EndBoundary).ToShortDateString
                End If

                Dim duration As Object, interval As Object, killatend As Object

                ' The three repetition values come back as ByRef out values and are copied into
                ' the advanced options.
                objlimit.GetRepetitionPattern(duration, interval, killatend)
                RepeatedCount = duration
                RepeatedDuration = interval
                StopTaskIfStillRunning = killatend

                ' Repetition counts as on only when both values are non-zero. For example, 60 and
                ' 0 gives IsRepeated = False.
                IsRepeated = (RepeatedCount <> 0) And (RepeatedDuration <> 0)
            Case Else
                HasEndDate = False
                IsRepeated = False
        End Select

        objlimit = Nothing
        objJob = Nothing
        objService = Nothing
    End Sub

    ''' <summary>
    ''' When the schedule is disabled, an existing associated task is deleted and nothing else is
    ''' written. When it is enabled, the task is created if absent, then its account, comment,
    ''' parameters and first trigger are written, the service is saved and the enabled flag is
    ''' applied. Save failures are shown in a message box rather than raised.
    ''' </summary>
    Public Sub SaveScheduleSettings() Implements IScheduleTaskSettings.SaveScheduleSettings
        Dim objService As Object = CreateObject(_jobSchedulerProgID)
        objService.Connect = _jobSchedulerHandle

        Dim bIsNewJob As Boolean = False

        ' A disabled schedule is deleted rather than saved as disabled. A delete failure is
        ' logged and raised to the caller.
        If Me.EnableSchedule Then
            ' bIsNewJob only chooses between the create and update error messages if the final
            ' save fails.
            If Not IsTaskExists(ScheduleTaskName, True) Then objService.NewTask(ScheduleTaskName) : bIsNewJob = True
        Else
            If IsTaskExists(ScheduleTaskName, True) Then
                Try
                    ' DeleteTask returns False and leaves the task in place when access is refused
                    ' or the task is running. Its result is not checked here, so Save returns
                    ' normally in that case.
                    DeleteTask(ScheduleTaskName)
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.DeleteTaskErrorMessage, ex.Message, My.msgs.TaskNameLabel & ScheduleTaskName)
                    Throw
                End Try
            End If

            Exit Sub
        End If

        Dim objlimit As Object
        ' Fetches the task just created by NewTask, or the existing one.
        Dim objJob As Object = objService.GetTask(ScheduleTaskName)
        Dim sScheduleExecutingPath As String = ScheduleTaskRunnerAbsolutePath

        ' The account is written only when UserName is non-empty and either differs from the
        ' loaded account or the password was flagged as changed. For example, an unchanged loaded
        ' account with HasPasswordChanged False leaves the task's account as it is. UserName must
        ' not be Nothing here, because its Length is read.
        If UserName.Length > 0 And ((Me.UserName <> _currentUserName) Or Me.HasPasswordChanged) Then

            objJob.AccountName = Me.UserName
            Dim AccountPassword As String

            ' A password is sent only when it is set, is not the mask placeholder and is not
            ' blank. After the defaults, the account can therefore change without a password being
            ' written.
            If Not (Me.Password Is Nothing) AndAlso (Me.Password <> My.msgs.PasswordMask And Me.Password.Trim <> "") Then

                AccountPassword = Me.Password
                objJob.Password = AccountPassword

            End If
        End If

        ' IsTaskExists compares the Comment against this exact quoted runner path, so changing
        ' this format stops existing tasks from being recognised.
        objJob.Comment = My.msgs.DoubleQuote & sScheduleExecutingPath & My.msgs.DoubleQuote

        ' By default the parameter is the quoted task name, which is the form IsTaskExists checks
        ' for. A custom parameter is used only when the default is switched off and the custom
        ' value is non-empty. Such a task can fail the association check unless
        ' SuppressTaskParameterCheck is True.
        If EnableDefaultScheduleParameter OrElse String.IsNullOrEmpty(ScheduleParameter) Then
            objJob.Parameters = My.msgs.DoubleQuote & ScheduleTaskName & My.msgs.DoubleQuote
        Else
            objJob.Parameters = Me.ScheduleParameter
        End If

        ' Trigger index 1 is the one LoadScheduleSettings reads back.
        objlimit = objJob.NewTrigger(1)

        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily
                objlimit.Type = 0 'Run Daily
                objlimit.SetDaily(DaysInterval)

            Case ScheduleTaskRunType.RunWeekly
                objlimit.Type = 1 'Run Weekly

                objlimit.SetWeekly(Me.WeeksInterval, Me.SelectedWeekDays)

            Case ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek
                ' An empty month list is filled with all twelve months before it is sent. This
                ' also changes the instance's SelectedMonths.
                If SelectedMonths = "" Then
                    For Count As Integer = 1 To 11
                        SelectedMonths = SelectedMonths & _monthNames(Count).ToUpper & My.msgs.ListSeparator
                    Next Count
                    SelectedMonths = SelectedMonths & UCase(_monthNames(12))
                End If

                If (Me.ScheduleRunType = Schedule.ScheduleTaskRunType.RunMonthly) Then
                    objlimit.Type = 2 'Run Monthly
                    objlimit.SetMonthlyDate(Me.DayOfMonth, Me.SelectedMonths)
                ElseIf (Me.ScheduleRunType = Schedule.ScheduleTaskRunType.RunMonthlyDayOfWeek) Then
                    objlimit.Type = 3 'Run Monthly Day of Week

                    objlimit.SetMonthlyDOW(Me.WeekPart, Me.WeekDays, Me.SelectedMonths)
                End If

            Case ScheduleTaskRunType.RunOnce
                objlimit.Type = 4 'Run Once
                ' This value is replaced by the invariant-format date written in the next Select.
                objlimit.StartBoundary = StartDate

            Case ScheduleTaskRunType.RunAtStartup
                objlimit.Type = 5 'Run At startup

            Case ScheduleTaskRunType.RunAtLogon
                objlimit.Type = 6 'Run At Logon

            Case ScheduleTaskRunType.RunOnIdle
                objlimit.Type = 7 'Run On Idle
                ' The idle minutes are passed as both arguments.
                objJob.SetOnIdle(Me.IdleInterval, Me.IdleInterval)
        End Select

        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, ScheduleTaskRunType.RunOnce
                ' StartDate is parsed in the current culture by Convert.ToDateTime, then written
                ' with the invariant culture in the trigger format. This line is outside the Try,
                ' so an unparsable date throws to the caller before anything is saved.
                objlimit.StartBoundary = Convert.ToDateTime(StartDate).ToString(My.msgs.TriggerDateFormat, System.Globalization.CultureInfo.InvariantCulture)

                ' The stored string is passed through unchanged. After the defaults it holds full
                ' date-and-time text, and after Load it holds the display time format.
                objlimit.StartTime = StartTime

                If HasEndDate Then
                    objlimit.EndBoundary = Convert.ToDateTime(EndDate).ToString(My.msgs.TriggerDateFormat, System.Globalization.CultureInfo.InvariantCulture)
                Else
                    ' An empty boundary is what Load reads back as having no end date.
                    objlimit.EndBoundary = ""
                End If

                If IsRepeated Then
                    objlimit.SetRepetitionPattern(RepeatedDuration, RepeatedCount, StopTaskIfStillRunning)
                Else
                    ' Zeros clear any pattern left on the task from an earlier save.
                    objlimit.SetRepetitionPattern(0, 0, 0)
                End If

            Case Else
                objlimit.EndBoundary = ""
                objlimit.SetRepetitionPattern(0, 0, 0)
        End Select

        ' SetTaskEnabled catches and logs its own errors, so this handler in practice reports
        ' failures of objService.Save.
        Try
            objService.Save()
            ' SetTaskEnabled opens its own service object, edits the flags and calls Save again.
            SetTaskEnabled(ScheduleTaskName, EnableSchedule)
        Catch ex As Exception
            Dim errorResourceManager As System.Resources.ResourceManager
            ' The Japanese resource set is chosen by the error log writer's product language;
            ' every other language uses the default resource base.
            If ErrorLog.ActiveErrorLogWriter.ProductLanguageCode = LanguageID.JAPANESE Then
                errorResourceManager = New System.Resources.ResourceManager(My.msgs.JapaneseResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)
            Else
                errorResourceManager = New System.Resources.ResourceManager(My.msgs.ResourceBaseName, System.Reflection.Assembly.GetExecutingAssembly)
            End If

            ' The message shows the create or update text, the reason text and the exception
            ' message. The exception is not rethrown, so callers see a normal return.
            If bIsNewJob Then
                MessageBox.Show(errorResourceManager.GetString(My.msgs.CreateTaskErrorKey) & My.msgs.MessageSeparator & errorResourceManager.GetString(My.msgs.TaskErrorReasonKey) & My.msgs.DetailSeparator & ex.Message, Me.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show(errorResourceManager.GetString(My.msgs.UpdateTaskErrorKey) & My.msgs.MessageSeparator & errorResourceManager.GetString(My.msgs.TaskErrorReasonKey) & My.msgs.DetailSeparator & ex.Message, Me.ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End Try
    End Sub
#End Region

#Region " ISchedulePasswordSettings "
    ''' <summary>
    ''' True only when the flag is set and the stored password is empty. The getter throws if the
    ''' password is Nothing.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Property IsErrorAccount() As Boolean Implements ISchedulePasswordSettings.IsErrorAccount
        Get
            Return _isErrorAccount And (_password.Length = 0)
        End Get
        Set(ByVal value As Boolean)
            _isErrorAccount = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property Password() As String Implements ISchedulePasswordSettings.Password
        Get
            Return _password
        End Get
        Set(ByVal value As String)
            ' Assigning Nothing stores it and then throws when Length is read. An empty value
            ' marks the account as in error, and any other value clears that mark.
            _password = value
            _isErrorAccount = (value.Length = 0)
        End Set
    End Property

    <Xml.Serialization.XmlIgnore()> Public Property HasPasswordChanged() As Boolean Implements ISchedulePasswordSettings.HasPasswordChanged
        Get
            Return _hasPasswordChanged
        End Get
        Set(ByVal value As Boolean)
            _hasPasswordChanged = value
        End Set
    End Property
#End Region

#Region " IScheduleMonth Properties "
    ''' <summary>
    ''' A list of month names joined by the list separator. It is passed unchanged to SetMonthlyDate
    ''' and SetMonthlyDOW, and replaced by the service's text on Load when that text is non-blank.
    ''' </summary>
    <Xml.Serialization.XmlElement()> Public Property SelectedMonths() As String Implements IScheduleMonthOptions.SelectedMonths
        Get
            Return _selectedMonths
        End Get
        Set(ByVal value As String)
            _selectedMonths = value
        End Set
    End Property
#End Region

#Region " IScheduleTask Advanced Properties "
    ''' <summary>
    ''' Holds a date as text. Load writes it as a current-culture short date, and Save parses it
    ''' back with Convert.ToDateTime.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property StartDate() As String Implements IScheduleAdvancedOptions.StartDate
        Get
            Return _startDate
        End Get
        Set(ByVal value As String)
            _startDate = value
        End Set
    End Property

    ''' <summary>
    ''' Controls whether Save writes EndDate or an empty EndBoundary.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property HasEndDate() As Boolean Implements IScheduleAdvancedOptions.HasEndDate
        Get
            Return _hasEndDate
        End Get
        Set(ByVal value As Boolean)
            _hasEndDate = value
        End Set
    End Property

    ''' <summary>
    ''' Read by Save only when HasEndDate is True, and it must parse as a date then.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property EndDate() As String Implements IScheduleAdvancedOptions.EndDate
        Get
            Return _endDate
        End Get
        Set(ByVal value As String)
            _endDate = value
        End Set
    End Property

    ''' <summary>
    ''' Save sends RepeatedCount and RepeatedDuration only when this is True; otherwise it sends
    ''' zeros.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property IsRepeated() As Boolean Implements IScheduleAdvancedOptions.IsRepeated
        Get
            Return _isRepeated
        End Get
        Set(ByVal value As Boolean)
            _isRepeated = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property RepeatedCount() As Integer Implements IScheduleAdvancedOptions.RepeatedCount
        Get
            Return _repeatedCount
        End Get
        Set(ByVal value As Integer)
            _repeatedCount = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property RepeatedDuration() As Integer Implements IScheduleAdvancedOptions.RepeatedDuration
        Get
            Return _repeatedDuration
        End Get
        Set(ByVal value As Integer)
            _repeatedDuration = value
        End Set
    End Property

    <Xml.Serialization.XmlAttribute()> Public Property StopTaskIfStillRunning() As ScheduleTaskStopType Implements IScheduleAdvancedOptions.StopTaskIfStillRunning
        Get
            Return _stopTaskIfStillRunning
        End Get
        Set(ByVal value As ScheduleTaskStopType)
            _stopTaskIfStillRunning = value
        End Set
    End Property
#End Region

#Region " Advance Properties "
    ''' <summary>
    ''' Used as the caption of the warning box that Save shows when saving fails.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property ScheduleTaskDescription() As String Implements IScheduleAppliable.ScheduleTaskDescription
        Get
            Return _scheduleTaskDescription
        End Get
        Set(ByVal value As String)
            _scheduleTaskDescription = value
        End Set
    End Property

    ''' <summary>
    ''' Looks the name up in the list returned by GetRunningTasks, ignoring case. With association
    ''' checking on, a match also requires the Comment to equal the quoted runner path and the
    ''' Parameters to equal the quoted task name, both compared trimmed and upper-cased. The first
    ''' name match decides the result, and any failure is logged and returns False.
    ''' </summary>
    Public Shared Function IsTaskExists(ByVal strTaskName As String, Optional ByVal CheckProductAssociation As Boolean = True) As Boolean
        Dim objService As Object
        Dim objCount As Object
        Dim sJobName As String = strTaskName
        Dim isExists As Boolean = False

        Try
            objService = CreateObject(_jobSchedulerProgID)
            objService.Connect = _jobSchedulerHandle
            ' The count comes back as a ByRef out value, and the loop bound comes from UBound of
            ' the returned list.
            Dim objJobList As Object = objService.GetRunningTasks(objCount)

            ' The job extension is appended only for comparison with the list; the parameter check
            ' below still uses the name as passed in. For example, a name without the extension is
            ' matched as that name plus the extension.
            If Not strTaskName.Trim.ToLower.EndsWith(My.msgs.JobFileExtension) Then
                sJobName = strTaskName & My.msgs.JobFileExtension
            End If

            Dim JobCount As Integer

            For JobCount = 0 To UBound(objJobList)
                If LCase(objJobList(JobCount)) = LCase(sJobName) Then
                    If CheckProductAssociation Then
                        Dim objJob As Object = objService.Item(sJobName)

                        ' A listed name that cannot be fetched is skipped, and the scan continues.
                        If objJob Is Nothing Then
                            Continue For
                        End If

                        Dim sCommand As String = CStr(objJob.Parameters())
                        Dim sExecutingPath As String = CStr(objJob.Comment())

                        If SuppressTaskParameterCheck Then
                            ' Only the runner path is compared, and the scan stops at this first
                            ' matching name.
                            isExists = (sExecutingPath.ToUpper.Trim = (My.msgs.DoubleQuote & ScheduleTaskRunnerAbsolutePath & My.msgs.DoubleQuote).ToUpper.Trim)
                            Exit For
                        End If

                        If (sExecutingPath.ToUpper.Trim = (My.msgs.DoubleQuote & ScheduleTaskRunnerAbsolutePath & My.msgs.DoubleQuote).ToUpper.Trim) AndAlso (sCommand.ToUpper.Trim = Pelvera.Windows.Application.Text.StringFormat.DoubleQuotes(strTaskName.ToUpper.Trim)) Then
                            isExists = True
                        Else
                            isExists = False
                        End If

                        ' The scan stops after the first matching name, even when the association
                        ' check failed.
                        Exit For
                    Else
                        isExists = True
                        Exit For
                    End If
                End If
            Next

            objJobList = Nothing
        Catch ex As Exception
            ' Callers cannot tell a failed lookup from a missing task, since both return False.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.TaskExistsErrorMessage, strTaskName, ex.Message)
        Finally
            objService = Nothing
        End Try

        Return isExists
    End Function

    ''' <summary>
    ''' Returns True when the task exists, passes the association check and its status flag text
    ''' does not contain the disabled flag. A missing task or any error returns False.
    ''' </summary>
    Public Shared Function IsTaskEnabled(ByVal strTaskName As String) As Boolean
        Dim objService As Object
        Dim objJob As Object
        Dim isEnabled As Boolean = False

        Dim TaskFunction As Object
        Dim SpacePosition As Object

        Try
            objService = CreateObject(_jobSchedulerProgID)
            If Not objService Is Nothing And IsTaskExists(strTaskName) Then
                objService.Connect = _jobSchedulerHandle
                objJob = objService.GetTask(strTaskName)
                ' GetStatus fills the flag text and a second value, and only the flag text is
                ' used.
                objJob.GetStatus(TaskFunction, SpacePosition)

                isEnabled = (InStr(CStr(TaskFunction), My.msgs.DisabledFlag) = 0)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.TaskEnabledErrorMessage, strTaskName, ex.Message)
        Finally
            objJob = Nothing
            objService = Nothing
        End Try

        Return isEnabled
    End Function

    ''' <summary>
    ''' Adds or removes the disabled flag in the task's flag text, then saves. Enabling removes
    ''' every occurrence and then drops one leading separator left at the start of the trimmed text.
    ''' Disabling appends the list separator and the flag, or just the flag when the text is blank.
    ''' Errors are logged, not thrown.
    ''' </summary>
    Public Shared Sub SetTaskEnabled(ByVal strTaskName As String, ByVal bEnabled As Boolean)
        Dim objService As Object
        Dim objJob As Object
        Dim TaskFunction As Object
        Dim SpacePosition As Object

        Try
            objService = CreateObject(_jobSchedulerProgID)
            If Not objService Is Nothing And IsTaskExists(strTaskName) Then
                objService.Connect = _jobSchedulerHandle
                objJob = objService.GetTask(strTaskName)

                objJob.GetStatus(TaskFunction, SpacePosition)

                If bEnabled Then
                    ' InStr returns the flag's position, and any non-zero position converts to
                    ' True here.
                    If InStr(CStr(TaskFunction), My.msgs.DisabledFlag) Then
                        TaskFunction = Replace(TaskFunction, My.msgs.DisabledFlag, "")

                        If Mid(Trim(CStr(TaskFunction)), 1, 1) = My.msgs.LeadingSeparator Then
                            TaskFunction = Mid(Trim(CStr(TaskFunction)), 2)
                        End If
                    End If
                Else
                    If InStr(CStr(TaskFunction), My.msgs.DisabledFlag) = 0 Then
                        If Trim(TaskFunction) <> String.Empty Then TaskFunction = TaskFunction & My.msgs.ListSeparator
                        TaskFunction = TaskFunction & My.msgs.DisabledFlag
                    End If
                End If

                ' The rebuilt flag text is written and then persisted by the service's own Save.
                objJob.SetFlags(TaskFunction, 1)
                objService.Save()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.SetTaskEnabledErrorMessage, strTaskName, bEnabled, ex.Message)
        Finally
            objJob = Nothing
            objService = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only a task that exists, passes the association check, does not refuse access and is
    ''' not running, and returns whether it deleted. There is no Catch, so errors from creating,
    ''' connecting or deleting reach the caller; Save logs such errors and rethrows them.
    ''' </summary>
    Public Shared Function DeleteTask(ByVal strTaskName As String) As Boolean
        Dim isDeleted As Boolean = False
        Dim objService As Object

        Try
            objService = CreateObject(_jobSchedulerProgID)

            objService.Connect = _jobSchedulerHandle

            ' Each of these checks creates and connects its own service object.
            If objService Is Nothing = False AndAlso IsTaskExists(strTaskName) AndAlso (Not IsTaskAccessDenied(strTaskName) And Not IsTaskRunning(strTaskName)) Then
                objService.DeleteTask(strTaskName)
                isDeleted = True
            End If
        Finally
            objService = Nothing
        End Try

        Return isDeleted
    End Function

    ''' <summary>
    ''' Returns True only when GetTask throws with the single HRESULT compared below. Success, or
    ''' any other failure, returns False without logging.
    ''' </summary>
    Public Shared Function IsTaskAccessDenied(ByVal strTaskName As String) As Boolean
        Dim objService As Object
        Dim objJob As Object
        Dim isAccessDenied As Boolean = False

        Try
            objService = CreateObject(_jobSchedulerProgID)
            objService.Connect = _jobSchedulerHandle
            objJob = objService.GetTask(strTaskName)

        Catch ex As Exception
            If Marshal.GetHRForException(ex) = &H80070005 Then
                isAccessDenied = True
            End If
        Finally
            objService = Nothing
            objJob = Nothing
        End Try

        Return isAccessDenied
    End Function

    ''' <summary>
    ''' Strips the status prefix, trims the text and compares it exactly with the running-status
    ''' text. An error is logged and returns False, and DeleteTask then treats the task as not
    ''' running.
    ''' </summary>
    Public Shared Function IsTaskRunning(ByVal strTaskName As String) As Boolean
        Dim objService As Object
        Dim objJob As Object
        Dim strStatus As String
        Dim isRunning As Boolean = False

        Try
            objService = CreateObject(_jobSchedulerProgID)
            objService.Connect = _jobSchedulerHandle
            objJob = objService.Item(strTaskName)
            strStatus = objJob.Status().ToString().Replace(My.msgs.StatusPrefix, "").Trim()
            isRunning = (strStatus = My.msgs.RunningStatus)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.TaskRunningErrorMessage, strTaskName, ex.Message)
        Finally
            objJob = Nothing
            objService = Nothing
        End Try

        Return isRunning
    End Function

    ''' <summary>
    ''' Returns an empty string for a Nothing job, and the never-run text for the never-run value.
    ''' Otherwise it parses the raw time with the invariant run-time format and rebuilds it as a
    ''' current-culture short date, separator and short time. If parsing fails, the error is logged
    ''' and the separator-replaced raw text is returned.
    ''' </summary>
    Public Shared Function GetLastRunTime(ByVal objJob As Object) As String
        Dim strLastRunTime As String = String.Empty

        Try
            If Not (objJob Is Nothing) Then
                strLastRunTime = objJob.LastRunTime().ToString().Trim().Replace(My.msgs.RawDateTimeSeparator, My.msgs.DateTimeSeparator)

                If strLastRunTime = My.msgs.NeverRunValue Then
                    strLastRunTime = My.msgs.NeverRunText
                Else
                    Dim dtLastRunTime As DateTime = DateTime.ParseExact(strLastRunTime, My.msgs.RunTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
                    strLastRunTime = dtLastRunTime.ToShortDateString() + My.msgs.DateTimeSeparator + dtLastRunTime.ToShortTimeString()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.LastRunTimeErrorMessage, ex.Message)
        End Try

        Return strLastRunTime
    End Function

    ''' <summary>
    ''' Works like GetLastRunTime but reads NextRunTime, with the same fallbacks for a Nothing job,
    ''' the never-run value and unparsable text.
    ''' </summary>
    Public Shared Function GetNextRunTime(ByVal objJob As Object) As String
        Dim strNextRunTime As String = String.Empty

        Try
            If Not (objJob Is Nothing) Then
                strNextRunTime = objJob.NextRunTime().ToString().Trim().Replace(My.msgs.RawDateTimeSeparator, My.msgs.DateTimeSeparator)

                If strNextRunTime = My.msgs.NeverRunValue Then
                    strNextRunTime = My.msgs.NeverRunText
                Else
                    Dim dtNextRunTime As DateTime = DateTime.ParseExact(strNextRunTime, My.msgs.RunTimeFormat, System.Globalization.CultureInfo.InvariantCulture)
                    strNextRunTime = dtNextRunTime.ToShortDateString() + My.msgs.DateTimeSeparator + dtNextRunTime.ToShortTimeString()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.NextRunTimeErrorMessage, ex.Message)
        End Try

        Return strNextRunTime
    End Function

    ''' <summary>
    ''' When the job reports a last run status, GetExitCode fills two out values and the second is
    ''' returned as trimmed text. In every other case, and after a logged error, the result is an
    ''' empty string.
    ''' </summary>
    Public Shared Function GetLastRunStatusDescription(ByVal objJob As Object) As String
        Dim lastResult As Object
        Dim lastRunTime As Object

        Try
            If Not (objJob Is Nothing) Then
                If Not (objJob.LastRunStatus() Is Nothing) Then
                    objJob.GetExitCode(lastResult, lastRunTime)
                    Return lastRunTime.ToString().Trim()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.msgs.ClassDescription, My.msgs.LastRunStatusErrorMessage, ex.Message)
        End Try

        Return String.Empty
    End Function
#End Region

#Region " Schedule Process Instance Settings "
    ''' <summary>
    ''' Shared, so it changes the association check for every IsTaskExists call, including those
    ''' made by IsTaskEnabled, SetTaskEnabled and DeleteTask.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> Public Shared Property SuppressTaskParameterCheck() As Boolean
        Get
            Return _suppressTaskParameterCheck
        End Get
        Set(ByVal value As Boolean)
            _suppressTaskParameterCheck = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, which makes Save write the quoted task name as Parameters even when
    ''' ScheduleParameter is set.
    ''' </summary>
    <Xml.Serialization.XmlAttribute()> Public Property EnableDefaultScheduleParameter() As Boolean
        Get
            Return _enableDefaultScheduleParameter
        End Get
        Set(ByVal value As Boolean)
            _enableDefaultScheduleParameter = value
        End Set
    End Property

    ''' <summary>
    ''' Redirects every later service connection in the process, for all instances and all shared
    ''' helpers.
    ''' </summary>
    Public Shared Sub AssociateProductScheduleHandle(ByVal schedulerProgID As String, ByVal handle As Object)
        _jobSchedulerProgID = schedulerProgID
        _jobSchedulerHandle = CStr(handle)
    End Sub

    ''' <summary>
    ''' Restores the same resource defaults the shared fields start with.
    ''' </summary>
    Public Shared Sub ResetToDefaultScheduleHandle()
        _jobSchedulerProgID = My.msgs.DefaultSchedulerProgId
        _jobSchedulerHandle = My.msgs.DefaultSchedulerHandle
    End Sub
#End Region

#Region " Private Routines "
    ''' <summary>
    ''' Parses with the exact date format in the invariant culture. Any failure yields the current
    ''' date and time, so callers cannot tell bad text from today.
    ''' </summary>
    Private Function ParseDate(ByVal dateValue As String) As Date
        Dim result As Date = Date.Now

        Try
            result = DateTime.ParseExact(dateValue, My.msgs.DateFormat, System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            result = Date.Now
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Parses the exact time format as local time. A failure yields the current time, which Load
    ''' then shows as the start time.
    ''' </summary>
    Private Function ParseTime(ByVal timeValue As String) As Date
        Dim result As Date = Date.Now

        Try
            result = DateTime.ParseExact(timeValue, My.msgs.TimeFormat, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.AssumeLocal)
        Catch ex As Exception
            result = Date.Now
        End Try

        Return result
    End Function
#End Region

End Class
End Namespace
