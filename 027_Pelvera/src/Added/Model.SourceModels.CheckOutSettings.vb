Namespace SourceModels

    ''' <summary>
    ''' The existing-file and checked-out-file settings of the other version's import wizard, held by its
    ''' wizard context (WizardContext.ProfileData) and read and written by its pages (App/Credentials).
    ''' </summary>
    Partial Public Class CheckOutSettings

        Public Enum ExistingFileSettingsOptions
            DoNotOverwriteExisting = 0
            OverwriteExisting
            OverwriteExistingIgnoringCheckedOutFiles
            OverwriteWithSpecificFilter
            ' CheckOutOptionsPage's name of the option it sets where its twin sets OverwriteExisting.
            SelectAnothervalue = OverwriteExisting
        End Enum

        Public Enum CheckedOutUserOptions
            SkipCheckedOutFile = 0
            CheckOutFileToObjectLevelConfiguredAccount
            CheckOutFileToObjectOwningActiveDirectoryAccount
            ' CheckOutOptionsPage's names: the same user (the configured account), no change (skip), another user.
            CheckedOutBySameUser = CheckOutFileToObjectLevelConfiguredAccount
            NotChange = SkipCheckedOutFile
            SelectAnotherUser = CheckOutFileToObjectOwningActiveDirectoryAccount
        End Enum

        Public Property ExistingFileSettings() As ExistingFileSettingsOptions
        Public Property CheckedOutUserOption() As CheckedOutUserOptions

        ''' <summary>The file and folder name filters of OverwriteWithSpecificFilter.</summary>
        Public Property FileNameFilter() As String = String.Empty
        Public Property FolderNameFilter() As String = String.Empty

        Public Property IgnoreCheckedOutFiles() As Boolean
        Public Property UpdateReferencesInWebParts() As Boolean

    End Class

End Namespace
