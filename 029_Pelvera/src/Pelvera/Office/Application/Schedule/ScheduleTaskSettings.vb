' Holds one scheduled task's settings for XML persistence and moves them to and from a job
' scheduler, which it reaches through late-bound calls on an object created from a ProgID.
' LoadScheduleSettings fills the properties from the named task: its account, its first trigger,
' its dates and its repetition. SaveScheduleSettings uses those properties to create, update or
' delete that task, then commits and applies the enabled state. The shared helpers each create
' their own scheduler object and set the shared handle on it; most of them log failures and return
' a default instead of throwing. The ProgID, handle, runner path and parameter-check switch are
' shared by all instances, so changing them affects every later call.
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Globalization
Imports App.Logging
Imports App.Scheduling.UI
Imports MacroDialogs

Namespace Pelvera.Office.Application.Schedule
''' <summary>
''' Password, IsErrorAccount, HasPasswordChanged and SuppressTaskParameterCheck carry XmlIgnore, so
''' they are not written to XML and must be set in code after deserializing.
''' </summary>
<Serializable> <System.Xml.Serialization.XmlType("ScheduleTaskSettings", Namespace := "http://schemas.pelvera.com/application/schedule/")> Public Class ScheduleTaskSettings
        Implements IScheduleTaskSettings, ITaskAccountSettings, IMonthlySchedule, IScheduleRepetition

        ''' <summary>
        ''' One runner path serves every instance: SaveScheduleSettings writes it as each task's
        ''' program, and TaskExists compares each task's program against it.
        ''' </summary>
        Private Shared _scheduleTaskRunnerAbsolutePath As String
        Private _scheduleTaskName As String
        Private _scheduleTaskType As Integer
        Private _scheduleParameter As String
        Private _enableSchedule As Boolean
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
        Private _isErrorAccount As Boolean
        Private _password As String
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

        ''' <summary>
        ''' ProgID used by every CreateObject call in this class; SetSchedulerConnection replaces it
        ''' and ResetSchedulerConnection restores this initial value.
        ''' </summary>
        Private Shared _jobSchedulerProgID As String = LocalizedText.Φ()

        ''' <summary>
        ''' Assigned through the jx member right after each scheduler object is created, before any
        ''' task lookup is made on it.
        ''' </summary>
        Private Shared _jobSchedulerHandle As String = LocalizedText.Χ()
        ''' <summary>
        ''' Both constructors end in InitializeDefaultScheduleSettings, so a new instance holds
        ''' defaults, not the scheduler's state, until LoadScheduleSettings runs.
        ''' </summary>
        Public Sub New()
            ScheduleTaskName = LocalizedText.Υ()
            ScheduleTaskType = 0
            InitializeDefaultScheduleSettings()

        End Sub

        Public Sub New(ByVal taskName As String, ByVal taskType As Integer)
            ScheduleTaskName = taskName
            ScheduleTaskType = taskType
            InitializeDefaultScheduleSettings()

        End Sub

        <System.Xml.Serialization.XmlElement()> Public Shared Property ScheduleTaskRunnerAbsolutePath() As String
            Get
                Return ScheduleTaskSettings._scheduleTaskRunnerAbsolutePath
            End Get
            Set(ByVal Value As String)
                ScheduleTaskSettings._scheduleTaskRunnerAbsolutePath = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement()> Public Property ScheduleTaskName() As String Implements IScheduleTaskSettings.ScheduleTaskName
            Get
                Return _scheduleTaskName
            End Get
            Set(ByVal Value As String)
                _scheduleTaskName = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlElement()> Public Property ScheduleTaskType() As Integer Implements IScheduleTaskSettings.ScheduleTaskType
            Get
                Return _scheduleTaskType
            End Get
            Set(ByVal Value As Integer)
                _scheduleTaskType = Value
            End Set
        End Property

        ' Parameter string to be passed to the Command line
        <System.Xml.Serialization.XmlElement()> Public Property ScheduleParameter() As String Implements IScheduleTaskSettings.ScheduleParameter
            Get
                Return _scheduleParameter
            End Get
            Set(ByVal Value As String)
                _scheduleParameter = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property EnableSchedule() As Boolean Implements IScheduleTaskSettings.EnableSchedule
            Get
                Return _enableSchedule
            End Get
            Set(ByVal Value As Boolean)
                _enableSchedule = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property UserName() As String Implements IScheduleTaskSettings.UserName
            Get
                Return _userName
            End Get
            Set(ByVal Value As String)
                _userName = Value
            End Set
        End Property

        <XmlElement()> Public Property ScheduleRunType() As ScheduleTaskRunType Implements IScheduleTaskSettings.ScheduleRunType
            Get
                Return Me._runType
            End Get
            Set(ByVal Value As ScheduleTaskRunType)
                Me._runType = Value
            End Set
        End Property

        <XmlAttribute()> Public Property DayOfMonth() As Integer Implements IScheduleTaskSettings.DayOfMonth
            Get
                Return Me._dayOfMonth
            End Get
            Set(ByVal Value As Integer)
                Me._dayOfMonth = Value
            End Set
        End Property

        <XmlAttribute()> Public Property DaysInterval() As Integer Implements IScheduleTaskSettings.DaysInterval
            Get
                Return Me._daysInterval
            End Get
            Set(ByVal Value As Integer)
                Me._daysInterval = Value
            End Set
        End Property

        <XmlElement()> Public Property SelectedWeekDays() As String Implements IScheduleTaskSettings.SelectedWeekDays
            Get
                Return Me._selectedWeekDays
            End Get
            Set(ByVal Value As String)
                Me._selectedWeekDays = Value
            End Set
        End Property

        <XmlAttribute()> Public Property StartTime() As String Implements IScheduleTaskSettings.StartTime
            Get
                Return Me._startTime
            End Get
            Set(ByVal Value As String)
                Me._startTime = Value
            End Set
        End Property

        <XmlElement()> Public Property WeekDays() As ScheduleTaskWeekDays Implements IScheduleTaskSettings.WeekDays
            Get
                Return Me._weekDays
            End Get
            Set(ByVal Value As ScheduleTaskWeekDays)
                Me._weekDays = Value
            End Set
        End Property

        <XmlElement()> Public Property WeekPart() As ScheduleTaskWeekPart Implements IScheduleTaskSettings.WeekPart
            Get
                Return Me._weekPart
            End Get
            Set(ByVal Value As ScheduleTaskWeekPart)
                Me._weekPart = Value
            End Set
        End Property

        <XmlAttribute()> Public Property WeeksInterval() As Integer Implements IScheduleTaskSettings.WeeksInterval
            Get
                Return Me._weeksInterval
            End Get
            Set(ByVal Value As Integer)
                Me._weeksInterval = Value
            End Set
        End Property

        <XmlAttribute()> Public Property IdleInterval() As Integer Implements IScheduleTaskSettings.IdleInterval
            Get
                Return Me._idleInterval
            End Get
            Set(ByVal Value As Integer)
                Me._idleInterval = Value
            End Set
        End Property
        ''' <summary>
        ''' Resets the schedule to a disabled daily run on the current account, with all twelve
        ''' months selected and a start time 300 seconds from now; for example, called at 10:00:00
        ''' it gives 10:05:00. It also clears _currentUserName, so the next save treats any
        ''' non-empty UserName as a changed account and writes it.
        ''' </summary>
        Public Sub InitializeDefaultScheduleSettings() Implements IScheduleTaskSettings.InitializeDefaultScheduleSettings
            EnableSchedule = False
            UserName = Environ(LocalizedText.Γ()) & LocalizedText.Δ() & Environ(LocalizedText.Ε())
            ' SaveScheduleSettings refuses to send this exact value as a password, so the default
            ' set here never reaches the scheduler.
            Password = LocalizedText.ke()
            Me._currentUserName = String.Empty
            ScheduleRunType = ScheduleTaskRunType.RunDaily
            ScheduleParameter = String.Empty
            StartTime = DateAdd(DateInterval.Second, 300, DateTime.Now)
            DaysInterval = 1
            WeeksInterval = 1
            SelectedWeekDays = LocalizedText.Ζ()
            DayOfMonth = 1
            WeekPart = ScheduleTaskWeekPart.FirstWeek
            WeekDays = ScheduleTaskWeekDays.Monday
            StartDate = DateTime.Today
            IdleInterval = 10
            StartDate = DateTime.Today
            HasEndDate = False
            IsRepeated = False
            StopTaskIfStillRunning = ScheduleTaskStopType.DontKillJobAtDurationEnd
            SelectedMonths = String.Empty
            ' Months 1 to 11 are each followed by the km separator and month 12 is added alone
            ' below, giving 12 upper-cased names and 11 separators with none trailing; slot 0 of
            ' _monthNames is skipped.
            For Index As Integer = 1 To 11
                SelectedMonths = SelectedMonths & _monthNames(Index).ToUpper & LocalizedText.km()
            Next
            SelectedMonths = SelectedMonths & _monthNames(12).ToUpper
        End Sub
        ''' <summary>
        ''' Reads the named task back from the scheduler. If TaskExists rejects the task, the
        ''' instance is reset to defaults instead. This includes a task with the same name that
        ''' fails TaskExists's program and parameter checks.
        ''' </summary>
        Public Sub LoadScheduleSettings() Implements IScheduleTaskSettings.LoadScheduleSettings
            ' Every scheduler access in this class starts the same way: create the object from the
            ' shared ProgID, then assign the shared handle through jx before any lookup.
            Dim jobScheduler As Object = CreateObject(_jobSchedulerProgID)
            CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
            If TaskExists(ScheduleTaskName) = False Then
                EnableSchedule = False
                ' A missing or non-matching task leaves the instance at defaults, not at whatever
                ' values it held before the load.
                InitializeDefaultScheduleSettings()
                Exit Sub
            End If
            Dim task As Object = CallByName(jobScheduler, LocalizedText.Έ(), CallType.Get, ScheduleTaskName)
            ' Only trigger number 1 is read, so any further triggers on the task do not affect
            ' these settings.
            Dim taskObject As Object = CallByName(task, LocalizedText.Ή(), CallType.Get, 1)
            Dim taskAccountInformation As String
            ' If reading the account fails, the user name becomes empty and the rest of the load
            ' continues.
            Try
                taskAccountInformation = CStr(CallByName(task, LocalizedText.kd(), CallType.Get))
            Catch ex As Exception
                taskAccountInformation = ""
            End Try
            UserName = taskAccountInformation
            ' Remembering the loaded account lets SaveScheduleSettings skip rewriting it when
            ' UserName is unchanged and no new password was entered.
            Me._currentUserName = taskAccountInformation
            EnableSchedule = IsTaskEnabled(ScheduleTaskName)
            ' The trigger's numeric type becomes ScheduleRunType directly, so it must match the
            ' literal numbers SaveScheduleSettings writes for each run type.
            Me.ScheduleRunType = CInt(CallByName(taskObject, LocalizedText.kj(), CallType.Get))
            Me.ScheduleParameter = CStr(CallByName(task, LocalizedText.kh(), CallType.Get))

            Dim triggerValue1 As Object
            Dim triggerValue2 As Object
            Dim triggerValue3 As Object
            ' Each late-bound method below receives one of these arrays as its whole argument
            ' list. Values that the call writes back are read from the array's elements afterward,
            ' which is why results are copied out of the array rather than from the local
            ' variables.
            Dim triggerArguments As Object()

            Select Case ScheduleRunType
                Case ScheduleTaskRunType.RunDaily
                    triggerArguments = New Object() {triggerValue1}
                    CallByName(taskObject, LocalizedText.Ί(), CallType.Method, triggerArguments)
                    triggerValue1 = triggerArguments(0)
                    Me.DaysInterval = CInt(triggerValue1)
                Case ScheduleTaskRunType.RunWeekly
                    triggerArguments = New Object() {triggerValue1, triggerValue2}
                    CallByName(taskObject, LocalizedText.Ό(), CallType.Method, triggerArguments)
                    triggerValue1 = triggerArguments(0)
                    triggerValue2 = triggerArguments(1)
                    Me.WeeksInterval = CInt(triggerValue1)
                    Me.SelectedWeekDays = CStr(triggerValue2)
                Case ScheduleTaskRunType.RunMonthly
                    triggerArguments = New Object() {triggerValue1, triggerValue2}
                    CallByName(taskObject, LocalizedText.Ύ(), CallType.Method, triggerArguments)
                    triggerValue1 = triggerArguments(0)
                    triggerValue2 = triggerArguments(1)
                    Me.DayOfMonth = CInt(triggerValue1)
                    ' A blank month list from the scheduler leaves SelectedMonths as it already
                    ' was.
                    If triggerValue2.ToString().Trim() <> "" Then Me.SelectedMonths = triggerValue2.ToString()
                Case ScheduleTaskRunType.RunMonthlyDayOfWeek
                    triggerArguments = New Object() {triggerValue1, triggerValue2, triggerValue3}
                    CallByName(taskObject, LocalizedText.Ώ(), CallType.Method, triggerArguments)
                    triggerValue1 = triggerArguments(0)
                    triggerValue2 = triggerArguments(1)
                    triggerValue3 = triggerArguments(2)
                    If triggerValue3.ToString().Trim() <> "" Then Me.SelectedMonths = triggerValue3.ToString()
                    Me.WeekPart = CType(triggerValue1, ScheduleTaskWeekPart)
                    Me.WeekDays = CType(triggerValue2, ScheduleTaskWeekDays)
                Case ScheduleTaskRunType.RunOnce
                    ' This raw value is overwritten by the parsed short date in the second Select
                    ' below.
                    Me.StartDate = CStr(CallByName(taskObject, LocalizedText.ko(), CallType.Get))
                ' Startup and logon triggers carry no further settings to read.
                Case ScheduleTaskRunType.RunAtStartup
                Case ScheduleTaskRunType.RunAtLogon
                Case ScheduleTaskRunType.RunOnIdle
                    triggerArguments = New Object() {triggerValue1, triggerValue2}
                    ' Idle values are read from the task, not the trigger, and only the first
                    ' returned value is kept.
                    CallByName(task, LocalizedText.ΐ(), CallType.Method, triggerArguments)
                    triggerValue1 = triggerArguments(0)
                    triggerValue2 = triggerArguments(1)
                    Me.IdleInterval = CInt(triggerValue1)
            End Select

            Dim repetitionCount As Object
            Dim repetitionDuration As Object
            Dim repetitionStopType As Object

            Select Case ScheduleRunType
                Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, ScheduleTaskRunType.RunOnce
                    ' Dated run types parse their start and end with fixed formats. getCorrectDate
                    ' and getCorrectTime fall back to the current moment, so a malformed value
                    ' loads as today or now rather than failing.
                    Me.StartDate = getCorrectDate(CStr(CallByName(taskObject, LocalizedText.ko(), CallType.Get))).ToShortDateString()
                    Me.StartTime = getCorrectTime(CStr(CallByName(taskObject, LocalizedText.º(), CallType.Get))).ToString(LocalizedText.Α())
                    ' An empty end-date string from the trigger means no end date; EndDate is then
                    ' left unchanged.
                    Me.HasEndDate = CallByName(taskObject, LocalizedText.kr(), CallType.Get) <> ""
                    If HasEndDate = True Then Me.EndDate = getCorrectDate(CStr(CallByName(taskObject, LocalizedText.kr(), CallType.Get))).ToShortDateString()
                    triggerArguments = New Object() {repetitionCount, repetitionDuration, repetitionStopType}
                    CallByName(taskObject, LocalizedText.Β(), CallType.Method, triggerArguments)
                    repetitionCount = triggerArguments(0)
                    repetitionDuration = triggerArguments(1)
                    repetitionStopType = triggerArguments(2)
                    RepeatedCount = CInt(repetitionCount)
                    RepeatedDuration = CInt(repetitionDuration)
                    StopTaskIfStillRunning = CType(repetitionStopType, ScheduleTaskStopType)
                    ' Repetition counts as on only when both values are non-zero. For example,
                    ' count 4 with duration 60 gives True, and count 0 with duration 60 gives
                    ' False.
                    IsRepeated = Not (RepeatedCount = 0) And Not (RepeatedDuration = 0)
                Case Else
                    ' Startup, logon and idle runs have no dates or repetition, so both flags are
                    ' cleared.
                    Me.HasEndDate = False
                    Me.IsRepeated = False
            End Select
            taskObject = Nothing
            task = Nothing
            jobScheduler = Nothing
        End Sub

        ''' <summary>
        ''' Writes the instance to the scheduler. With EnableSchedule off, it deletes a matching
        ''' task and stops. With it on, it creates the task if TaskExists fails, then sets the
        ''' account, command line, first trigger, dates and repetition, commits, and finally applies
        ''' the enabled state.
        ''' </summary>
        Public Sub SaveScheduleSettings() Implements IScheduleTaskSettings.SaveScheduleSettings
            Dim jobSchedulerObject As Object = CreateObject(_jobSchedulerProgID)
            CallByName(jobSchedulerObject, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
            Dim newtask As Boolean = False
            If EnableSchedule = True Then
                'Check whether task exist
                If Not TaskExists(ScheduleTaskName) Then
                    'The task is newly created
                    CallByName(jobSchedulerObject, LocalizedText.jy(), CallType.Method, ScheduleTaskName)
                    ' newtask only selects the wording of the error message shown if committing
                    ' fails.
                    newtask = True
                    'Else a task with same name already exist
                    'Continue saving the same task
                    'We are not deleting the existing and recreating again - that wont be right anyway
                End If
            Else
                'EnableSchedule is False. So we are asked to remove.
                'First check whether such a task exist
                If Not TaskExists(ScheduleTaskName) Then
                    'Task doesnt exist, so no need for further processing
                    Exit Sub
                Else
                    'Delete the Task
                    Try
                        ' DeleteTask returns False without throwing when the task is access-denied
                        ' or disabled. Only exceptions reach the handler below, and those are
                        ' logged and rethrown to the caller.
                        DeleteTask(ScheduleTaskName)
                    Catch ex As Exception
                        'failed to remove the task
                        LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.ka(), ex.Message, LocalizedText.kb() & ScheduleTaskName)
                        Throw
                    End Try
                    ' After a delete, account, trigger and enabled state are left untouched.
                    Exit Sub
                End If
            End If

            Dim Program As String = ScheduleTaskRunnerAbsolutePath
            ' The task is opened through kc whether it was just created or already existed.
            Dim taskObject As Object = CallByName(jobSchedulerObject, LocalizedText.kc(), CallType.Get, ScheduleTaskName)

            ' Account details are written only for a non-empty user name that differs from the
            ' loaded one or comes with a changed password. For example, re-saving a loaded account
            ' with HasPasswordChanged False writes nothing here.
            If UserName.Length > 0 And (UserName <> _currentUserName Or Me.HasPasswordChanged) Then
                'Save the account information
                CallByName(taskObject, LocalizedText.kd(), CallType.Let, UserName)
                ' Nothing, a blank string and the default from InitializeDefaultScheduleSettings
                ' are all skipped, so only a password that was actually entered is sent.
                If Not (Password Is Nothing) AndAlso (Password <> LocalizedText.ke() And Password.Trim() <> "") Then
                    CallByName(taskObject, LocalizedText.kf(), CallType.Let, Password)
                End If
            End If

            ' The runner path is wrapped in the kg string on both sides before it is set as the
            ' task's program.
            CallByName(taskObject, LocalizedText.ª(), CallType.Let, LocalizedText.kg() & Program & LocalizedText.kg())
            ' EnableDefaultScheduleParameter starts True, so ScheduleParameter is ignored until
            ' that property is set False. The fallback parameter is the task name, wrapped like
            ' the program path.
            If EnableDefaultScheduleParameter OrElse String.IsNullOrEmpty(ScheduleParameter) Then
                CallByName(taskObject, LocalizedText.kh(), CallType.Let, LocalizedText.kg() & ScheduleTaskName & LocalizedText.kg())
            Else
                CallByName(taskObject, LocalizedText.kh(), CallType.Let, ScheduleParameter)
            End If
            ' Only trigger 1 is configured, which matches the single trigger LoadScheduleSettings
            ' reads.
            Dim trigger As Object = CallByName(taskObject, LocalizedText.ki(), CallType.Get, 1)

            Select Case ScheduleRunType
                Case ScheduleTaskRunType.RunDaily
                    ' The literal type numbers 0 to 7 written in these cases are what
                    ' LoadScheduleSettings reads back with CInt into ScheduleRunType, so they must
                    ' stay in step with that enum's values.
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 0)
                    CallByName(trigger, LocalizedText.kk(), CallType.Method, DaysInterval)
                Case ScheduleTaskRunType.RunWeekly
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 1)
                    CallByName(trigger, LocalizedText.kl(), CallType.Method, WeeksInterval, SelectedWeekDays)
                Case ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek
                    ' An empty month list is refilled with all twelve months before a monthly
                    ' trigger is set, and the refilled text stays in SelectedMonths.
                    If (Me.SelectedMonths = "") Then
                        For Index As Integer = 1 To 11
                            SelectedMonths = SelectedMonths & _monthNames(Index).ToUpper & LocalizedText.km()
                        Next

                        SelectedMonths = SelectedMonths & UCase(Me._monthNames(12))
                    End If
                    If ScheduleRunType = ScheduleTaskRunType.RunMonthly Then
                        CallByName(trigger, LocalizedText.kj(), CallType.Let, 2)
                        CallByName(trigger, LocalizedText.µ(), CallType.Method, DayOfMonth, Me.SelectedMonths)
                    ElseIf ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
                        CallByName(trigger, LocalizedText.kj(), CallType.Let, 3)
                        CallByName(trigger, LocalizedText.kn(), CallType.Method, WeekPart, WeekDays, Me.SelectedMonths)
                    End If
                Case ScheduleTaskRunType.RunOnce
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 4)
                    CallByName(trigger, LocalizedText.ko(), CallType.Let, StartDate)
                Case ScheduleTaskRunType.RunAtStartup
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 5)
                Case ScheduleTaskRunType.RunAtLogon
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 6)
                Case ScheduleTaskRunType.RunOnIdle
                    CallByName(trigger, LocalizedText.kj(), CallType.Let, 7)
                    ' Idle settings are applied to the task, not the trigger, and IdleInterval is
                    ' passed for both values.
                    CallByName(taskObject, LocalizedText.kp(), CallType.Method, IdleInterval, IdleInterval)
            End Select

            Select Case ScheduleRunType
                Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunWeekly, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, ScheduleTaskRunType.RunOnce
                    'Now, set the task schedule for the trigger
                    CallByName(trigger, LocalizedText.ko(), CallType.Let, Convert.ToDateTime(StartDate).ToString(LocalizedText.kq(), System.Globalization.CultureInfo.InvariantCulture))
                    ' StartDate is parsed with Convert.ToDateTime in the current culture and
                    ' written in the kq format with the invariant culture, so it must be readable
                    ' in the current culture. StartTime is written as stored.
                    CallByName(trigger, LocalizedText.º(), CallType.Let, StartTime)
                    ' The end date goes through the same conversion. An empty string clears any
                    ' end date left on the trigger by an earlier save.
                    If Me.HasEndDate = True Then
                        CallByName(trigger, LocalizedText.kr(), CallType.Let, Convert.ToDateTime(EndDate).ToString(LocalizedText.kq(), System.Globalization.CultureInfo.InvariantCulture))
                    Else
                        CallByName(trigger, LocalizedText.kr(), CallType.Let, "")
                    End If
                    If Me.IsRepeated = True Then
                        ' The arguments go in the order duration, count, stop type; passing three
                        ' zeros switches repetition off.
                        CallByName(trigger, LocalizedText.ks(), CallType.Method, RepeatedDuration, RepeatedCount, StopTaskIfStillRunning)
                    Else
                        CallByName(trigger, LocalizedText.ks(), CallType.Method, 0, 0, 0)
                    End If
                ' Startup, logon and idle run types get their end date and repetition cleared, so
                ' stale values from an earlier run type do not remain.
                Case Else
                    CallByName(trigger, LocalizedText.kr(), CallType.Let, "")
                    CallByName(trigger, LocalizedText.ks(), CallType.Method, 0, 0, 0)
            End Select
            ' If committing throws, SetTaskParameter is skipped and the error appears in a message
            ' box, worded by whether the task was new; it is not rethrown, so callers see the save
            ' as finished. SetTaskParameter logs its own errors, so they never reach this handler.
            Try
                'Send a command to save the task
                CallByName(jobSchedulerObject, LocalizedText.kt(), CallType.Method)
                'Save the task settings and enable/disable schedule
                SetTaskParameter(ScheduleTaskName, EnableSchedule)
            Catch ex As Exception
                If newtask Then
                    MessageBox.Show(LocalizedText.ku() + ex.Message, ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    MessageBox.Show(LocalizedText.kv() + ex.Message, ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Reads True only when the flag is set and the password is empty. For example, setting
        ''' this to True while Password is non-empty still reads False.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> Public Property IsErrorAccount() As Boolean Implements ITaskAccountSettings.IsErrorAccount
            Get
                Return Me._isErrorAccount And Me._password.Length = 0
            End Get
            Set(ByVal Value As Boolean)
                Me._isErrorAccount = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnore()> Public Property Password() As String Implements ITaskAccountSettings.Password
            Get
                Return Me._password
            End Get
            Set(ByVal Value As String)
                ' Setting the password recomputes the flag: an empty string sets it and any
                ' non-empty value clears it.
                Me._password = Value
                Me._isErrorAccount = Value.Length = 0
            End Set
        End Property

        ''' <summary>
        ''' Lets SaveScheduleSettings rewrite the account even when UserName equals the account that
        ''' was loaded.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> Public Property HasPasswordChanged() As Boolean Implements ITaskAccountSettings.HasPasswordChanged
            Get
                Return _hasPasswordChanged
            End Get
            Set(ByVal Value As Boolean)
                _hasPasswordChanged = Value
            End Set
        End Property

        ''' <summary>
        ''' Separator-joined month names, built by InitializeDefaultScheduleSettings or read from a
        ''' monthly trigger, and passed unchanged to both monthly trigger calls on save.
        ''' </summary>
        <System.Xml.Serialization.XmlElement()> Public Property SelectedMonths() As String Implements IMonthlySchedule.SelectedMonths
            Get
                Return Me._selectedMonths
            End Get
            Set(ByVal Value As String)
                Me._selectedMonths = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds a short date after a load; SaveScheduleSettings converts it with
        ''' Convert.ToDateTime before writing it.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()> Public Property StartDate() As String Implements IScheduleRepetition.StartDate
            Get
                Return Me._startDate
            End Get
            Set(ByVal Value As String)
                Me._startDate = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property HasEndDate() As Boolean Implements IScheduleRepetition.HasEndDate
            Get
                Return Me._hasEndDate
            End Get
            Set(ByVal Value As Boolean)
                Me._hasEndDate = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property EndDate() As String Implements IScheduleRepetition.EndDate
            Get
                Return Me._endDate
            End Get
            Set(ByVal Value As String)
                Me._endDate = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property IsRepeated() As Boolean Implements IScheduleRepetition.IsRepeated
            Get
                Return Me._isRepeated
            End Get
            Set(ByVal Value As Boolean)
                Me._isRepeated = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property RepeatedCount() As Integer Implements IScheduleRepetition.RepeatedCount
            Get
                Return Me._repeatedCount
            End Get
            Set(ByVal Value As Integer)
                Me._repeatedCount = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property RepeatedDuration() As Integer Implements IScheduleRepetition.RepeatedDuration
            Get
                Return Me._repeatedDuration
            End Get
            Set(ByVal Value As Integer)
                Me._repeatedDuration = Value
            End Set
        End Property

        <System.Xml.Serialization.XmlAttribute()> Public Property StopTaskIfStillRunning() As ScheduleTaskStopType Implements IScheduleRepetition.StopTaskIfStillRunning
            Get
                Return Me._stopTaskIfStillRunning
            End Get
            Set(ByVal Value As ScheduleTaskStopType)
                Me._stopTaskIfStillRunning = Value
            End Set
        End Property

        ''' <summary>
        ''' One property implements the description for two interfaces; SaveScheduleSettings also
        ''' uses it as the caption of its error message boxes.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()> Public Property ScheduleTaskDescription() As String Implements IScheduleTaskBase.ScheduleTaskDescription, IScheduleAppliable.ScheduleTaskDescription
            Get
                Return _scheduleTaskDescription
            End Get
            Set(ByVal Value As String)
                _scheduleTaskDescription = Value
            End Set
        End Property

        ''' <summary>
        ''' Looks the name up in the scheduler's task list, adding the nb suffix when the trimmed,
        ''' lower-cased name lacks it, and compares entries case-insensitively. With
        ''' checkTaskSettings, a name match also needs the task's program to equal
        ''' ScheduleTaskRunnerAbsolutePath. Unless SuppressTaskParameterCheck is set, its parameters
        ''' must also equal PathUtilities.sfiqp of the upper-cased, trimmed name; both comparisons
        ''' are upper-cased and trimmed. Any exception is logged and yields False.
        ''' </summary>
        Public Shared Function TaskExists(ByVal taskName As String, Optional ByVal checkTaskSettings As Boolean = True) As Boolean
            Dim taskFilter As Object
            Dim taskFileName As String = taskName
            Dim taskResult As Boolean = False
            Dim jobScheduler As Object
            Dim taskObject As Object
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)

                Dim taskList As Object = CallByName(jobScheduler, LocalizedText.na(), CallType.Get, New Object() {taskFilter})
                If Not taskName.Trim.ToLower.EndsWith(LocalizedText.nb()) Then
                    taskFileName = taskName & LocalizedText.nb()
                End If

                For Index As Integer = 0 To UBound(taskList)
                    If LCase(taskList(Index)) = LCase(taskFileName) Then
                        If checkTaskSettings Then
                            taskObject = CallByName(jobScheduler, LocalizedText.Έ(), CallType.Get, taskFileName)
                            ' A matching name whose task cannot be opened does not end the search;
                            ' later entries are still checked.
                            If taskObject Is Nothing Then Continue For
                            Dim taskParameters As String = CStr(CallByName(taskObject, LocalizedText.kh(), CallType.Get))
                            Dim taskApplication As String = CStr(CallByName(taskObject, LocalizedText.ª(), CallType.Get))
                            If ScheduleTaskSettings.SuppressTaskParameterCheck = True Then
                                taskResult = taskApplication.ToUpper.Trim = ScheduleTaskRunnerAbsolutePath.ToUpper.Trim
                                Exit For
                            End If
                            ' The parameter comparison uses the name as passed in, not the
                            ' suffixed name used to open the task.
                            taskResult = taskApplication.ToUpper.Trim = ScheduleTaskRunnerAbsolutePath.ToUpper.Trim AndAlso taskParameters.ToUpper.Trim = PathUtilities.sfiqp(taskName.ToUpper.Trim)
                            Exit For
                        End If
                        ' Without checkTaskSettings, a matching name alone is enough.
                        taskResult = True
                        Exit For
                    End If
                Next
                taskList = Nothing

            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.nd(), taskName, ex.Message)
            Finally
                jobScheduler = Nothing
            End Try
            Return taskResult
        End Function

        ''' <summary>
        ''' Reports a task as enabled when the first value written back by the mu call does not
        ''' contain the mv marker, compared case-sensitively. It returns False when the task fails
        ''' TaskExists with its full checks, or when any call throws, which is logged.
        ''' </summary>
        Public Shared Function IsTaskEnabled(ByVal taskName As String) As Boolean
            Dim jobScheduler As Object
            Dim task As Object
            Dim taskCommand As Object
            Dim taskArguments As Object
            Dim taskEnabled As Boolean = False
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                If Not jobScheduler Is Nothing And TaskExists(taskName) Then
                    CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
                    task = CallByName(jobScheduler, LocalizedText.kc(), CallType.Get, taskName)
                    Dim commandArguments As Object() = New Object() {taskCommand, taskArguments}
                    CallByName(task, LocalizedText.mu(), CallType.Method, commandArguments)
                    taskCommand = commandArguments(0)
                    taskArguments = commandArguments(1)
                    ' InStr gives 0 when the marker is absent, so a command value without it
                    ' counts as enabled.
                    taskEnabled = InStr(CStr(taskCommand), LocalizedText.mv(), vbBinaryCompare) = 0
                End If
            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.mz(), taskName, ex.Message)
            Finally
                task = Nothing
                jobScheduler = Nothing
            End Try
            Return taskEnabled
        End Function

        ''' <summary>
        ''' Enables or disables a task by editing the first value read through mu, writing it back
        ''' through mx and committing. Enabling removes every occurrence of the mv marker and, if
        ''' the trimmed result then starts with mw, drops that first character. Disabling appends
        ''' the marker, preceded by the km separator when the value is not blank; a value that
        ''' already holds the marker is left as is. For example, disabling "A" gives "A", then the
        ''' separator, then the marker, while disabling an empty value gives only the marker.
        ''' </summary>
        Public Shared Sub SetTaskParameter(ByVal taskName As String, ByVal bEnable As Boolean)
            Dim task As Object
            Dim jobScheduler As Object
            Dim taskArguments As Object
            Dim isCommand As Object
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                If Not jobScheduler Is Nothing And TaskExists(taskName) Then
                    CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
                    task = CallByName(jobScheduler, LocalizedText.kc(), CallType.Get, taskName)
                    Dim commandArguments As Object() = New Object() {isCommand, taskArguments}
                    CallByName(task, LocalizedText.mu(), CallType.Method, commandArguments)
                    isCommand = commandArguments(0)
                    taskArguments = commandArguments(1)
                    If bEnable = True Then
                        If InStr(CStr(isCommand), LocalizedText.mv(), vbBinaryCompare) <> 0 Then
                            isCommand = Replace(CStr(isCommand), LocalizedText.mv(), "", 1, -1, vbBinaryCompare)
                            If Mid(Trim(CStr(isCommand)), 1, 1) = LocalizedText.mw() Then
                                isCommand = Mid(Trim(CStr(isCommand)), 2)
                            End If
                        End If
                    Else
                        If InStr(CStr(isCommand), LocalizedText.mv(), vbBinaryCompare) = 0 Then
                            If Trim(CStr(isCommand)) <> String.Empty Then
                                isCommand = isCommand & LocalizedText.km()
                            End If
                            isCommand = isCommand & LocalizedText.mv()
                        End If
                    End If
                    commandArguments = New Object() {isCommand, 1}
                    CallByName(task, LocalizedText.mx(), CallType.Method, commandArguments)
                    isCommand = commandArguments(0)
                    CallByName(jobScheduler, LocalizedText.kt(), CallType.Method)
                End If
            Catch ex As Exception
                ' Errors are logged with the name and requested state but not rethrown, so
                ' SaveScheduleSettings cannot tell that an enable or disable failed.
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.my(), taskName, bEnable, ex.Message)
            Finally
                task = Nothing
                jobScheduler = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' Removes the task only when it passes TaskExists, opening it is not access-denied, and
        ''' IsTaskDisabled reports False; it returns True only when the delete call was made. There
        ''' is no Catch, so exceptions from creating the scheduler, setting the handle or deleting
        ''' propagate to the caller after the reference is cleared.
        ''' </summary>
        Public Shared Function DeleteTask(ByVal taskName As String) As Boolean
            Dim jobScheduler As Object
            DeleteTask = False
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
                If Not jobScheduler Is Nothing AndAlso TaskExists(taskName) AndAlso (Not IsAccessDenied(taskName) And Not IsTaskDisabled(taskName)) Then
                    CallByName(jobScheduler, LocalizedText.mt(), CallType.Method, taskName)
                    DeleteTask = True
                End If
            Finally
                jobScheduler = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Opens the task and returns True only when that throws with HRESULT 0x80070005, the
        ''' Windows E_ACCESSDENIED code. A successful open or any other error gives False.
        ''' </summary>
        Public Shared Function IsAccessDenied(ByVal taskName As String) As Boolean
            Dim task As Object
            Dim jobScheduler As Object
            IsAccessDenied = False
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
                task = CallByName(jobScheduler, LocalizedText.kc(), CallType.Get, taskName)
            Catch ex As Exception
                If Marshal.GetHRForException(ex) = &H80070005 Then IsAccessDenied = True
            Finally
                jobScheduler = Nothing
                task = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads the task status through mp, removes the mq text, trims the result and compares it
        ''' with mr. Errors are logged and give False.
        ''' </summary>
        Public Shared Function IsTaskDisabled(ByVal taskName As String) As Boolean
            Dim task As Object
            Dim jobScheduler As Object
            IsTaskDisabled = False
            Try
                jobScheduler = CreateObject(_jobSchedulerProgID)
                CallByName(jobScheduler, LocalizedText.jx(), CallType.Let, _jobSchedulerHandle)
                task = CallByName(jobScheduler, LocalizedText.Έ(), CallType.Get, taskName)
                Dim taskStatus As String = CallByName(task, LocalizedText.mp(), CallType.Get).ToString.Replace(LocalizedText.mq(), "").Trim
                IsTaskDisabled = taskStatus = LocalizedText.mr()
            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.ms(), taskName, ex.Message)
            Finally
                jobScheduler = Nothing
                task = Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads the next run value through mn, trims it and replaces mi with ш. A value equal to
        ''' mj becomes mk; anything else is parsed with the ml format in the invariant culture and
        ''' rebuilt as local short date, ш and short time. A Nothing task gives an empty string, and
        ''' if parsing throws, the error is logged and the trimmed, replaced text is returned.
        ''' </summary>
        Public Shared Function FormatNextRunTime(ByVal task As Object) As String
            Dim runTime As String = ""
            Try
                If Not task Is Nothing Then
                    runTime = CallByName(task, LocalizedText.mn(), CallType.Get).ToString.Trim.Replace(LocalizedText.mi(), LocalizedText.ш())
                    If runTime = LocalizedText.mj() Then
                        runTime = LocalizedText.mk()
                    Else
                        Dim actualRunTime As DateTime = DateTime.ParseExact(runTime, LocalizedText.ml(), CultureInfo.InvariantCulture)
                        runTime = (actualRunTime.ToShortDateString & LocalizedText.ш() & actualRunTime.ToShortTimeString)
                    End If
                End If
            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.mo(), ex.Message)
            End Try
            Return runTime
        End Function

        ''' <summary>
        ''' Works like FormatNextRunTime, but reads through mh and logs failures under mm.
        ''' </summary>
        Public Shared Function FormatLastRunTime(ByVal task As Object) As String
            Dim runTime As String = ""
            Try
                If Not task Is Nothing Then
                    runTime = CallByName(task, LocalizedText.mh(), CallType.Get).ToString.Trim.Replace(LocalizedText.mi(), LocalizedText.ш())
                    If runTime = LocalizedText.mj() Then
                        runTime = LocalizedText.mk()
                    Else
                        Dim actualRunTime As DateTime = DateTime.ParseExact(runTime, LocalizedText.ml(), CultureInfo.InvariantCulture)
                        runTime = (actualRunTime.ToShortDateString & LocalizedText.ш() & actualRunTime.ToShortTimeString)
                    End If
                End If
            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.mm(), ex.Message)
            End Try
            Return runTime
        End Function

        ''' <summary>
        ''' Returns the second value written back by the mf call, trimmed, when the task and its me
        ''' property are not Nothing. Otherwise, or after a logged error, it returns an empty
        ''' string.
        ''' </summary>
        Public Shared Function ReadTaskCommand(ByVal task As Object) As String
            Dim commandName As Object
            Dim commandArguments As Object
            ReadTaskCommand = ""
            Try
                If Not task Is Nothing AndAlso Not CallByName(task, LocalizedText.me(), CallType.Get) Is Nothing Then
                    Dim commandValues As Object() = New Object() {commandName, commandArguments}
                    CallByName(task, LocalizedText.mf(), CallType.Method, commandValues)
                    commandName = commandValues(0)
                    commandArguments = commandValues(1)

                    ReadTaskCommand = commandArguments.ToString.Trim
                    Exit Function
                End If
            Catch ex As Exception
                LogManager.ActiveLogger.WriteToLog(LocalizedText.jz(), LocalizedText.mg(), ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' When True, TaskExists needs only the program path to match a named task; the switch is
        ''' shared, so it affects every instance and every helper that calls TaskExists.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()> Public Shared Property SuppressTaskParameterCheck() As Boolean
            Get
                Return ScheduleTaskSettings._suppressTaskParameterCheck
            End Get
            Set(ByVal Value As Boolean)
                ScheduleTaskSettings._suppressTaskParameterCheck = Value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to True through its field initializer, which makes SaveScheduleSettings write
        ''' the wrapped task name as the parameter; set it False to have ScheduleParameter written
        ''' instead.
        ''' </summary>
        <System.Xml.Serialization.XmlAttribute()> Public Property EnableDefaultScheduleParameter() As Boolean
            Get
                Return Me._enableDefaultScheduleParameter
            End Get
            Set(ByVal Value As Boolean)
                Me._enableDefaultScheduleParameter = Value
            End Set
        End Property

        Private _enableDefaultScheduleParameter As Boolean = True

        Private Shared _suppressTaskParameterCheck As Boolean = False


        ''' <summary>
        ''' The account as last read by LoadScheduleSettings, or empty after
        ''' InitializeDefaultScheduleSettings; SaveScheduleSettings compares UserName with it to
        ''' decide whether to rewrite the account.
        ''' </summary>
        Private _currentUserName As String

        ''' <summary>
        ''' Thirteen slots with an empty slot 0, so indexes 1 to 12 match month numbers in the loops
        ''' that build SelectedMonths.
        ''' </summary>
        Private _monthNames() As String = New String(12) {"", LocalizedText.Η(), LocalizedText.Θ(), LocalizedText.Ι(), LocalizedText.Κ(), LocalizedText.Λ(), LocalizedText.Μ(), LocalizedText.Ξ(), LocalizedText.Ο(), LocalizedText.Π(), LocalizedText.Ρ(), LocalizedText.Σ(), LocalizedText.Τ()}

        ''' <summary>
        ''' Replaces the shared ProgID and handle used by every later scheduler call, from all
        ''' instances and the shared helpers alike, until ResetSchedulerConnection restores the
        ''' initial values.
        ''' </summary>
        Public Shared Sub SetSchedulerConnection(ByVal jobSchedulerProgID1 As String, ByVal jobSchedulerHandle1 As Object)
            _jobSchedulerProgID = jobSchedulerProgID1
            _jobSchedulerHandle = jobSchedulerHandle1
        End Sub

        Public Shared Sub ResetSchedulerConnection()
            _jobSchedulerProgID = LocalizedText.Φ()
            _jobSchedulerHandle = LocalizedText.Χ()
        End Sub

        ''' <summary>
        ''' Parses with the md format in the invariant culture; on failure it returns DateTime.Now,
        ''' so an unparsable date from the scheduler loads as today.
        ''' </summary>
        Private Function getCorrectDate(ByVal taskdate As String) As DateTime
            Dim result As DateTime = DateTime.Now
            Try
                result = DateTime.ParseExact(taskdate, LocalizedText.md(), CultureInfo.InvariantCulture)
            Catch ex As Exception
                result = DateTime.Now
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Parses with the mc format, assuming local time; on failure it returns the current time,
        ''' which LoadScheduleSettings then formats into StartTime.
        ''' </summary>
        Private Function getCorrectTime(ByVal tasktime As String) As DateTime
            Dim result As DateTime = DateTime.Now
            Try
                result = DateTime.ParseExact(tasktime, LocalizedText.mc(), CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal)
            Catch ex As Exception
                result = DateTime.Now
            End Try
            Return result

        End Function
    End Class
End Namespace
