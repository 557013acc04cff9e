' ImportModel.ContentSource: the other version's name of the importer's task model, constructed
' as 010's Pelvera.Dockit.Importing.Model.TaskSettings is (task name and type, optionally the
' settings path), whose tables, reading and saving it inherits.
Namespace ImportModel

    Public Class ContentSource
        Inherits AppEnvironmentHost.ConfigurationSource

        Public Sub New(ByVal taskname As String, ByVal type As String)
            MyBase.New(taskname, type)
        End Sub

        Public Sub New(ByVal taskname As String, ByVal type As String, ByVal tasksettingspath As String)
            MyBase.New(taskname, type, tasksettingspath)
        End Sub

        ''' <summary>The task's connection to its site (TaskProgressForm reads its provider, authentication and user).</summary>
        Public Function GetParameters() As ConnectionParameters
            Return New ConnectionParameters(Site)
        End Function

        ''' <summary>Whether the run re-imports (the runner's isTaskReimport, as 010's TaskRunner(TaskSettings) takes it).</summary>
        Public Function GetTaskOptions() As Boolean
            Return IsTaskReimport
        End Function

    End Class

    ''' <summary>010's SiteDetails under the names TaskProgressForm reads them by.</summary>
    Public Class ConnectionParameters
        Private ReadOnly _site As Pelvera.Dockit.Importing.Model.SiteDetails

        Public Sub New(ByVal site As Pelvera.Dockit.Importing.Model.SiteDetails)
            _site = site
        End Sub

        Public Function GetStsProvider() As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Return _site.Provider
        End Function

        Public Function GetAuthenticationMode() As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
            Return _site.Authentication
        End Function

        Public Function GetAuthenticationUsed() As String
            Return _site.Authentication.ToString()
        End Function

        Public Function GetUserName() As String
            Return _site.DomainUserName
        End Function
    End Class

    ''' <summary>The holder of a task's settings: the task wizard's navigators (TaskWizard2), to which TaskWizardForm
    ''' hands the task as an ITaskSettingsReceiver.</summary>
    Public Interface ITaskSettingsOwner
        Inherits ITaskSettingsReceiver
    End Interface

End Namespace

Namespace AppEnvironmentHost

    ''' <summary>
    ''' The task model as the run's forms cast it (TaskProgressForm hands it to its runner's ValidateTaskSettings):
    ''' 010's TaskSettings, of which ContentSource is the importer's kind.
    ''' </summary>
    Public MustInherit Class ConfigurationSource
        Inherits Pelvera.Dockit.Importing.Model.TaskSettings

        Protected Sub New(ByVal taskname As String, ByVal type As String)
            MyBase.New(taskname, type)
        End Sub

        Protected Sub New(ByVal taskname As String, ByVal type As String, ByVal tasksettingspath As String)
            MyBase.New(taskname, type, tasksettingspath)
        End Sub

        ''' <summary>The task's settings file (the runner's reimportTaskPath, as 010's TaskRunner(TaskSettings) takes it).</summary>
        Public Function GetConfiguration() As String
            Return TaskSettingsPath
        End Function

    End Class

End Namespace
