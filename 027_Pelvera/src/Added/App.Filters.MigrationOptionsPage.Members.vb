' What the other version's existing-file options page (App/Filters/MigrationOptionsPage) calls and no file holds, each
' joined as its built twin FileVersionStatus reads the same options of 010's model:
' - ContentSource.ImportConfiguration: the task's file options (010's FileOptions): ExistingFileSettings = Option,
'   UpdateWithoutVersion = VersionSuppressRequired, CULeaveAsIs = UserCheckedOutAction,
'   MigrateWithErrorsOrWarningsWithLogging = DoNotImportWithErrors;
' - ImportModel.FileSettingsEnums: 010's option values under the page's names (IncrementVersion = CreateNewVersion);
' - ConfigurationSource.LocationType = the task type (what the twin compares at that place; Constants.SHAREPOINT, the
'   value compared with, is a placeholder), TemplateName = the task's mapping template, TemplateExistsInDatabase =
'   IsTaskReimport (where the page locks its groups, the twin does so on re-import);
' - the page's own m_Controller field, HelpTopic and RefreshBindings (marks the page changed, as the twin's handlers
'   set IsDirty).
' App/Filters/FileOptionsPage reads the same options as ContentSource.ImportSettings (its twins the wizard's
' FileOptionsPage and App/Scheduling FileOptionsView: prefix/suffix = PrependText/AppendText, checked-out option,
' version suppression, migrate-with-errors = DoNotImportWithErrors); IsDocumentMigration = IsTaskReimport (their lock);
' WizardType = the task type; its page members below.
Namespace App.Filters

    Partial Class MigrationOptionsPage
        Private m_Controller As ImportModel.ContentSource

        ''' <summary>The help page of the page (set by its designer).</summary>
        Public Property HelpTopic As String

        Private Sub RefreshBindings(ByVal changed As Boolean)
            IsDirty = changed
        End Sub
    End Class

    Partial Class FileOptionsPage
        ' The page's title it compares the wizard type with, and its two validation messages: placeholders.
        Private Const FilePageTitle As String = NameOf(FilePageTitle)
        Private Const CreateExtensionForExistingFile As String = NameOf(CreateExtensionForExistingFile)
        Private Const PrefixBadCharacters As String = NameOf(PrefixBadCharacters)

        ''' <summary>The help page and tool tip of the page (set by its designer).</summary>
        Public Property HelpTopic As String
        Public Property ToolTipText As String

        Private Sub OnSettingsChanged(ByVal changed As Boolean)
            IsDirty = changed
        End Sub

        ''' <summary>Clears the validation mark of the new-name option (its twin clears the page's errors).</summary>
        Private Sub ClearExtensionForExistingFiles()
            ClearError()
        End Sub

        Private Sub ShowErrorProvider(ByVal targetControl As Control, ByVal message As String)
            ShowMessage(targetControl, message)
        End Sub
    End Class

    Friend Module Constants
        Friend ReadOnly Property SHAREPOINT As String
            Get
                Return NameOf(SHAREPOINT)
            End Get
        End Property
    End Module

End Namespace

Namespace ImportModel

    Public NotInheritable Class FileSettingsEnums
        Private Sub New()
        End Sub

        Public Enum ExistingFileSettingsOptions
            IncrementVersion = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion
            CreateNewVersion = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion
            DoNotOverwrite = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.DontOverwrite
            OverwriteFile = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.Overwrite
            CreateFileWithDiffName = Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions.CreateNewFile
        End Enum

        Public Enum CheckedOutUserOptions
            LeaveAsIs = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.LeaveAsIs
            Overwrite = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Overwrite
            CheckIn = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.CheckIn
            OverwriteSameFile = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.Overwrite
            CheckInTheSame = Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions.CheckIn
        End Enum
    End Class

    Partial Public Class ContentSource

        Public ReadOnly Property ImportConfiguration As ImportConfigurationView
            Get
                Return New ImportConfigurationView(FileOptions)
            End Get
        End Property

        ''' <summary>The same file options under App/Filters FileOptionsPage's names.</summary>
        Public ReadOnly Property ImportSettings As ImportConfigurationView
            Get
                Return New ImportConfigurationView(FileOptions)
            End Get
        End Property

        ''' <summary>FileOptionsPage locks its options under it where its twins lock them on re-import.</summary>
        Public ReadOnly Property IsDocumentMigration As Boolean
            Get
                Return IsTaskReimport
            End Get
        End Property

        Public Function TemplateExistsInDatabase() As Boolean
            Return IsTaskReimport
        End Function

    End Class

    Public Class ImportConfigurationView
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FileOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FileOptions)
            _options = options
        End Sub

        Public Property ExistingFileSettings As Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions
            Get
                Return _options.Option
            End Get
            Set(value As Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions)
                _options.Option = value
            End Set
        End Property

        Public Property UpdateWithoutVersion As Boolean
            Get
                Return _options.VersionSuppressRequired
            End Get
            Set(value As Boolean)
                _options.VersionSuppressRequired = value
            End Set
        End Property

        Public Property CULeaveAsIs As Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions
            Get
                Return _options.UserCheckedOutAction
            End Get
            Set(value As Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions)
                _options.UserCheckedOutAction = value
            End Set
        End Property

        Public Sub SetExistingFileSettings(ByVal value As Pelvera.Dockit.Importing.Model.FileOptions.ExistingFileSettingsOptions)
            _options.Option = value
        End Sub

        Public Property ExistingFilePrefix As String
            Get
                Return _options.PrependText
            End Get
            Set(value As String)
                _options.PrependText = value
            End Set
        End Property

        Public Property ExistingFileSuffix As String
            Get
                Return _options.AppendText
            End Get
            Set(value As String)
                _options.AppendText = value
            End Set
        End Property

        Public Property SameFileSettings As Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions
            Get
                Return _options.UserCheckedOutAction
            End Get
            Set(value As Pelvera.Dockit.Importing.Model.FileOptions.CheckedOutUserOptions)
                _options.UserCheckedOutAction = value
            End Set
        End Property

        Public Property SupressVersioning As Boolean
            Get
                Return _options.VersionSuppressRequired
            End Get
            Set(value As Boolean)
                _options.VersionSuppressRequired = value
            End Set
        End Property

        Public Property MigrateWithErrorsOrWarnings As Boolean
            Get
                Return _options.DoNotImportWithErrors
            End Get
            Set(value As Boolean)
                _options.DoNotImportWithErrors = value
            End Set
        End Property

        Public Property MigrateWithErrorsOrWarningsWithLogging As Boolean
            Get
                Return _options.DoNotImportWithErrors
            End Get
            Set(value As Boolean)
                _options.DoNotImportWithErrors = value
            End Set
        End Property
    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public Class ConfigurationSource
        Public ReadOnly Property LocationType As String
            Get
                Return TaskType
            End Get
        End Property

        ''' <summary>The task's type (FileOptionsPage compares it with its version-page title).</summary>
        Public ReadOnly Property WizardType As String
            Get
                Return TaskType
            End Get
        End Property

        Public ReadOnly Property TemplateName As String
            Get
                Return MappingMetadata.TemplateName
            End Get
        End Property
    End Class

End Namespace
