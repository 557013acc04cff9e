' Stand-in for a job of the scheduler COM object "VSSSCHEDULEMGR.JobScheduler" (see
' JobScheduler.vb): the account, command, flags and triggers of one scheduled job.
Imports System.Xml.Linq

Namespace VSSSCHEDULEMGR

    Public Class ScheduledJob

        Private _triggers As New SortedDictionary(Of Integer, JobTrigger)

        Friend Sub New(ByVal name As String)
            Me.Name = name
            Me.Flags = String.Empty
            Me.AccountName = String.Empty
            Me.Parameters = String.Empty
            Me.Comment = String.Empty
            Me.LastRun = String.Empty
            Me.ApplicationName = String.Empty
        End Sub

        Public Property Name() As String
        Public Property AccountName() As String
        ''' <summary>
        ''' Kept for this session only; a password is never written to the store file.
        ''' </summary>
        Public WriteOnly Property Password() As String
            Set(ByVal value As String)
                _password = value
            End Set
        End Property
        Private _password As String
        Public Property Parameters() As String
        ''' <summary>
        ''' The program the job starts.
        ''' </summary>
        Public Property ApplicationName() As String
        ''' <summary>
        ''' The same account as AccountName, under the name the migrator's schedule settings use.
        ''' </summary>
        Public Property Account() As String
            Get
                Return AccountName
            End Get
            Set(ByVal value As String)
                AccountName = value
            End Set
        End Property
        Public Property Comment() As String
        Public Property IdleMinutes() As Integer
        Public Property IdleDeadline() As Integer
        Private Property Flags() As String
        Private Property LastRun() As String

        ''' <summary>
        ''' A job never runs here, so it is always ready.
        ''' </summary>
        Public Function Status() As String
            Return "Ready"
        End Function

        Public Sub GetStatus(ByRef flagList As Object, ByRef spacePosition As Object)
            flagList = Flags
            spacePosition = Flags.IndexOf(" "c)
        End Sub

        Public Sub SetFlags(ByVal flagList As Object, ByVal mode As Object)
            Flags = If(flagList Is Nothing, String.Empty, flagList.ToString())
        End Sub

        ''' <summary>
        ''' The flag list and its number of flags.
        ''' </summary>
        Public Sub GetFlags(ByRef flagList As Object, ByRef flagCount As Object)
            flagList = Flags
            flagCount = Flags.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries).Length
        End Sub

        Public Sub GetTaskIdleTime(ByRef idleMinutes As Object, ByRef deadlineMinutes As Object)
            GetOnIdle(idleMinutes, deadlineMinutes)
        End Sub

        Public Sub SetTaskIdleTime(ByVal idleMinutes As Integer, ByVal deadlineMinutes As Integer)
            SetOnIdle(idleMinutes, deadlineMinutes)
        End Sub

        Public Sub GetOnIdle(ByRef idleMinutes As Object, ByRef deadlineMinutes As Object)
            idleMinutes = Me.IdleMinutes
            deadlineMinutes = Me.IdleDeadline
        End Sub

        Public Sub SetOnIdle(ByVal idleMinutes As Integer, ByVal deadlineMinutes As Integer)
            Me.IdleMinutes = idleMinutes
            Me.IdleDeadline = deadlineMinutes
        End Sub

        Public Function NewTrigger(ByVal index As Integer) As JobTrigger
            Dim trigger As New JobTrigger()
            _triggers(index) = trigger
            Return trigger
        End Function

        Public Function GetTrigger(ByVal index As Integer) As JobTrigger
            Dim trigger As JobTrigger = Nothing
            If Not _triggers.TryGetValue(index, trigger) Then
                Throw New ArgumentOutOfRangeException("index", index, "The job has no trigger with this index.")
            End If
            Return trigger
        End Function

        ''' <summary>
        ''' The trigger at that index; a missing one is an error.
        ''' </summary>
        Public Function Schedule(ByVal index As Integer) As JobTrigger
            Return GetTrigger(index)
        End Function

        ''' <summary>
        ''' The trigger at that index for changing; a new one is made when there is none.
        ''' </summary>
        Public Function EditSchedule(ByVal index As Integer) As JobTrigger
            Dim trigger As JobTrigger = Nothing
            If _triggers.TryGetValue(index, trigger) Then Return trigger
            Return NewTrigger(index)
        End Function

        ''' <summary>
        ''' The time of the last run as text; a job that never ran gives "Never".
        ''' </summary>
        Public Function LastRunTime() As String
            Return If(LastRun.Length = 0, "Never", LastRun)
        End Function

        ''' <summary>
        ''' The start boundary and start time of the first trigger; "Never" without a trigger.
        ''' </summary>
        Public Function NextRunTime() As String
            If _triggers.Count = 0 Then Return "Never"
            Dim trigger As JobTrigger = _triggers.Values.First()
            Return (trigger.StartBoundary & " " & trigger.StartTime).Trim()
        End Function

        ''' <summary>
        ''' Nothing until the job has run.
        ''' </summary>
        Public Function LastRunStatus() As Object
            Return If(LastRun.Length = 0, Nothing, CObj(0))
        End Function

        ''' <summary>
        ''' The time of the last run and its exit code.
        ''' </summary>
        Public Sub GetLastRunStatus(ByRef runTime As Object, ByRef exitCode As Object)
            runTime = LastRunTime()
            Dim description As Object = Nothing
            GetExitCode(exitCode, description)
        End Sub

        Public Sub GetExitCode(ByRef exitCode As Object, ByRef description As Object)
            exitCode = 0
            description = String.Empty
        End Sub

        Friend Function ToXml() As XElement
            Dim element As New XElement("Job", _
                New XAttribute("Name", Name), _
                New XAttribute("AccountName", AccountName), _
                New XAttribute("Parameters", Parameters), _
                New XAttribute("ApplicationName", ApplicationName), _
                New XAttribute("Comment", Comment), _
                New XAttribute("Flags", Flags), _
                New XAttribute("IdleMinutes", IdleMinutes), _
                New XAttribute("IdleDeadline", IdleDeadline), _
                New XAttribute("LastRun", LastRun))
            For Each pair As KeyValuePair(Of Integer, JobTrigger) In _triggers
                Dim triggerElement As XElement = pair.Value.ToXml()
                triggerElement.SetAttributeValue("Index", pair.Key)
                element.Add(triggerElement)
            Next
            Return element
        End Function

        Friend Shared Function FromXml(ByVal element As XElement) As ScheduledJob
            Dim job As New ScheduledJob(CStr(element.Attribute("Name")))
            job.AccountName = CStr(element.Attribute("AccountName"))
            job.Parameters = CStr(element.Attribute("Parameters"))
            job.ApplicationName = If(CStr(element.Attribute("ApplicationName")), String.Empty)
            job.Comment = CStr(element.Attribute("Comment"))
            job.Flags = CStr(element.Attribute("Flags"))
            job.IdleMinutes = CInt(element.Attribute("IdleMinutes"))
            job.IdleDeadline = CInt(element.Attribute("IdleDeadline"))
            job.LastRun = CStr(element.Attribute("LastRun"))
            For Each triggerElement As XElement In element.Elements("Trigger")
                job._triggers(CInt(triggerElement.Attribute("Index"))) = JobTrigger.FromXml(triggerElement)
            Next
            Return job
        End Function
    End Class

End Namespace
