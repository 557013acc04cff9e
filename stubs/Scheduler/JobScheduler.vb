' Stand-in for the scheduler COM object "VSSSCHEDULEMGR.JobScheduler", which the product creates
' with CreateObject to register its task runner as scheduled jobs. Only the members that the
' product calls are here, written from those calls. Jobs are kept in an XML file per scheduler
' handle (Connect) in the folder named by the environment variable PELVERA_SCHEDULER_STORE, or
' else in the user's local application data folder (Pelvera\Scheduler). Changes reach the file on
' Save. Nothing is ever started: the stand-in stores jobs and triggers, it runs none of them.
' The scheduler is called in two forms: Connect/NewTask/GetTask/Save and, from the migrator's
' ScheduleTaskSettings, ScheduleHandle/Addtask/EditTask/Job/GetTasks/SaveTask; both reach the
' same jobs.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Linq

Namespace VSSSCHEDULEMGR

    <ComVisible(True), ProgId("VSSSCHEDULEMGR.JobScheduler")> _
    Public Class JobScheduler

        Public Const StoreVariable As String = "PELVERA_SCHEDULER_STORE"

        Private _handle As String = String.Empty
        Private _jobs As New List(Of ScheduledJob)

        ''' <summary>
        ''' The scheduler handle; setting it loads the jobs stored under that handle.
        ''' </summary>
        Public Property Connect() As String
            Get
                Return _handle
            End Get
            Set(ByVal value As String)
                _handle = If(value, String.Empty)
                Load()
            End Set
        End Property

        ''' <summary>
        ''' The same handle as Connect, under the name the migrator's schedule settings use.
        ''' </summary>
        Public Property ScheduleHandle() As String
            Get
                Return Connect
            End Get
            Set(ByVal value As String)
                Connect = value
            End Set
        End Property

        Public Shared ReadOnly Property StoreFolder() As String
            Get
                Dim folder As String = Environment.GetEnvironmentVariable(StoreVariable)
                If String.IsNullOrEmpty(folder) Then
                    folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Pelvera", "Scheduler")
                End If
                Return folder
            End Get
        End Property

        Private ReadOnly Property StoreFile() As String
            Get
                Dim name As String = If(_handle.Length = 0, "default", _handle)
                For Each c As Char In Path.GetInvalidFileNameChars()
                    name = name.Replace(c, "_"c)
                Next
                Return Path.Combine(StoreFolder, name & ".jobs.xml")
            End Get
        End Property

        ''' <summary>
        ''' The names of all jobs; count receives their number.
        ''' </summary>
        Public Function GetRunningTasks(ByRef count As Object) As Object
            Dim names(_jobs.Count - 1) As String
            For i As Integer = 0 To _jobs.Count - 1
                names(i) = _jobs(i).Name
            Next
            count = names.Length
            Return names
        End Function

        ''' <summary>
        ''' The names of all jobs with the scheduler's ".job" extension; count receives their number.
        ''' </summary>
        Public Function GetTasks(ByRef count As Object) As Object
            Dim names(_jobs.Count - 1) As String
            For i As Integer = 0 To _jobs.Count - 1
                names(i) = _jobs(i).Name & JobExtension
            Next
            count = names.Length
            Return names
        End Function

        ''' <summary>
        ''' The job of that name (with or without ".job"), or Nothing.
        ''' </summary>
        Public Function Job(ByVal name As String) As ScheduledJob
            Return Find(name)
        End Function

        ''' <summary>
        ''' The job of that name for changing; a missing job is an error.
        ''' </summary>
        Public Function EditTask(ByVal name As String) As ScheduledJob
            Return GetTask(name)
        End Function

        ''' <summary>
        ''' Adds a job of that name, as NewTask; it reaches the store on SaveTask.
        ''' </summary>
        Public Sub Addtask(ByVal name As String)
            NewTask(StripExtension(name))
        End Sub

        Public Sub SaveTask()
            Save()
        End Sub

        ''' <summary>
        ''' The job of that name, or Nothing.
        ''' </summary>
        Public Function Item(ByVal name As String) As ScheduledJob
            Return Find(name)
        End Function

        ''' <summary>
        ''' The job of that name; a missing job is an error.
        ''' </summary>
        Public Function GetTask(ByVal name As String) As ScheduledJob
            Dim job As ScheduledJob = Find(name)
            If job Is Nothing Then
                Throw New FileNotFoundException("The scheduled job does not exist.", name)
            End If
            Return job
        End Function

        ''' <summary>
        ''' Starts a new job definition under that name; one of the same name is replaced.
        ''' </summary>
        Public Sub NewTask(ByVal name As String)
            Dim existing As ScheduledJob = Find(name)
            If existing IsNot Nothing Then
                _jobs.Remove(existing)
            End If
            _jobs.Add(New ScheduledJob(name))
        End Sub

        Public Sub DeleteTask(ByVal name As String)
            Dim job As ScheduledJob = GetTask(name)
            _jobs.Remove(job)
            Save()
        End Sub

        ''' <summary>
        ''' Writes every job of this handle to the store file.
        ''' </summary>
        Public Sub Save()
            Directory.CreateDirectory(StoreFolder)
            Dim root As New XElement("Jobs", New XAttribute("Handle", _handle))
            For Each job As ScheduledJob In _jobs
                root.Add(job.ToXml())
            Next
            root.Save(StoreFile)
        End Sub

        Private Sub Load()
            _jobs.Clear()
            If File.Exists(StoreFile) Then
                For Each jobElement As XElement In XElement.Load(StoreFile).Elements("Job")
                    _jobs.Add(ScheduledJob.FromXml(jobElement))
                Next
            End If
        End Sub

        Private Const JobExtension As String = ".job"

        Private Shared Function StripExtension(ByVal name As String) As String
            If name IsNot Nothing AndAlso name.EndsWith(JobExtension, StringComparison.OrdinalIgnoreCase) Then
                Return name.Substring(0, name.Length - JobExtension.Length)
            End If
            Return name
        End Function

        Private Function Find(ByVal name As String) As ScheduledJob
            name = StripExtension(name)
            For Each job As ScheduledJob In _jobs
                If String.Equals(job.Name, name, StringComparison.OrdinalIgnoreCase) Then
                    Return job
                End If
            Next
            Return Nothing
        End Function
    End Class

End Namespace
