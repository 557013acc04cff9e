' What the other version's mapping page (App/Filters/ColumnMappingPage: the task's column mapping template, whether
' metadata is imported, the domain/user/permission mapping templates, the file and folder name character mappings and
' maximum name lengths; all four TaskWizard2 navigators add it) calls and no file holds, joined to 010's task model, as
' the built twins MappingPage (templates) and CharacterMappingPage (names and lengths) read it:
' - ContentSource.ColumnMappingSettings = the task's MappingMetadata (MetadataOption, ColumnMappingOptions,
'   TemplateName); SecuritySettings = PermissionsMappingOptions (Domain/User/PermissionsTemplateName); FileSettings,
'   FolderSettings = FileOptions/FolderOptions (CharacterMapping, MaxAllowedFile/FolderNameLength);
' - the page's PageHost = the navigator that added it (INavigatorPage), MigrationTaskSettings (project alias) =
'   ITaskSettingsOwner; MappingGeneralSettingsPage_Changed = the page's IsDirty;
' - CredentialLookup.TemplatesFolder = the settings folder where MappingPage reads the mapping templates (the page
'   appends the folder names of its string table); CharacterConverter.GetNameOptions = the naming-rules profiles;
'   GridNativeHelper.HourGlass = the wait cursor while the page loads (IntPtr.Zero: the default cursor).
Namespace ImportModel

    ''' <summary>The task's column mapping choice under the page's names.</summary>
    Public Class ColumnMappingChoice
        Private ReadOnly _metadata As Pelvera.Dockit.Importing.Model.Metadata

        Public Sub New(ByVal metadata As Pelvera.Dockit.Importing.Model.Metadata)
            _metadata = metadata
        End Sub

        Public Property MetadataOption As Pelvera.Dockit.Importing.Model.MetadataOptions
            Get
                Return _metadata.MetadataOption
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.MetadataOptions)
                _metadata.MetadataOption = value
            End Set
        End Property

        Public Property ColumnMappingOption As Pelvera.Dockit.Importing.Model.ColumnMappingOptions
            Get
                Return _metadata.ColumnMappingOptions
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.ColumnMappingOptions)
                _metadata.ColumnMappingOptions = value
            End Set
        End Property

        Public Property ColumnMappingValue As String
            Get
                Return _metadata.TemplateName
            End Get
            Set(ByVal value As String)
                _metadata.TemplateName = value
            End Set
        End Property
    End Class

    ''' <summary>The task's domain, user and permission mapping templates under the page's names.</summary>
    Public Class SecurityMappingChoice
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.PermissionsMappingOptions)
            _options = options
        End Sub

        Public Property DomainValue As String
            Get
                Return _options.DomainTemplateName
            End Get
            Set(ByVal value As String)
                _options.DomainTemplateName = value
            End Set
        End Property

        Public Property UserValue As String
            Get
                Return _options.UserTemplateName
            End Get
            Set(ByVal value As String)
                _options.UserTemplateName = value
            End Set
        End Property

        Public Property PermissionValue As String
            Get
                Return _options.PermissionsTemplateName
            End Get
            Set(ByVal value As String)
                _options.PermissionsTemplateName = value
            End Set
        End Property
    End Class

    ''' <summary>The file names' character mapping and maximum length under the page's names.</summary>
    Public Class FileNameChoice
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FileOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FileOptions)
            _options = options
        End Sub

        Public Property FileNameValue As String
            Get
                Return _options.CharacterMapping
            End Get
            Set(ByVal value As String)
                _options.CharacterMapping = value
            End Set
        End Property

        Public Property MaxFileNameLength As Integer
            Get
                Return _options.MaxAllowedFileNameLength
            End Get
            Set(ByVal value As Integer)
                _options.MaxAllowedFileNameLength = value
            End Set
        End Property
    End Class

    ''' <summary>The folder names' character mapping and maximum length under the page's names.</summary>
    Public Class FolderNameChoice
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FolderOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FolderOptions)
            _options = options
        End Sub

        Public Property FolderNameValue As String
            Get
                Return _options.CharacterMapping
            End Get
            Set(ByVal value As String)
                _options.CharacterMapping = value
            End Set
        End Property

        Public Property MaximumFolderNameLength As Integer
            Get
                Return _options.MaxAllowedFolderNameLength
            End Get
            Set(ByVal value As Integer)
                _options.MaxAllowedFolderNameLength = value
            End Set
        End Property
    End Class

    Partial Public Class ContentSource

        Public ReadOnly Property ColumnMappingSettings As ColumnMappingChoice
            Get
                Return New ColumnMappingChoice(MappingMetadata)
            End Get
        End Property

        Public ReadOnly Property SecuritySettings As SecurityMappingChoice
            Get
                Return New SecurityMappingChoice(PermissionsMappingOptions)
            End Get
        End Property

        Public ReadOnly Property FileSettings As FileNameChoice
            Get
                Return New FileNameChoice(FileOptions)
            End Get
        End Property

        Public ReadOnly Property FolderSettings As FolderNameChoice
            Get
                Return New FolderNameChoice(FolderOptions)
            End Get
        End Property

    End Class

End Namespace

Namespace AppEnvironmentHost

    Partial Public NotInheritable Class CredentialLookup
        ''' <summary>The folder of the mapping templates (MappingPage's Domain, User, Permission folders), with its separator.</summary>
        Public Shared ReadOnly Property TemplatesFolder As String
            Get
                Return Global.DocumentTools.AppStorage.SettingsFolder & "\"
            End Get
        End Property
    End Class

    Partial Public Class CharacterConverter
        ''' <summary>The naming-rules profiles a file or folder name can be mapped with.</summary>
        Public Function GetNameOptions() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return Profiles()
        End Function
    End Class

    Partial Public NotInheritable Class GridNativeHelper
        ''' <summary>The wait cursor while a page loads; IntPtr.Zero restores the default cursor.</summary>
        Public Shared Sub HourGlass(ByVal handle As IntPtr)
            System.Windows.Forms.Cursor.Current = If(handle = IntPtr.Zero, System.Windows.Forms.Cursors.Default, System.Windows.Forms.Cursors.WaitCursor)
        End Sub
    End Class

End Namespace

Namespace App.Filters

    Partial Class ColumnMappingPage
        Implements AppEnvironmentHost.INavigatorPage

        Public Property PageHost As AppEnvironmentHost.IWizardPageNavigator Implements AppEnvironmentHost.INavigatorPage.TaskItem

        Private Sub MappingGeneralSettingsPage_Changed(ByVal changed As Boolean)
            IsDirty = changed
        End Sub
    End Class

End Namespace
