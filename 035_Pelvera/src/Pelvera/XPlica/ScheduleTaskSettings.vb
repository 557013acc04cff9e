' Holds the schedule settings for one named task and moves them to and from a late-bound job
' scheduler COM object created from "VSSSCHEDULEMGR.JobScheduler". The constructor stores the task
' name and type and then fills in defaults. LoadScheduleSettings copies the existing task's
' account, enabled state, run type and type-specific values into the properties, and
' SaveScheduleSettings writes them back: it creates a task that starts XPlicaTaskRunner.exe from
' the current directory, edits one that exists, or deletes it when the schedule is disabled. The
' shared helpers each create their own scheduler object and set the same ScheduleHandle before
' use. _currentUserName remembers the account that was loaded, so a save rewrites the account only
' when it has changed.
Imports Pelvera.Xplica.Common
Imports Pelvera.Application.Text
Imports Pelvera.Application
Imports Pelvera.Application.Logging
Namespace Pelvera.XPlica
''' <summary>
''' All properties are plain backing fields without validation, so any rule on their values is kept
''' only by the load, save and default methods below.
''' </summary>
Public Class ScheduleTaskSettings
    Implements IScheduleTaskSettings, ISchedulePasswordSettings, IScheduleMonthOptions, IScheduleAdvancedOptions

    Private _scheduleTaskName As String
    Private _scheduleTaskType As TaskType
    Private _enableSchedule As Boolean
    Private _userName As String
    Private _runType As ScheduleTaskRunType
    Private _dayOfMonth As Integer
    Private _daysInterval As Integer
    ''' <summary>
    ''' Weekday names as a single text value, passed to SetWeekInfo unchanged and read back from
    ''' GetWeekInfo.
    ''' </summary>
    Private _selectedWeekDays As String
    ''' <summary>
    ''' Time kept as text; the default is a Date converted to a string, and the scheduler receives
    ''' it as is.
    ''' </summary>
    Private _startTime As String
    Private _weekDays As ScheduleTaskWeekDays
    Private _weekPart As ScheduleTaskWeekPart
    Private _weeksInterval As Integer
    Private _idleInterval As Integer
    ''' <summary>
    ''' Set from the Password setter; the getter also requires an empty password before it reports
    ''' an error.
    ''' </summary>
    Private _isErrorAccount As Boolean
    ''' <summary>
    ''' Holds the placeholder "." after defaults; SaveScheduleSettings never sends that placeholder
    ''' or a blank value to the task.
    ''' </summary>
    Private _password As String
    ''' <summary>
    ''' Never set inside this class; callers must set it so that SaveScheduleSettings rewrites the
    ''' account and password when the user name is unchanged.
    ''' </summary>
    Private _hasPasswordChanged As Boolean
    ''' <summary>
    ''' Upper-cased month names joined by " | ", for example "JANUARY | FEBRUARY | ... | DECEMBER"
    ''' on an English system.
    ''' </summary>
    Private _selectedMonths As String
    ''' <summary>
    ''' Date kept as text and handed to the scheduler's StartDate without parsing.
    ''' </summary>
    Private _startDate As String
    Private _hasEndDate As Boolean
    Private _endDate As String
    Private _isRepeated As Boolean
    Private _repeatedCount As Integer
    Private _repeatedDuration As Integer
    Private _stopTaskIfStillRunning As ScheduleTaskStopType
    Private _scheduleTaskDescription As String
    ''' <summary>
    ''' Account read by the last load, or empty after defaults; SaveScheduleSettings compares
    ''' UserName with it to decide whether the account must be written again.
    ''' </summary>
    Private _currentUserName As String


    ''' <summary>
    ''' Name and type are set before the defaults, which leave both of them alone;
    ''' ScheduleTaskDescription stays Nothing until a caller sets it.
    ''' </summary>
    Public Sub New(ByVal taskName As String, ByVal taskType As TaskType)
        ScheduleTaskName = taskName
        ScheduleTaskType = taskType
        InitializeDefaultScheduleSettings()
    End Sub
#Region "IScheduleTaskSettings Members"
    Public Property ScheduleTaskName() As String Implements IScheduleTaskSettings.ScheduleTaskName
        Get
            Return _scheduleTaskName
        End Get
        Set(ByVal Value As String)
            _scheduleTaskName = Value
        End Set
    End Property
    Public Property ScheduleTaskType() As TaskType Implements IScheduleTaskSettings.ScheduleTaskType
        Get
            Return _scheduleTaskType
        End Get
        Set(ByVal Value As TaskType)
            _scheduleTaskType = Value
        End Set
    End Property
    Public Property EnableSchedule() As Boolean Implements IScheduleTaskSettings.EnableSchedule
        Get
            Return _enableSchedule
        End Get
        Set(ByVal Value As Boolean)
            _enableSchedule = Value
        End Set
    End Property
    Public Property UserName() As String Implements IScheduleTaskSettings.UserName
        Get
            Return _userName
        End Get
        Set(ByVal Value As String)
            _userName = Value
        End Set
    End Property
    Public Property ScheduleRunType() As ScheduleTaskRunType Implements IScheduleTaskSettings.ScheduleRunType
        Get
            Return _runType
        End Get
        Set(ByVal Value As ScheduleTaskRunType)
            _runType = Value
        End Set
    End Property
    Public Property DayOfMonth() As Integer Implements IScheduleTaskSettings.DayOfMonth
        Get
            Return _dayOfMonth
        End Get
        Set(ByVal Value As Integer)
            _dayOfMonth = Value
        End Set
    End Property
    Public Property DaysInterval() As Integer Implements IScheduleTaskSettings.DaysInterval
        Get
            Return _daysInterval
        End Get
        Set(ByVal Value As Integer)
            _daysInterval = Value
        End Set
    End Property
    Public Property SelectedWeekDays() As String Implements IScheduleTaskSettings.SelectedWeekDays
        Get
            Return _selectedWeekDays
        End Get
        Set(ByVal Value As String)
            _selectedWeekDays = Value
        End Set
    End Property
    Public Property StartTime() As String Implements IScheduleTaskSettings.StartTime
        Get
            Return _startTime
        End Get
        Set(ByVal Value As String)
            _startTime = Value
        End Set
    End Property
    Public Property WeekDays() As ScheduleTaskWeekDays Implements IScheduleTaskSettings.WeekDays
        Get
            Return _weekDays
        End Get
        Set(ByVal Value As ScheduleTaskWeekDays)
            _weekDays = Value
        End Set
    End Property
    Public Property WeekPart() As ScheduleTaskWeekPart Implements IScheduleTaskSettings.WeekPart
        Get
            Return _weekPart
        End Get
        Set(ByVal Value As ScheduleTaskWeekPart)
            _weekPart = Value
        End Set
    End Property
    Public Property WeeksInterval() As Integer Implements IScheduleTaskSettings.WeeksInterval
        Get
            Return _weeksInterval
        End Get
        Set(ByVal Value As Integer)
            _weeksInterval = Value
        End Set
    End Property
    Public Property IdleInterval() As Integer Implements IScheduleTaskSettings.IdleInterval
        Get
            Return _idleInterval
        End Get
        Set(ByVal Value As Integer)
            _idleInterval = Value
        End Set
    End Property
    ''' <summary>
    ''' Resets every schedule field except EndDate, RepeatedCount, RepeatedDuration,
    ''' HasPasswordChanged, the name, the type and the description. LoadScheduleSettings also calls
    ''' it when no matching task is found.
    ''' </summary>
    Public Sub InitializeDefaultScheduleSettings() Implements IScheduleTaskSettings.InitializeDefaultScheduleSettings

        EnableSchedule = False

        ' Builds a "DOMAIN\USER" account from the environment; Environ returns an empty string for
        ' an undefined variable, so a missing variable gives a name such as "\USER".
        UserName = Environ("USERDOMAIN") & "\" & Environ("USERNAME")
        ' Assigning a one-character value also sets the error flag to False through the Password
        ' setter.
        Password = "." 'due to the control not accepting nothing as a value

        ' An empty loaded account makes any non-empty UserName differ from it, so the first save
        ' of a new task always writes the account.
        _currentUserName = String.Empty

        ScheduleRunType = ScheduleTaskRunType.RunDaily
        ' Defaults the start to 300 seconds (five minutes) after now; the Date is converted to
        ' text when it is stored in the String property.
        StartTime = DateAdd(DateInterval.Second, 300, System.DateTime.Now)
        DaysInterval = 1
        WeeksInterval = 1
        ' Uses the localized name of weekday number 2, counted by WeekdayName from the system's
        ' first day of the week.
        SelectedWeekDays = WeekdayName(2)
        DayOfMonth = 1
        WeekPart = ScheduleTaskWeekPart.FirstWeek
        WeekDays = ScheduleTaskWeekDays.Monday
        StartDate = System.DateTime.Today
        IdleInterval = 10
        StartDate = System.DateTime.Today
        HasEndDate = False
        IsRepeated = False
        StopTaskIfStillRunning = ScheduleTaskStopType.DontKillJobAtDurationEnd

        ' Builds the full twelve-month list; the twelfth month is added after the loop so the text
        ' has no trailing separator. SaveScheduleSettings rebuilds the same list when
        ' SelectedMonths is empty.
        SelectedMonths = String.Empty
        For cnt As Integer = 1 To 11
            SelectedMonths &= MonthName(cnt).ToUpper & " | "
        Next
        SelectedMonths &= MonthName(12).ToUpper

    End Sub
    ''' <summary>
    ''' Reads schedule 1 of the matching task into the properties. The Object locals are handed to
    ''' the COM methods as out parameters and are read back after each call.
    ''' </summary>
    Public Sub LoadScheduleSettings() Implements IScheduleTaskSettings.LoadScheduleSettings
        Dim strUserName As String
        Dim objMDate As Object
        Dim objMonths As Object
        Dim objMonthList As Object
        Dim objDowMonths As Object
        Dim objDowWeekDays As Object
        Dim objDowWeekPart As Object
        Dim objRepeatCount As Object
        Dim objRepeatDuration As Object
        Dim objStopType As Object
        Dim objJob As Object
        Dim objTaskSchedule As Object

        Dim objPelveraSchTaskMgr As Object
        ' A fresh scheduler object is used for each call; every helper below sets the same handle
        ' before using its own object.
        objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        'to get the information of our task regardless of the language version of OS 
        objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' IsTaskExists checks by default that the task belongs to this program, so a task with the
        ' same name that starts another program is treated as missing and the defaults are loaded
        ' instead.
        If IsTaskExists(ScheduleTaskName) = False Then
            EnableSchedule = False
            InitializeDefaultScheduleSettings()
            Exit Sub
        End If

        objJob = objPelveraSchTaskMgr.Job(ScheduleTaskName)
        ' Only the first schedule of the job is read; SaveScheduleSettings likewise edits schedule
        ' 1.
        objTaskSchedule = objJob.Schedule(1)

        ' A failure to read the account is not an error here: the user name becomes empty, and the
        ' next save then skips the account because UserName has length 0.
        Try
            strUserName = objJob.account
        Catch ex As Exception
            strUserName = ""
        End Try
        UserName = strUserName
        ' Keeping the loaded account means that an unchanged UserName will not be written again on
        ' save unless HasPasswordChanged is set.
        _currentUserName = strUserName

        ' IsTaskEnabled opens its own scheduler object and repeats the existence check.
        EnableSchedule = IsTaskEnabled(ScheduleTaskName)
        ' SaveScheduleSettings writes the numbers 0 to 7 for the eight run types, so the type
        ' survives a round trip only when the enum uses those same numbers.
        ScheduleRunType = CType(objTaskSchedule.ScheduleType, ScheduleTaskRunType)

        ' The first Select reads only the values that belong to the run type. objMDate and
        ' objMonths are reused for different out values in each branch.
        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily
                objTaskSchedule.GetDaysInterval(objMDate)
                DaysInterval = objMDate
            Case ScheduleTaskRunType.RunWeekly
                objTaskSchedule.GetWeekInfo(objMDate, objMonths)
                WeeksInterval = objMDate
                SelectedWeekDays = objMonths
            Case ScheduleTaskRunType.RunMonthly
                objTaskSchedule.GetMonthlyDateInfo(objMDate, objMonthList)
                DayOfMonth = objMDate
                ' A blank month list leaves SelectedMonths as it was, which after construction is
                ' the full twelve-month list.
                If objMonthList.ToString.Trim <> "" Then SelectedMonths = objMonthList.ToString
            Case ScheduleTaskRunType.RunMonthlyDayOfWeek
                objTaskSchedule.GetMonthlyDOWInfo(objDowWeekPart, objDowWeekDays, objDowMonths)
                If objDowMonths.ToString.Trim <> "" Then SelectedMonths = objDowMonths.ToString
                WeekPart = objDowWeekPart
                WeekDays = objDowWeekDays
            Case ScheduleTaskRunType.RunOnce
                ' For a one-time run only the start date is read; the second Select below does not
                ' read StartTime for this type.
                StartDate = objTaskSchedule.StartDate
            ' Startup and logon runs carry no type-specific values.
            Case ScheduleTaskRunType.RunAtStartup
            Case ScheduleTaskRunType.RunAtLogon
            Case ScheduleTaskRunType.RunOnIdle
                ' GetTaskIdleTime returns two values and only the first is kept;
                ' SaveScheduleSettings writes IdleInterval to both.
                objJob.GetTaskIdleTime(objMDate, objMonths)
                IdleInterval = objMDate
        End Select
        ' Start time, end date and repeat values exist only for the four calendar types; for the
        ' other types the end date and repeat switches are cleared and the remaining fields keep
        ' their earlier values.
        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, _
                    ScheduleTaskRunType.RunWeekly
                StartDate = objTaskSchedule.StartDate
                StartTime = objTaskSchedule.StartTime
                ' An empty end date text from the scheduler means the schedule has no end date.
                HasEndDate = If(objTaskSchedule.EndDate = "", False, True)
                EndDate = objTaskSchedule.EndDate
                objTaskSchedule.GetRepeatTask(objRepeatCount, objRepeatDuration, objStopType)
                RepeatedCount = objRepeatCount
                RepeatedDuration = objRepeatDuration
                StopTaskIfStillRunning = objStopType
                ' Repeating counts as on only when both values are non-zero, for example count 4
                ' and duration 0 gives False.
                IsRepeated = If((RepeatedCount = 0 Or RepeatedDuration = 0), False, True)
            Case Else
                HasEndDate = False
                IsRepeated = False
        End Select
        ' The COM references are dropped here at the end of the method.
        objTaskSchedule = Nothing
        objJob = Nothing
        objPelveraSchTaskMgr = Nothing
    End Sub
    ''' <summary>
    ''' Creates, updates or deletes the task to match these settings. Errors are shown or logged,
    ''' not raised, but for a failed delete, which is logged and raised.
    ''' </summary>
    Public Sub SaveScheduleSettings() Implements IScheduleTaskSettings.SaveScheduleSettings

        Dim objPelveraSchTaskMgr As Object
        ' Addtask, EditTask and SaveTask below all go through this one object, so the edits are
        ' committed by its SaveTask call.
        objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
        'to get the information of our task regardless of the language version of OS 
        objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

        ' Decides which of the two warning texts is shown when saving fails.
        Dim blnTaskCreated As Boolean
        blnTaskCreated = False

        ' When the schedule is disabled, the task is deleted and nothing else is saved. A delete
        ' failure is logged and raised. DeleteTask also quietly keeps a task that is running or
        ' access-denied.
        If EnableSchedule Then
            ' Because of the ownership check in IsTaskExists, a task with this name that starts
            ' another program also leads to Addtask being called.
            If Not IsTaskExists(ScheduleTaskName) Then
                objPelveraSchTaskMgr.Addtask(ScheduleTaskName)
                blnTaskCreated = True
            End If
        Else
            If IsTaskExists(ScheduleTaskName) Then 'Need to Delete
                Try
                    ' The Boolean result is ignored, so a task that is still running or denied
                    ' access remains in place while the save still returns.
                    ScheduleTaskSettings.DeleteTask(ScheduleTaskName)
                Catch ex As Exception
                    ErrorLogger.ActiveErrorLogWriter.WriteToLog("ScheduleTaskSettings", "DeleteTask (Schedule Task)", _
                                                                ex.Message, "Task Name: " & ScheduleTaskName)
                    Throw
                End Try
                ' After a delete the method returns, so none of the other settings are written.
                Exit Sub
            Else
                Exit Sub
            End If
        End If


        Dim appToTrigger As String
        ' The path depends on the working directory at save time, and IsTaskExists compares
        ' against the same directory, so later checks treat the task as this program's only when
        ' they run from that directory.
        appToTrigger = System.Environment.CurrentDirectory & "\XPlicaTaskRunner.exe"
        Dim objTask As Object
        objTask = objPelveraSchTaskMgr.EditTask(ScheduleTaskName)

        ' Example: loaded "DOM\a", UserName still "DOM\a", HasPasswordChanged False, so neither
        ' the account nor the password is touched. Changing the user or setting the flag writes
        ' the account again.
        If UserName.Length > 0 And (UserName <> _currentUserName Or HasPasswordChanged) Then
            objTask.account = UserName
            If Password IsNot Nothing Then
                ' The "." placeholder from the defaults and blank passwords are never sent, so a
                ' stored password is kept unless a real one is given.
                If Password <> "." And Password.Trim() <> "" Then
                    objTask.Password = Password
                End If
            End If
        End If

        ' The quotes keep a path or task name that contains spaces together as one argument.
        objTask.ApplicationName = """" & appToTrigger & """"
        objTask.Parameters = """" & ScheduleTaskName & """"

        Dim objTaskSchedule As Object
        ' Schedule 1 is the same schedule that LoadScheduleSettings reads.
        objTaskSchedule = objTask.EditSchedule(1)

        Dim cnt As Integer

        ' Each run type is written as a literal number from 0 to 7 together with its own values;
        ' one-time runs write only StartDate, and idle runs pass IdleInterval as both idle
        ' arguments.
        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily
                objTaskSchedule.ScheduleType = 0
                objTaskSchedule.SetDaysInterval(DaysInterval)
            Case ScheduleTaskRunType.RunWeekly
                objTaskSchedule.ScheduleType = 1
                objTaskSchedule.SetWeekInfo(WeeksInterval, SelectedWeekDays)
            Case ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek
                ' An empty month list is replaced by all twelve months, and the property keeps the
                ' rebuilt value after the save.
                If SelectedMonths = "" Then
                    For cnt = 1 To 11
                        SelectedMonths &= MonthName(cnt).ToUpper & " | "
                    Next
                    SelectedMonths &= UCase(MonthName(12))
                End If
                If ScheduleRunType = ScheduleTaskRunType.RunMonthly Then
                    objTaskSchedule.ScheduleType = 2
                    objTaskSchedule.SetMonthlyDateInfo(DayOfMonth, SelectedMonths)
                ElseIf ScheduleRunType = ScheduleTaskRunType.RunMonthlyDayOfWeek Then
                    objTaskSchedule.ScheduleType = 3
                    objTaskSchedule.SetMonthlyDOWInfo(WeekPart, WeekDays, SelectedMonths)
                End If

            Case ScheduleTaskRunType.RunOnce
                objTaskSchedule.ScheduleType = 4
                objTaskSchedule.StartDate = StartDate
            Case ScheduleTaskRunType.RunAtStartup
                objTaskSchedule.ScheduleType = 5
            Case ScheduleTaskRunType.RunAtLogon
                objTaskSchedule.ScheduleType = 6
            Case ScheduleTaskRunType.RunOnIdle
                objTaskSchedule.ScheduleType = 7
                objTask.SetTaskIdleTime(IdleInterval, IdleInterval)
        End Select

        ' Timing values are written only for the four calendar types. An empty end date text
        ' clears the end date, and (0, 0, 0) turns repeating off.
        Select Case ScheduleRunType
            Case ScheduleTaskRunType.RunDaily, ScheduleTaskRunType.RunMonthly, ScheduleTaskRunType.RunMonthlyDayOfWeek, _
                  ScheduleTaskRunType.RunWeekly
                objTaskSchedule.StartDate = StartDate
                objTaskSchedule.StartTime = StartTime
                If HasEndDate Then objTaskSchedule.EndDate = EndDate Else objTaskSchedule.EndDate = ""
                If IsRepeated Then
                    objTaskSchedule.SetRepeatTask(RepeatedDuration, RepeatedCount, StopTaskIfStillRunning)
                Else
                    objTaskSchedule.SetRepeatTask(0, 0, 0)
                End If
        End Select

        ' SetTaskEnabled uses its own scheduler object and logs its own errors instead of raising
        ' them, so only a failure of SaveTask reaches this handler.
        Try
            objPelveraSchTaskMgr.SaveTask()
            Call SetTaskEnabled(ScheduleTaskName, EnableSchedule)
        Catch ex As Exception
            ' A newly added task stays in place even when the save fails; the warning only tells
            ' the user it may not run.
            If blnTaskCreated Then
                MessageBox.Show("The new task has been created, but may not run because the account information could not be set." & vbCrLf & _
                          vbCrLf & "The specific error is:" & vbCrLf & ex.Message, ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                MessageBox.Show("The task may not run because the account information could not be set." & vbCrLf & _
                          vbCrLf & "The specific error is:" & vbCrLf & ex.Message, ScheduleTaskDescription, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            End If
        End Try


    End Sub

    'End Implementation

#End Region
    
#Region "ISchedulePasswordSettings Members"

    ''' <summary>
    ''' Specifies whether the account is in error, which holds only while the password is empty
    ''' </summary>
    Public Property IsErrorAccount() As Boolean Implements ISchedulePasswordSettings.IsErrorAccount
        Get
            ' Reads True only while the flag is set and the password is empty, so setting the flag
            ' to True has no visible effect while a password is present.
            Return _isErrorAccount And _password.Length = 0
        End Get
        Set(ByVal Value As Boolean)
            _isErrorAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the password of the user name, under which we are going to run the job
    ''' </summary>
    Public Property Password() As String Implements ISchedulePasswordSettings.Password
        Get
            Return _password
        End Get
        Set(ByVal Value As String)
            ' Every assignment recomputes the error flag from the length (empty gives True,
            ' otherwise False) and leaves HasPasswordChanged untouched.
            _password = Value
            _isErrorAccount = If(Value.Length = 0, True, False)
        End Set
    End Property
    ''' <summary>
    ''' Specifies whether the Password property was changed or not
    ''' </summary>
    Public Property HasPasswordChanged() As Boolean Implements ISchedulePasswordSettings.HasPasswordChanged
        Get
            Return _hasPasswordChanged
        End Get
        Set(ByVal Value As Boolean)
            _hasPasswordChanged = Value
        End Set
    End Property

#End Region

#Region "IScheduleMonthOptions Members"

    ''' <summary>
    ''' Specifies the Select Months  property of the taskschedule object
    ''' </summary>
    Public Property SelectedMonths() As String Implements IScheduleMonthOptions.SelectedMonths
        Get
            ' An empty value makes SaveScheduleSettings fill in all twelve months for the monthly
            ' run types.
            Return _selectedMonths
        End Get
        Set(ByVal Value As String)
            _selectedMonths = Value
        End Set
    End Property

#End Region

#Region "IScheduleAdvancedOptions Members"

    ''' <summary>
    ''' Specifies the  Starting date which the schedule will being on a particular day of the month in the format MM/dd/yyyy
    ''' </summary>
    Public Property StartDate() As String Implements IScheduleAdvancedOptions.StartDate
        Get
            ' Written to the scheduler for one-time runs and for the four calendar types.
            Return _startDate
        End Get
        Set(ByVal Value As String)
            _startDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies whether an end date has been  given to the schedule
    ''' </summary>
    Public Property HasEndDate() As Boolean Implements IScheduleAdvancedOptions.HasEndDate
        Get
            ' When False, SaveScheduleSettings writes an empty end date instead of EndDate.
            Return _hasEndDate
        End Get
        Set(ByVal Value As Boolean)
            _hasEndDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies the end date of the schedule
    ''' </summary>
    Public Property EndDate() As String Implements IScheduleAdvancedOptions.EndDate
        Get
            Return _endDate
        End Get
        Set(ByVal Value As String)
            _endDate = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies whether the task has to be repeted
    ''' </summary>
    Public Property IsRepeated() As Boolean Implements IScheduleAdvancedOptions.IsRepeated
        Get
            ' Decides on save whether the repeat values below are sent or cleared to zero.
            Return _isRepeated
        End Get
        Set(ByVal Value As Boolean)
            _isRepeated = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies how many times the task will be repeted during the repeat task duration time
    ''' </summary>
    Public Property RepeatedCount() As Integer Implements IScheduleAdvancedOptions.RepeatedCount
        Get
            ' Used on save only while IsRepeated is True.
            Return _repeatedCount
        End Get
        Set(ByVal Value As Integer)
            _repeatedCount = Value
        End Set
    End Property

    ''' <summary>
    ''' Specifies how long the task will be repeated, the maximum repeat time cannot be greater than 24 hours
    ''' </summary>
    Public Property RepeatedDuration() As Integer Implements IScheduleAdvancedOptions.RepeatedDuration
        Get
            Return _repeatedDuration
        End Get
        Set(ByVal Value As Integer)
            _repeatedDuration = Value
        End Set
    End Property
    ''' <summary>
    ''' Specifies whether to force kill the job at the end of duration time of the job
    ''' </summary>
    Public Property StopTaskIfStillRunning() As ScheduleTaskStopType Implements IScheduleAdvancedOptions.StopTaskIfStillRunning
        Get
            ' Passed on save as the third repeat argument, and only while IsRepeated is True.
            Return _stopTaskIfStillRunning
        End Get
        Set(ByVal Value As ScheduleTaskStopType)
            _stopTaskIfStillRunning = Value
        End Set
    End Property
#End Region

#Region "IScheduleAppliable Members"

    ''' <summary>
    ''' Specifies the description of the schedule task
    ''' </summary>
    Public Property ScheduleTaskDescription() As String Implements IScheduleTaskSettings.ScheduleTaskDescription
        Get
            ' Used as the caption of the warning boxes in SaveScheduleSettings; this class never
            ' sets it.
            Return _scheduleTaskDescription
        End Get
        Set(ByVal Value As String)
            _scheduleTaskDescription = Value
        End Set
    End Property

#End Region

#Region "JobManagement"
    ''' <summary>
    ''' Determines whether the task exists
    ''' </summary>
    Public Shared Function IsTaskExists(ByVal strTaskName As String, Optional ByVal CheckProductAssociation As Boolean = True) As Boolean
        ' Adds ".job" when it is missing (so "Nightly" becomes "Nightly.job"), then compares it
        ' case-insensitively with each name from GetTasks. With CheckProductAssociation, a name
        ' match counts only when the job starts XPlicaTaskRunner.exe from the current directory
        ' with this task name as its parameter. Any exception is logged and the result is False.
        Dim varSchedule As Object

        Dim blnTaskExists As Boolean
        blnTaskExists = False

        Dim retColl As Object
        Dim cnt As Integer
        Dim job As String

        Dim ProductName As String
        Dim Parameters As String

        Dim objPelveraSchTaskMgr As Object

        Try

            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

            ' varSchedule is passed here before it holds anything and is reused below for the job
            ' object.
            retColl = objPelveraSchTaskMgr.GetTasks(varSchedule)
            job = strTaskName
            If strTaskName.Trim.ToLower.EndsWith(".job") = False Then job = strTaskName & ".job"

            ' A name match that fails the ownership test does not stop the loop; the loop ends at
            ' the first match that passes.
            For cnt = 0 To UBound(retColl)

                If (LCase(retColl(cnt)) = LCase(job)) Then
                    If CheckProductAssociation Then
                        varSchedule = objPelveraSchTaskMgr.Job(job)
                        If varSchedule IsNot Nothing Then
                            Parameters = varSchedule.Parameters
                            ProductName = varSchedule.ApplicationName
                            ' Both sides are upper-cased and trimmed; the current directory part
                            ' is upper-cased but not trimmed.
                            If (ProductName.ToUpper.Trim = (Environment.CurrentDirectory.ToUpper & "\XPlicaTaskRunner.exe".ToUpper.Trim)) AndAlso (Parameters.ToUpper.Trim = DoubleQuotes(strTaskName.ToUpper.Trim)) Then
                                blnTaskExists = True
                                Exit For
                            End If
                        End If
                    Else
                        blnTaskExists = True
                        Exit For
                    End If

                End If
            Next
            retColl = Nothing
        Catch ex As Exception
            ' Errors are logged with the task name, and the method then returns the False it
            ' started with.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ScheduleTaskSettings", "IsTaskExists", strTaskName, ex.Message)
        Finally
            objPelveraSchTaskMgr = Nothing
        End Try

        Return blnTaskExists
    End Function

    ''' <summary>
    ''' Determines whether the task is Enabled
    ''' </summary>
    Public Shared Function IsTaskEnabled(ByVal strTaskName As String) As Boolean
        ' Returns True only when the task exists and its flag text has no "DISABLE_JOB", so "A |
        ' DISABLE_JOB" gives False. A missing task or any error also gives False, and errors are
        ' logged.
        Dim bState As Boolean
        bState = False

        Dim objTask As Object
        Dim objPelveraSchTaskMgr As Object
        Dim intFlags As Object
        Dim strFlags As Object

        Try
            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            If Not (objPelveraSchTaskMgr Is Nothing) And IsTaskExists(strTaskName) Then

                ' The handle is set only after the existence check, which uses its own scheduler
                ' object.
                objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

                objTask = objPelveraSchTaskMgr.EditTask(strTaskName)
                ' GetFlags fills a flag text and a numeric value; only the text is used.
                objTask.GetFlags(strFlags, intFlags)
                bState = (InStr(strFlags, "DISABLE_JOB") = 0)
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ScheduleTaskSettings", "IsTaskEnabled", strTaskName, ex.Message)
        Finally
            objTask = Nothing
            objPelveraSchTaskMgr = Nothing
        End Try

        Return bState
    End Function

    Public Shared Sub SetTaskEnabled(ByVal strTaskName As String, ByVal bEnabled As Boolean)
        ' Adds or removes the "DISABLE_JOB" token in the task's " | "-separated flag text and
        ' saves it. Errors are logged and never raised, and a task that fails the existence check
        ' is left alone.
        Dim objTask As Object
        Dim objPelveraSchTaskMgr As Object
        Dim intFlags As Object
        Dim strFlags As Object

        Try
            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            If Not (objPelveraSchTaskMgr Is Nothing) And IsTaskExists(strTaskName) Then

                objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"

                objTask = objPelveraSchTaskMgr.EditTask(strTaskName)
                objTask.GetFlags(strFlags, intFlags)
                If bEnabled Then
                    If InStr(strFlags, "DISABLE_JOB") <> 0 Then
                        ' Removing the first token leaves a leading separator, which is stripped:
                        ' "DISABLE_JOB | X" becomes " | X", is trimmed to "| X", and ends as " X".
                        strFlags = Replace(strFlags, "DISABLE_JOB", "")
                        If Mid(Trim(strFlags), 1, 1) = "|" Then
                            strFlags = Mid(Trim(strFlags), 2)
                        End If
                    End If
                Else
                    If InStr(strFlags, "DISABLE_JOB") = 0 Then
                        ' A separator is added only when other flags exist, so "" becomes
                        ' "DISABLE_JOB" and "X" becomes "X | DISABLE_JOB".
                        If Trim(strFlags) <> String.Empty Then strFlags = strFlags & " | "
                        strFlags = strFlags & "DISABLE_JOB"
                    End If
                End If
                ' The flags are written and saved even when the token was already in the wanted
                ' state.
                objTask.SetFlags(strFlags, 1)
                objPelveraSchTaskMgr.SaveTask()
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ScheduleTaskSettings", "SetTaskEnabled", strTaskName, bEnabled, ex.Message)
        Finally
            objTask = Nothing
            objPelveraSchTaskMgr = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the task
    ''' </summary>
    Public Shared Function DeleteTask(ByVal strTaskName As String) As Boolean
        ' Deletes only a task that exists, belongs to this program, is not access-denied and is
        ' not running; returns True only when the delete call was made. There is no Catch, so an
        ' exception reaches the caller, and SaveScheduleSettings logs it and raises it again.
        Dim bDeleted As Boolean = False
        Dim objPelveraSchTaskMgr As Object
        Try
            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            If Not (objPelveraSchTaskMgr Is Nothing) AndAlso IsTaskExists(strTaskName) AndAlso (Not IsTaskAccessDenied(strTaskName) And Not IsTaskRunning(strTaskName)) Then
                objPelveraSchTaskMgr.DeleteTask(strTaskName)
                bDeleted = True
            End If
        Finally
            objPelveraSchTaskMgr = Nothing
        End Try
        Return bDeleted
    End Function
    ''' <summary>
    ''' Determines whether the task is accessed by denied
    ''' </summary>
    Public Shared Function IsTaskAccessDenied(ByVal strTaskName As String) As Boolean
        ' The task counts as access-denied only when EditTask throws an exception whose HRESULT
        ' equals this value. A successful open or any other exception gives False, and nothing is
        ' logged.
        Dim objJob As Object
        Dim blnIsTaskAccessDenied As Boolean
        blnIsTaskAccessDenied = False
        Dim objPelveraSchTaskMgr As Object
        Try
            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            objJob = objPelveraSchTaskMgr.EditTask(strTaskName)
        Catch ex As Exception
            If Runtime.InteropServices.Marshal.GetHRForException(ex) = &H80070005 Then blnIsTaskAccessDenied = True
        Finally
            objJob = Nothing
            objPelveraSchTaskMgr = Nothing
        End Try
        Return blnIsTaskAccessDenied
    End Function
    ''' <summary>
    ''' Determines whether the task is running
    ''' </summary>
    Public Shared Function IsTaskRunning(ByVal strTaskName As String) As Boolean
        ' The status text has its "SCHED_S_TASK_" prefix removed, so "SCHED_S_TASK_RUNNING"
        ' becomes "RUNNING" and gives True. Errors are logged and give False.
        Dim objJob As Object
        Dim blnIsTaskRunning As Boolean
        Dim strStatus As String
        blnIsTaskRunning = False
        Dim objPelveraSchTaskMgr As Object
        Try
            objPelveraSchTaskMgr = CreateObject("VSSSCHEDULEMGR.JobScheduler")
            'to get the information of our task regardless of the language version of OS 
            objPelveraSchTaskMgr.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
            objJob = objPelveraSchTaskMgr.Job(strTaskName)
            strStatus = objJob.status.ToString.Replace("SCHED_S_TASK_", "").Trim
            blnIsTaskRunning = (strStatus = "RUNNING")
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ScheduleTaskSettings", "IsTaskRunning", strTaskName, ex.Message)
        Finally
            objJob = Nothing
            objPelveraSchTaskMgr = Nothing
        End Try
        Return blnIsTaskRunning
    End Function
    ''' <summary>
    ''' Get the last Run time of the job 
    ''' </summary>
    Public Shared Function GetLastRunTime(ByVal objJob As Object) As String

        ' Works on a job object the caller already holds and creates no scheduler. Tabs become
        ' spaces, the all-zero time "0/0/0 0:00" is shown as "Never", and a Nothing job returns
        ' Nothing.
        If objJob IsNot Nothing Then
            Dim strLastRunTime As String
            strLastRunTime = objJob.LastRuntime.ToString.Trim().Replace(vbTab, " ")
            If strLastRunTime = "0/0/0 0:00" Then strLastRunTime = "Never"
            Return strLastRunTime
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Get the Next Run time of the job 
    ''' </summary>
    Public Shared Function GetNextRunTime(ByVal objJob As Object) As String
        ' Same conversion as GetLastRunTime, applied to the next run time.
        If objJob IsNot Nothing Then
            Dim strNextRunTime As String
            strNextRunTime = objJob.NextRuntime.ToString.Trim().Replace(vbTab, " ")
            If strNextRunTime = "0/0/0 0:00" Then strNextRunTime = "Never"
            Return strNextRunTime
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    '''  Get the last Status of the job 
    ''' </summary>
    Public Shared Function GetLastRunStatusDescription(ByVal objJob As Object) As String
        ' GetLastRunStatus fills a date and an exit code; only the trimmed exit code text is
        ' returned, and a Nothing job returns Nothing.
        If objJob IsNot Nothing Then
            Dim date1 As Object
            Dim LastExitCode As Object
            objJob.GetLastRunStatus(date1, LastExitCode)
            Return LastExitCode.ToString.Trim
        Else
            Return Nothing
        End If
    End Function 'GetLastRunStatusDescription()
#End Region

End Class 'ScheduleTaskSettings
End Namespace
