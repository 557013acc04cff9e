' What the other version's metadata-file page (App/Filters/ExcelMetadataPage: the metadata file and sheet of a
' metadata-file task, and what becomes of the file after the run) calls and no file holds, joined to what holds it:
' - IPagewiseReader: the task as the page reads it, 010's TaskSettings as a page reader (ImportModel.ContentPageReader,
'   what MetadataBrowserForm, which the page opens, takes): ContentSource/ContentSettings = the task's metadata file
'   (ContentPath = MetadataFileName, ContentSheetName = MetadataSheetName), SharepointLocationDefinition = the task's
'   site, InitializeForImport = IsValidContentTable (the content file and sheet the page set: a text file through the
'   program's delimited reader, a workbook through OLE DB);
' - IImportTaskSource (project alias) = ITaskSettingsOwner, the navigator holding the task; the page's TaskItem = the
'   navigator that added it (IWizardPageNavigator.AddPage hands itself to an INavigatorPage);
' - FileMoveConstants.MoveOptions and MoveOption: the metadata file's move after the run. 010's model has no column for
'   it (its SourceMoveItem moves the source files), so the task keeps it while it is open, not in its file;
' - CredentialLookup.GetInstallationPath/GetCurrentDirectory = the program's folder, GetDefaultMoveLocation = 010's
'   default move target; the page's SetDirty/SetIcon/ResetIcon (= IsDirty and the page's error icon, FormView's error provider).
Namespace ImportModel

    Public Interface IPagewiseReader
        Inherits ContentPageReader
        ReadOnly Property ContentSource As MetadataFileLocation
        ReadOnly Property ContentSettings As MetadataFileLocation
        ReadOnly Property SharepointLocationDefinition As Pelvera.Dockit.Importing.Model.SiteDetails
        ReadOnly Property MoveOption As MetadataFileMove
        Function InitializeForImport() As Boolean
    End Interface

    ''' <summary>The task's metadata file and sheet under the page's names.</summary>
    Public Class MetadataFileLocation
        Private ReadOnly _task As Pelvera.Dockit.Importing.Model.TaskSettings

        Public Sub New(ByVal task As Pelvera.Dockit.Importing.Model.TaskSettings)
            _task = task
        End Sub

        Public Property ContentPath As String
            Get
                Return _task.MetadataFileName
            End Get
            Set(ByVal value As String)
                _task.MetadataFileName = value
            End Set
        End Property

        Public Property ContentSheetName As String
            Get
                Return If(_task.MetadataSheetName, "")
            End Get
            Set(ByVal value As String)
                _task.MetadataSheetName = value
            End Set
        End Property
    End Class

    ''' <summary>What becomes of the metadata file after the run.</summary>
    Public Class MetadataFileMove
        Public Property MoveFilePost As FileMoveConstants.MoveOptions
        Public Property TargetLocation As String = ""
        ' The page keeps it in its MoveFilename and writes it back unchanged.
        Public Property TargetFileName As String = ""
        Public Property DeleteIfExists As Boolean = True
    End Class

    Public NotInheritable Class FileMoveConstants
        Private Sub New()
        End Sub

        ''' <summary>None, or the pages' move choices in the order of their combos (option = index + 1).</summary>
        Public Enum MoveOptions
            None = 0
            MetadataFile = 1
            MetadataAndSourceFile = 2
            MetadataAndSourceFileRootFolder = 3
            ' The items page's (App/Filters/MoveFilesPage) name of the first move option, its default.
            FilesShortcutsCurrentFolder = MetadataFile
        End Enum
    End Class

    Partial Public Class ContentSource
        Implements IPagewiseReader

        Private ReadOnly _metadataFileMove As New MetadataFileMove()

        Private ReadOnly Property MetadataFileLocation As MetadataFileLocation Implements IPagewiseReader.ContentSource, IPagewiseReader.ContentSettings
            Get
                Return New MetadataFileLocation(Me)
            End Get
        End Property

        Private ReadOnly Property SharepointLocationDefinition As Pelvera.Dockit.Importing.Model.SiteDetails Implements IPagewiseReader.SharepointLocationDefinition
            Get
                Return Site
            End Get
        End Property

        Private ReadOnly Property MoveOption As MetadataFileMove Implements IPagewiseReader.MoveOption
            Get
                Return _metadataFileMove
            End Get
        End Property

        ''' <summary>Checks the content file and sheet the page set, as a run reads them (010's IsValidContentTable).</summary>
        Private Function InitializeForImport() As Boolean Implements IPagewiseReader.InitializeForImport
            Return IsValidContentTable()
        End Function
    End Class

End Namespace

Namespace AppEnvironmentHost

    ''' <summary>A page that knows the navigator that added it.</summary>
    Public Interface INavigatorPage
        Property TaskItem As IWizardPageNavigator
    End Interface

    Partial Public NotInheritable Class CredentialLookup
        Public Shared Function GetInstallationPath() As String
            Return GetApplicationPath()
        End Function

        Public Shared Function GetCurrentDirectory() As String
            Return GetApplicationPath()
        End Function

        Public Shared Function GetDefaultMoveLocation() As String
            Return Global.Contracts.AppPaths.DefaultTargetLocation()
        End Function
    End Class

End Namespace

Namespace App.Filters

    Partial Class ExcelMetadataPage
        Implements AppEnvironmentHost.INavigatorPage

        Public Property TaskItem As AppEnvironmentHost.IWizardPageNavigator Implements AppEnvironmentHost.INavigatorPage.TaskItem

        Private Delegate Sub SetTooltip(ByVal target As Control, ByVal message As String)

        Private Sub SetDirty(ByVal changed As Boolean)
            IsDirty = changed
        End Sub

        ''' <summary>Marks the control with the page's error icon, the message as its tip (no message box).</summary>
        Private Sub SetIcon(ByVal target As Control, ByVal message As String)
            FormViewError.SetIconAlignment(target, ErrorIconAlignment.MiddleRight)
            FormViewError.SetError(target, message)
        End Sub

        Private Sub ResetIcon(ByVal target As Control)
            FormViewError.SetError(target, "")
        End Sub
    End Class

End Namespace
