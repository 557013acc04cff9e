' The string table MessageText of the list updater's other-version wizards (TaskWizard, ScheduleTaskUi,
' App/MetadataPages, ExportTaskViews), which no file declares: each member returns its own name as a
' placeholder. Members are added as their callers come into the build.
Friend NotInheritable Class MessageText
    Public Const [CopyDataDescription] As String = NameOf([CopyDataDescription])
    Public Const [CopyDataStep1] As String = NameOf([CopyDataStep1])
    Public Const [CopyDataStep2] As String = NameOf([CopyDataStep2])
    Public Const [CopyDataStep3] As String = NameOf([CopyDataStep3])
    Public Const [DescriptionLabelName] As String = NameOf([DescriptionLabelName])
    Public Const [DescriptionLabelTextKey] As String = NameOf([DescriptionLabelTextKey])
    Public Const [DescriptionPageHeader] As String = NameOf([DescriptionPageHeader])
    Public Const [DescriptionPageName] As String = NameOf([DescriptionPageName])
    Public Const [DescriptionPageTitle] As String = NameOf([DescriptionPageTitle])
    Public Const [FolderCreatorDescription] As String = NameOf([FolderCreatorDescription])
    Public Const [FolderCreatorStep1] As String = NameOf([FolderCreatorStep1])
    Public Const [FolderCreatorStep2] As String = NameOf([FolderCreatorStep2])
    Public Const [LoadPageError] As String = NameOf([LoadPageError])
    Public Const [TaskDetailsHeading] As String = NameOf([TaskDetailsHeading])
    Public Const [ApplicationSubTaskPrefix] As String = NameOf([ApplicationSubTaskPrefix])
    Public Const [ApplicationTaskType] As String = NameOf([ApplicationTaskType])
    Public Const [ShowWizardLogDescription] As String = NameOf([ShowWizardLogDescription])
    Public Const [ShowWizardLogText] As String = NameOf([ShowWizardLogText])
    Public Const [TaskSubTaskPrefix] As String = NameOf([TaskSubTaskPrefix])
End Class
