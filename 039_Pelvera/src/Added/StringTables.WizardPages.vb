' The task wizard's pages' string tables and constant classes, which no file holds: texts are placeholders (each its
' own name); the template set and configuration numbers only need to be distinct.

Namespace Pelvera.XPlica.UIManagement.Wizards

    ''' <summary>The schedule texts of the task settings pages.</summary>
    Friend NotInheritable Class ResourceErrorStrings
        Public Const [AtTask] As String = NameOf([AtTask])
        Public Const [AtWeek] As String = NameOf([AtWeek])
        Public Const [EndDate] As String = NameOf([EndDate])
        Public Const [Occur] As String = NameOf([Occur])
        Public Const [RepeatTask] As String = NameOf([RepeatTask])
        Public Const [RepeatTaskDuration] As String = NameOf([RepeatTaskDuration])
        Public Const [RepeatTaskTime] As String = NameOf([RepeatTaskTime])
        Public Const [StartDate] As String = NameOf([StartDate])
        Public Const [TaskEvery] As String = NameOf([TaskEvery])
        Public Const [TaskIdle] As String = NameOf([TaskIdle])
        Public Const [TaskLogon] As String = NameOf([TaskLogon])
        Public Const [TaskMonths] As String = NameOf([TaskMonths])
        Public Const [TaskOn] As String = NameOf([TaskOn])
        Public Const [TaskOption] As String = NameOf([TaskOption])
        Public Const [TaskOption1] As String = NameOf([TaskOption1])
        Public Const [TaskStartTimeFormat] As String = NameOf([TaskStartTimeFormat])
        Public Const [TaskStartTimeFormatError] As String = NameOf([TaskStartTimeFormatError])
        Public Const [TaskSystem] As String = NameOf([TaskSystem])
    End Class

    ''' <summary>The task settings pages' schedule messages.</summary>
    Friend NotInheritable Class ResourceManageTask
        Public Const [InitializeScheduleSettings_ERROR] As String = NameOf([InitializeScheduleSettings_ERROR])
        Public Const [dayTimeFormat] As String = NameOf([dayTimeFormat])
    End Class

    ''' <summary>The schedule messages.</summary>
    Friend NotInheritable Class ResourceScheduleMessages
        Public Const [DialogTitle] As String = NameOf([DialogTitle])
        Public Const [schedultDescGen] As String = NameOf([schedultDescGen])
        Public Const [updateControls] As String = NameOf([updateControls])
    End Class

    ''' <summary>The schedule settings' texts.</summary>
    Friend NotInheritable Class ResourceScheduleSetting
        Public Const [DefaultDateValue] As String = NameOf([DefaultDateValue])
        Public Const [TaskStartDateFormat] As String = NameOf([TaskStartDateFormat])
    End Class

    ''' <summary>Log message texts.</summary>
    Friend NotInheritable Class LogMessages
        Public Const [wfbp] As String = NameOf([wfbp])
        Public Const [wflg] As String = NameOf([wflg])
        Public Const [wfnpna] As String = NameOf([wfnpna])
    End Class

    ''' <summary>The error log's source names.</summary>
    Friend NotInheritable Class ErrorLogConstants
        Public Const [CLeadService] As String = NameOf([CLeadService])
    End Class

    ''' <summary>The migration view's log source.</summary>
    Friend NotInheritable Class DmsMigrationView
        Public Const [SOURCE_NAME] As String = NameOf([SOURCE_NAME])
    End Class

    ''' <summary>The log module names.</summary>
    Friend NotInheritable Class SupportedModules
        Public Const [CreateAndEditTask] As String = NameOf([CreateAndEditTask])
    End Class

    ''' <summary>The process names the pages start.</summary>
    Friend NotInheritable Class BuildTaskVariableResources
        Public Const [GetTemplates] As String = NameOf([GetTemplates])
    End Class

    ''' <summary>The schedule description's unit texts.</summary>
    Friend NotInheritable Class ScheduleControl
        Public Const [Days] As String = NameOf([Days])
        Public Const [Weeks] As String = NameOf([Weeks])
        Public Const [Months] As String = NameOf([Months])
    End Class

    ''' <summary>Reads a text of the application's resources by its key (placeholder: the key).</summary>
    Friend NotInheritable Class ApplicationResourceManager
        Public Shared Function GetString(ByVal key As String) As String
            Return key
        End Function
    End Class

    ''' <summary>The pages' images: a blank placeholder.</summary>
    Friend NotInheritable Class ResourceImages
        Public Shared ReadOnly Property WarningIcon() As System.Drawing.Image
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Class

    ''' <summary>The task types the permission pages compare with.</summary>
    Friend NotInheritable Class TaskDefs
        Friend NotInheritable Class TaskType
            Public Const [ImportPermissions] As String = NameOf([ImportPermissions])
            Public Const [ImportSharePolicies] As String = NameOf([ImportSharePolicies])
        End Class
    End Class

    ''' <summary>The template sets the mapping pages open the template manager on.</summary>
    Public Enum TaskWizardEnumLatest
        DomainMapping = 1
        UserMapping
        SmallBoxMapping
        PermissionMapping
        ListCreationOptions
    End Enum

    ''' <summary>The configuration types of the template manager.</summary>
    Public Enum ConfigType
        Column_Creation = 1
    End Enum

    ''' <summary>The template manager's page ids.</summary>
    Friend NotInheritable Class TaskDefinitionWizardConstants
        Public Const WIZARDPAGE_SYSTEMUSERS_ID As Integer = 2
    End Class

End Namespace

Namespace Pelvera.XPlica.UIManagement

End Namespace
