' Loader of a saved task's settings (missing from the first commit), written from LoadTaskSettings:
' it reads the task file through the list-updater model (part 023) and hands on its title and
' destination site. The loader opens no history, log or file manager of its own.
Imports Pelvera.DocKIT.AllList.Updating.Model

Friend Class TaskLoader

    Private ReadOnly _settings As TaskSettings

    Public Sub New(ByVal taskName As String, ByVal taskType As String)
        _settings = TaskSettings.CreateInstance(taskName, taskType)
    End Sub

    Public ReadOnly Property ScheduleProfile() As String
        Get
            Return _settings.ScheduleProfile
        End Get
    End Property

    Public ReadOnly Property DestinationSite() As SiteDetails
        Get
            Return _settings.DestinationSite
        End Get
    End Property

    ''' <summary>A scaled (batch spreadsheet) task keeps its items in a spreadsheet beside the task file.</summary>
    Public Function IsScaledFile() As Boolean
        Return _settings.TaskType = "AllListUpdatingBatchMode"
    End Function

    Public ReadOnly Property TaskHistory() As IDisposable
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property TaskLog() As IDisposable
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property FileManager() As IDisposable
        Get
            Return Nothing
        End Get
    End Property

End Class
