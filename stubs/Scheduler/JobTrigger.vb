' Stand-in for a trigger of the scheduler COM object "VSSSCHEDULEMGR.JobScheduler" (see
' JobScheduler.vb): when a job runs (daily, weekly, monthly, once, at start-up, logon or idle).
Imports System.Xml.Linq

Namespace VSSSCHEDULEMGR

    Public Class JobTrigger

        Public Sub New()
            StartBoundary = String.Empty
            StartTime = String.Empty
            EndBoundary = String.Empty
            WeekDayList = String.Empty
            MonthList = String.Empty
        End Sub

        ''' <summary>
        ''' 0 daily, 1 weekly, 2 monthly by date, 3 monthly by day of week, 4 once, 5 at start-up,
        ''' 6 at logon, 7 on idle.
        ''' </summary>
        Public Property Type() As Integer
        Public Property StartBoundary() As String
        Public Property StartTime() As String
        Public Property EndBoundary() As String
        Private Property Interval() As Integer
        Private Property WeekDayList() As String
        Private Property MonthList() As String
        Private Property DayOfMonth() As Integer
        Private Property WeekPart() As Integer
        Private Property WeekDays() As Integer
        Private Property RepetitionDuration() As Integer
        Private Property RepetitionInterval() As Integer
        Private Property StopAtDurationEnd() As Integer

        ' The names under which the migrator's schedule settings read and write the same values.
        Public Property ScheduleType() As Integer
            Get
                Return Type
            End Get
            Set(ByVal value As Integer)
                Type = value
            End Set
        End Property

        Public Property StartDate() As String
            Get
                Return StartBoundary
            End Get
            Set(ByVal value As String)
                StartBoundary = If(value, String.Empty)
            End Set
        End Property

        Public Property EndDate() As String
            Get
                Return EndBoundary
            End Get
            Set(ByVal value As String)
                EndBoundary = If(value, String.Empty)
            End Set
        End Property

        Public Sub SetDaysInterval(ByVal daysInterval As Integer)
            SetDaily(daysInterval)
        End Sub

        Public Sub GetDaysInterval(ByRef daysInterval As Object)
            GetDaily(daysInterval)
        End Sub

        Public Sub SetWeekInfo(ByVal weeksInterval As Integer, ByVal weekDayNames As String)
            SetWeekly(weeksInterval, weekDayNames)
        End Sub

        Public Sub GetWeekInfo(ByRef weeksInterval As Object, ByRef weekDayNames As Object)
            GetWeekly(weeksInterval, weekDayNames)
        End Sub

        Public Sub SetMonthlyDateInfo(ByVal day As Integer, ByVal monthNames As String)
            SetMonthlyDate(day, monthNames)
        End Sub

        Public Sub GetMonthlyDateInfo(ByRef day As Object, ByRef monthNames As Object)
            GetMonthlyDate(day, monthNames)
        End Sub

        Public Sub SetMonthlyDOWInfo(ByVal part As Integer, ByVal days As Integer, ByVal monthNames As String)
            SetMonthlyDOW(part, days, monthNames)
        End Sub

        Public Sub GetMonthlyDOWInfo(ByRef part As Object, ByRef days As Object, ByRef monthNames As Object)
            GetMonthlyDOW(part, days, monthNames)
        End Sub

        ''' <summary>
        ''' Repeat for duration minutes every count minutes; Get gives them back count first.
        ''' </summary>
        Public Sub SetRepeatTask(ByVal duration As Integer, ByVal count As Integer, ByVal stopType As Integer)
            SetRepetitionPattern(duration, count, stopType)
        End Sub

        Public Sub GetRepeatTask(ByRef count As Object, ByRef duration As Object, ByRef stopType As Object)
            GetRepetitionPattern(duration, count, stopType)
        End Sub

        Public Sub SetDaily(ByVal daysInterval As Integer)
            Interval = daysInterval
        End Sub

        Public Sub GetDaily(ByRef daysInterval As Object)
            daysInterval = Interval
        End Sub

        Public Sub SetWeekly(ByVal weeksInterval As Integer, ByVal weekDayNames As String)
            Interval = weeksInterval
            WeekDayList = If(weekDayNames, String.Empty)
        End Sub

        Public Sub GetWeekly(ByRef weeksInterval As Object, ByRef weekDayNames As Object)
            weeksInterval = Interval
            weekDayNames = WeekDayList
        End Sub

        Public Sub SetMonthlyDate(ByVal day As Integer, ByVal monthNames As String)
            DayOfMonth = day
            MonthList = If(monthNames, String.Empty)
        End Sub

        Public Sub GetMonthlyDate(ByRef day As Object, ByRef monthNames As Object)
            day = DayOfMonth
            monthNames = MonthList
        End Sub

        Public Sub SetMonthlyDOW(ByVal part As Integer, ByVal days As Integer, ByVal monthNames As String)
            WeekPart = part
            WeekDays = days
            MonthList = If(monthNames, String.Empty)
        End Sub

        Public Sub GetMonthlyDOW(ByRef part As Object, ByRef days As Object, ByRef monthNames As Object)
            part = WeekPart
            days = WeekDays
            monthNames = MonthList
        End Sub

        ''' <summary>
        ''' Repeat every interval minutes for duration minutes; stopAtEnd non-zero ends a run that
        ''' is still going when the duration is over.
        ''' </summary>
        Public Sub SetRepetitionPattern(ByVal duration As Integer, ByVal interval As Integer, ByVal stopAtEnd As Integer)
            RepetitionDuration = duration
            RepetitionInterval = interval
            StopAtDurationEnd = stopAtEnd
        End Sub

        Public Sub GetRepetitionPattern(ByRef duration As Object, ByRef interval As Object, ByRef stopAtEnd As Object)
            duration = RepetitionDuration
            interval = RepetitionInterval
            stopAtEnd = StopAtDurationEnd
        End Sub

        Friend Function ToXml() As XElement
            Return New XElement("Trigger", _
                New XAttribute("Type", Type), _
                New XAttribute("StartBoundary", StartBoundary), _
                New XAttribute("StartTime", StartTime), _
                New XAttribute("EndBoundary", EndBoundary), _
                New XAttribute("Interval", Interval), _
                New XAttribute("WeekDayList", WeekDayList), _
                New XAttribute("MonthList", MonthList), _
                New XAttribute("DayOfMonth", DayOfMonth), _
                New XAttribute("WeekPart", WeekPart), _
                New XAttribute("WeekDays", WeekDays), _
                New XAttribute("RepetitionDuration", RepetitionDuration), _
                New XAttribute("RepetitionInterval", RepetitionInterval), _
                New XAttribute("StopAtDurationEnd", StopAtDurationEnd))
        End Function

        Friend Shared Function FromXml(ByVal element As XElement) As JobTrigger
            Dim trigger As New JobTrigger()
            trigger.Type = CInt(element.Attribute("Type"))
            trigger.StartBoundary = CStr(element.Attribute("StartBoundary"))
            trigger.StartTime = CStr(element.Attribute("StartTime"))
            trigger.EndBoundary = CStr(element.Attribute("EndBoundary"))
            trigger.Interval = CInt(element.Attribute("Interval"))
            trigger.WeekDayList = CStr(element.Attribute("WeekDayList"))
            trigger.MonthList = CStr(element.Attribute("MonthList"))
            trigger.DayOfMonth = CInt(element.Attribute("DayOfMonth"))
            trigger.WeekPart = CInt(element.Attribute("WeekPart"))
            trigger.WeekDays = CInt(element.Attribute("WeekDays"))
            trigger.RepetitionDuration = CInt(element.Attribute("RepetitionDuration"))
            trigger.RepetitionInterval = CInt(element.Attribute("RepetitionInterval"))
            trigger.StopAtDurationEnd = CInt(element.Attribute("StopAtDurationEnd"))
            Return trigger
        End Function
    End Class

End Namespace
