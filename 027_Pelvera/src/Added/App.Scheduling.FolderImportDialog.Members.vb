' What the other version's folder-import options view (App/Scheduling/FolderImportDialog) calls and no file holds, each
' joined as its built twin FolderOptionsPage reads the same options of 010's model:
' - TaskSettings2.GetCurrentSettings(): the task's folder options (010's FolderOptions) under the view's names
'   (CreateTopLevelFolder = CreateRootFolder, ImportOnlyTopLevelFolder = DoNotImportAnyContent, ImportOnlySubFolders =
'   ImportFolderStructureOnly, ImportTopOnly = ImportTopLevelOnly, ImportAll = ImportWithFolderStructure,
'   BreakRoleInheritance = CreateUnavailableFolders);
' - ITaskSettings.SelectedContentImportOption = the task type, ConstantFilePath.ImportDocumentAndFolder/ImportFolderOnly =
'   the file export task types (where the view shows the create-folders box, the twin does so for those types);
' - TaskSettings2.IsSearchDialog = IsTaskReimport (where the view locks its options, the twin does so on re-import).
Namespace App.Scheduling

    Public Class FolderImportSettings
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FolderOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FolderOptions)
            _options = options
        End Sub

        Public Property CreateTopLevelFolder As Boolean
            Get
                Return _options.CreateRootFolder
            End Get
            Set(value As Boolean)
                _options.CreateRootFolder = value
            End Set
        End Property

        Public Property ImportOnlyTopLevelFolder As Boolean
            Get
                Return _options.DoNotImportAnyContent
            End Get
            Set(value As Boolean)
                _options.DoNotImportAnyContent = value
            End Set
        End Property

        Public Property ImportOnlySubFolders As Boolean
            Get
                Return _options.ImportFolderStructureOnly
            End Get
            Set(value As Boolean)
                _options.ImportFolderStructureOnly = value
            End Set
        End Property

        Public Property ImportTopOnly As Boolean
            Get
                Return _options.ImportTopLevelOnly
            End Get
            Set(value As Boolean)
                _options.ImportTopLevelOnly = value
            End Set
        End Property

        Public Property ImportAll As Boolean
            Get
                Return _options.ImportWithFolderStructure
            End Get
            Set(value As Boolean)
                _options.ImportWithFolderStructure = value
            End Set
        End Property

        Public Property BreakRoleInheritance As Boolean
            Get
                Return _options.CreateUnavailableFolders
            End Get
            Set(value As Boolean)
                _options.CreateUnavailableFolders = value
            End Set
        End Property
    End Class

    Public NotInheritable Class ConstantFilePath
        Private Sub New()
        End Sub

        Public Const ImportDocumentAndFolder As String = Pelvera.Dockit.Importing.Model.TaskTypes.FileLinkExport
        Public Const ImportFolderOnly As String = Pelvera.Dockit.Importing.Model.TaskTypes.FileMultipleExport
    End Class

End Namespace

Namespace Contracts

    Partial Public Interface ITaskSettings
        ReadOnly Property SelectedContentImportOption As String
    End Interface

End Namespace

Namespace App2

    Partial Public Class TaskSettings2

        Public Function GetCurrentSettings() As App.Scheduling.FolderImportSettings
            Return New App.Scheduling.FolderImportSettings(FolderOptions)
        End Function

        Public ReadOnly Property SelectedContentImportOption As String Implements Contracts.ITaskSettings.SelectedContentImportOption
            Get
                Return TaskType
            End Get
        End Property

        Public ReadOnly Property IsSearchDialog As Boolean
            Get
                Return IsTaskReimport
            End Get
        End Property

    End Class

End Namespace

Namespace Controls2

    Partial Public Class WizardPageBase
        ''' <summary>Marks the page changed or unchanged (IsDirty), as ReportData's page base does.</summary>
        Protected Sub SetModified(ByVal value As Boolean)
            IsDirty = value
        End Sub
    End Class

End Namespace
