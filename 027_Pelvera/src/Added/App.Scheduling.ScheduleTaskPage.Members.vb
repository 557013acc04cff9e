' What the other-version schedule page (App/Scheduling/ScheduleTaskPage, its partials .2-.4 and gV32j.vb) calls and no file
' holds, joined to 010's task model as the page's built twin (Wizard/Pages/TaskSettingsPage) reads it:
' - the page's task (_TaskSettings; .3 names it Controller, .4 Instance) and the navigator it takes it from (MainNavigator =
'   App2.ITaskSettingsHost, a project alias);
' - TaskSettings2: Name = TaskName, IsRunNow = IsRunRequires, ScheduleTask/ScheduleTaskSettings/GetScheduleSettings = the
'   task's schedule (ScheduleSettings), TaskColor = CategoryName (the category whose colour the list shows), the run-as
'   profile (SchedulerProfile, GetConnectionSettings, GetProfile, Details) = the task's site account (010's SiteDetails);
'   the list exporter's export options (SelectedExportOption, IsTaskSelected/IsListSelected, TemplateBasedOn, the AllList
'   export locations) are those of an import task: no export option, no task or list selected;
' - Contracts.AccountValidator: the stored profiles (016's ProfileManagerBase), the default profile being the signed-in
'   Windows account; ColorPalette.GetColors = the categories (016's CategoryManager); HelpDialog = the web SSO dialog the
'   twin opens from the same link (App.Scheduling.HelpDialog, in App.Scheduling.CredentialsView.Members.vb).
Namespace App.Scheduling

    Partial Class ScheduleTaskPage
        Private _TaskSettings As App2.TaskSettings2

        Private ReadOnly Property Controller As App2.TaskSettings2
            Get
                Return _TaskSettings
            End Get
        End Property

        Private ReadOnly Property Instance As App2.TaskSettings2
            Get
                Return _TaskSettings
            End Get
        End Property
    End Class

    Friend NotInheritable Class ColorPalette
        Private Sub New()
        End Sub

        Public Shared Function GetColors() As Dictionary(Of String, String)
            Return Pelvera.Dockit.AllList.CategoryManager.DeserializeGroups()
        End Function
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2
        Implements Contracts.IScheduleTaskSettingsSource

        Private ReadOnly _templateBasedOn As New ExportTemplateOptions()
        Private _userName As String = String.Empty

        Public Property Name As String
            Get
                Return TaskName
            End Get
            Set(ByVal value As String)
                TaskName = value
            End Set
        End Property

        Public Property IsRunNow As Boolean
            Get
                Return IsRunRequires
            End Get
            Set(ByVal value As Boolean)
                IsRunRequires = value
            End Set
        End Property

        Public Property TaskColor As String
            Get
                Return CategoryName
            End Get
            Set(ByVal value As String)
                CategoryName = value
            End Set
        End Property

        Public ReadOnly Property ScheduleTask As Pelvera.Windows.Application.Schedule.ScheduleTaskSettings
            Get
                Return ScheduleSettings
            End Get
        End Property

        Public ReadOnly Property ScheduleTaskSettings As Pelvera.Windows.Application.Schedule.ScheduleTaskSettings
            Get
                Return ScheduleSettings
            End Get
        End Property

        Public Function GetScheduleSettings() As Pelvera.Windows.Application.Schedule.ScheduleTaskSettings Implements Contracts.IScheduleTaskSettingsSource.GetScheduleSettings
            Return ScheduleSettings
        End Function

        Public Function GetTaskKind() As String Implements Contracts.IScheduleTaskSettingsSource.GetTaskKind
            Return TaskType
        End Function

        Public Function IsRunNowSelected() As Boolean Implements Contracts.IScheduleTaskSettingsSource.IsRunNowSelected
            Return IsRunRequires
        End Function

        Public Function IsRunOnceOnly() As Boolean
            Return ScheduleSettings.ScheduleRunType = Pelvera.Windows.Application.Schedule.ScheduleTaskRunType.RunOnce
        End Function

        Public ReadOnly Property SchedulerProfile As SiteAccount
            Get
                Return New SiteAccount(Me)
            End Get
        End Property

        Public ReadOnly Property Details As SiteAccount
            Get
                Return New SiteAccount(Me)
            End Get
        End Property

        Public Function GetConnectionSettings() As SiteAccount
            Return New SiteAccount(Me)
        End Function

        Public Function GetProfile() As SiteAccount
            Return New SiteAccount(Me)
        End Function

        ''' <summary>The name the page records in the profile history for the task.</summary>
        Public Property UserName As String
            Get
                Return _userName
            End Get
            Set(ByVal value As String)
                _userName = value
            End Set
        End Property

        Public ReadOnly Property ProfileName As String
            Get
                Return Site.DomainUserName
            End Get
        End Property

        Public ReadOnly Property IsEditMode As Boolean
            Get
                Return Not String.IsNullOrEmpty(ExistingTaskName)
            End Get
        End Property

        Public ReadOnly Property IsTaskExportRequest As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ActiveTab As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property SelectedExportOption As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Function IsTaskSelected() As Boolean
            Return False
        End Function

        Public Function IsListSelected() As Boolean
            Return False
        End Function

        Public ReadOnly Property TemplateBasedOn As ExportTemplateOptions
            Get
                Return _templateBasedOn
            End Get
        End Property

        Public ReadOnly Property AllListFolderLocation As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property MapExportLocation As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property TaskExportLocation As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property MapSettings As ExportLocationSettings
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property TaskSettings As ExportLocationSettings
            Get
                Return Nothing
            End Get
        End Property

        Public Sub AddTaskListToAllListXML(ByVal profileName As String)
        End Sub
    End Class

    ''' <summary>The task's site account as the schedule page reads and sets it (010's SiteDetails).</summary>
    Partial Public Class SiteAccount
        Private ReadOnly _task As TaskSettings2
        Private ReadOnly _site As Pelvera.Dockit.Importing.Model.SiteDetails

        Public Sub New(ByVal task As TaskSettings2)
            _task = task
            _site = task.Site
        End Sub

        Public Function GetAuthenticationType() As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
            Return _site.Authentication
        End Function

        Public ReadOnly Property AuthenticationType As Integer
            Get
                Return CInt(_site.Authentication)
            End Get
        End Property

        Public Function UsesCurrentUser() As Boolean
            Return _site.UseCurrentlyLoggedOnUser
        End Function

        Public Function GetUserName() As String
            Return _site.DomainUserName
        End Function

        Public ReadOnly Property UserName As String
            Get
                Return _site.DomainUserName
            End Get
        End Property

        Public Property IsDefaultProfile As Boolean
            Get
                Return _site.UseCurrentlyLoggedOnUser
            End Get
            Set(ByVal value As Boolean)
                _site.UseCurrentlyLoggedOnUser = value
            End Set
        End Property

        Public Property UseStandardAuthentication As Boolean
            Get
                Return Not _site.UseCurrentlyLoggedOnUser
            End Get
            Set(ByVal value As Boolean)
                _site.UseCurrentlyLoggedOnUser = Not value
            End Set
        End Property

        Public Property ProfileName As String
            Get
                Return _site.DomainUserName
            End Get
            Set(ByVal value As String)
                _site.DomainUserName = value
            End Set
        End Property

        Public Property STSPrvdr As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider
            Get
                Return _site.Provider
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.StsProvider)
                _site.Provider = value
            End Set
        End Property

        Public Property SPAuthMode As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode
            Get
                Return _site.Authentication
            End Get
            Set(ByVal value As Pelvera.SharePoint.Remoting.RequestManagement.SPAuthenticationMode)
                _site.Authentication = value
            End Set
        End Property

        ''' <summary>The web SSO help pages the page's link opens: an import task names none.</summary>
        Public ReadOnly Property WelcomeFilePath As String
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property LicenseWelcomeFilePath As String
            Get
                Return String.Empty
            End Get
        End Property
    End Class

    ''' <summary>The list exporter's template choice: an import task exports nothing.</summary>
    Public Class ExportTemplateOptions
        Public ReadOnly Property IsRemoteLocalizationExportSelected As Boolean
            Get
                Return False
            End Get
        End Property
    End Class

    ''' <summary>The list exporter's export target settings (its AllList export): an import task has none.</summary>
    Public Class ExportLocationSettings
        Public Property TargetLocation As String
        Public Property TaskTargetLocation As String

        Public Sub SaveSettings()
        End Sub
    End Class

End Namespace

Namespace Contracts

    ''' <summary>The schedule members of the task settings as ScheduleTaskPage reads them through ITaskSettings.</summary>
    Public Interface IScheduleTaskSettingsSource
        Function GetScheduleSettings() As Pelvera.Windows.Application.Schedule.ScheduleTaskSettings
        Function GetTaskKind() As String
        Function IsRunNowSelected() As Boolean
    End Interface

    Partial Public Interface ITaskSettings
        Inherits IScheduleTaskSettingsSource
    End Interface

    Partial Public NotInheritable Class AccountValidator
        ''' <summary>The profile whose password was set last (queued by SetPassword); SaveProfile stores it.</summary>
        Public Shared ReadOnly Property CurrentProfileName As String
            Get
                Return Pelvera.DMS.ProfileManagerBase.LazyUserName
            End Get
        End Property

        Public Shared Function GetProfileList(ByVal sortAsListed As Boolean) As String()
            Return Pelvera.DMS.ProfileManagerBase.GetProfiles(sortAsListed)
        End Function

        Public Shared Function IsKnownAccount(ByVal profileName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

        Public Shared Function IsValidAccount(ByVal profileName As String) As Boolean
            Return Pelvera.DMS.ProfileManagerBase.IsProfileExists(profileName)
        End Function

        ''' <summary>The default profile is the signed-in Windows account, which needs no stored password.</summary>
        Public Shared Function IsDefaultProfile(ByVal profileName As String) As Boolean
            Return String.Equals(profileName, Environment.UserDomainName & "\" & Environment.UserName, StringComparison.InvariantCultureIgnoreCase)
        End Function

        ''' <summary>Queues the profile with its password (as the twin TaskSettingsPage: LazyAddProfile).</summary>
        Public Shared Sub SetPassword(ByVal profileName As String, ByVal password As String)
            Pelvera.DMS.ProfileManagerBase.LazyAddProfile(profileName, password)
        End Sub

        ''' <summary>Stores the queued profile: added when new, its password updated otherwise.</summary>
        Public Shared Function SaveProfile() As Boolean
            Return Pelvera.DMS.ProfileManagerBase.CommitLazyAdd()
        End Function

        ''' <summary>A new password typed for the default profile's account.</summary>
        Public Shared Sub ChangeProfileName(ByVal profileName As String, ByVal password As String)
            Pelvera.DMS.ProfileManagerBase.UpdateProfile(profileName, password)
        End Sub
    End Class

End Namespace
