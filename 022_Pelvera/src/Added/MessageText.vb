' The string table MessageText of the list updater's other-version wizards (TaskWizard, ScheduleTaskUi,
' App/MetadataPages, ExportTaskViews), which no file declares: each member returns its own name as a
' placeholder. Members are added as their callers come into the build.
Partial Friend NotInheritable Class MessageText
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
    ' App/MetadataPages/CredentialsWizardPage calls these as functions.
    Public Shared Function [PageCaption]() As String
        Return NameOf([PageCaption])
    End Function
    Public Shared Function [PageDescription]() As String
        Return NameOf([PageDescription])
    End Function
    Public Shared Function [PasswordMask]() As String
        Return NameOf([PasswordMask])
    End Function
    Public Shared Function [PasswordMaskTag]() As String
        Return NameOf([PasswordMaskTag])
    End Function
    Public Shared Function [UserContextError]() As String
        Return NameOf([UserContextError])
    End Function
    Public Shared Function [UserNameRequired]() As String
        Return NameOf([UserNameRequired])
    End Function
    Public Shared Function [UserNameInvalid]() As String
        Return NameOf([UserNameInvalid])
    End Function
    Public Shared Function [UserNameSeparator]() As String
        Return NameOf([UserNameSeparator])
    End Function
    Public Shared Function [FindUserError]() As String
        Return NameOf([FindUserError])
    End Function
    Public Shared Function [HelpBasePath]() As String
        Return NameOf([HelpBasePath])
    End Function
    Public Shared Function [HelpFileName]() As String
        Return NameOf([HelpFileName])
    End Function
End Class
