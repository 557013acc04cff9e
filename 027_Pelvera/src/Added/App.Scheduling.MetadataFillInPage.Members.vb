' What the other-version fill-in choice page (App/Scheduling/MetadataFillInPage: the metadata file whose values fill the
' library's choice fields, whether new values are added, and whether items with errors are imported) calls and no file
' holds, joined to 010's task model as its sibling MetadataFilePage (App.Scheduling.MetadataFilePage.Members) is:
' - its task (declared Pelvera.DocKIT.Importing.TaskSettings, a type in no file: the other version's task model,
'   App2.TaskSettings2 – one line) from its wizard (Wizard = the page's navigator as the wizard host, App2.TaskWizardForm:
'   the holder of the task's settings);
' - TaskSettings2.MetadataSource = the metadata file (MetadataFileName/MetadataSheetName, MappingMetadata's DateFormat,
'   TimeFormat and FillInFieldAppendType as AllowNewValueForChoice; HasColumn = the extracted table has columns),
'   SourceBrowseDataSource.SourcePath = the batch file, HasMultipleMappings / IsSingleMapping = the batch-file flag /
'   the changed metadata file (the places MetadataFilePage reads IsBatchMode / IsMetadataFileModified),
'   DoesMetadataFileExists = IsValidMetadataTable, GetMetaDataCount = TotalMeatadataCount, CredentialSupport.
'   HasNoAuthentication = FileOptions.DoNotImportWithErrors (its checkbox "import with errors" shows the inverse),
'   ITaskSettings.ImportFileType = the metadata file's kind (Excel for .xls/.xlsx);
' - Pelvera.Dockit.Importing.ImportFileType, the page's Constants (file-name format, Excel extensions; log names:
'   placeholders), ConfigurationChanged = IsDirty, the designer's VersionCompatibility (VersionFeature.AsOf85);
'   IO.* inside namespace App binds to 014's App.IO: the page's 26 IO.* names are System.IO.* (mend).
Namespace App.Scheduling

    Partial Friend Class MetadataFillInPage
        Private Property VersionCompatibility As VersionFeature

        Private ReadOnly Property Wizard As SourceModels.WizardHost
            Get
                Return CType(Navigator, SourceModels.WizardHost)
            End Get
        End Property

        Private Sub ConfigurationChanged(ByVal changed As Boolean)
            IsDirty = changed
        End Sub
    End Class

    Friend Enum VersionFeature
        AsOf85
    End Enum

    Friend NotInheritable Class Constants
        Private Sub New()
        End Sub

        Public Const FolderNameFormat As String = "yyyyMMddHHmmss"
        Public Const ExcelExtension As String = ".xlsx"
        Public Const ExcelExtension97 As String = ".xls"
        Public Const SaveIDXFileError As String = NameOf(SaveIDXFileError)
        Public Const SaveIDXFileException As String = NameOf(SaveIDXFileException)
    End Class

End Namespace

Namespace Pelvera.Dockit.Importing

    ''' <summary>The kind of a task's metadata file.</summary>
    Public Enum ImportFileType
        Csv
        Excel
    End Enum

End Namespace

Namespace App2

    Public Interface TaskWizardForm
        Inherits ITaskSettingsHost
    End Interface

    Partial Public Class TaskSettings2
        Implements Contracts.IFillInTaskSettings

        Public ReadOnly Property MetadataSource As FillInMetadataSource
            Get
                Return New FillInMetadataSource(Me)
            End Get
        End Property

        Public ReadOnly Property SourceBrowseDataSource As BatchDataSource
            Get
                Return New BatchDataSource(BatchFile)
            End Get
        End Property

        Public ReadOnly Property CredentialSupport As ImportErrorSupport
            Get
                Return New ImportErrorSupport(FileOptions)
            End Get
        End Property

        Public ReadOnly Property HasMultipleMappings As Boolean
            Get
                Return _isBatchFile
            End Get
        End Property

        Public ReadOnly Property IsSingleMapping As Boolean
            Get
                Return MetadataFileModified
            End Get
        End Property

        Public ReadOnly Property DoesMetadataFileExists As Boolean
            Get
                Return IsValidMetadataTable()
            End Get
        End Property

        Public ReadOnly Property GetMetaDataCount As Long
            Get
                Return TotalMeatadataCount
            End Get
        End Property

        Public ReadOnly Property MetadataFilePathName As String Implements Contracts.IFillInTaskSettings.MetadataFileName
            Get
                Return MetadataFileName
            End Get
        End Property

        Public ReadOnly Property MetadataFileType As Pelvera.Dockit.Importing.ImportFileType Implements Contracts.IFillInTaskSettings.ImportFileType
            Get
                Dim name As String = If(MetadataFileName, String.Empty).ToLowerInvariant()
                Return If(name.EndsWith(".xls") OrElse name.EndsWith(".xlsx"), Pelvera.Dockit.Importing.ImportFileType.Excel, Pelvera.Dockit.Importing.ImportFileType.Csv)
            End Get
        End Property
    End Class

    ''' <summary>The task's metadata file as the fill-in choice page reads and sets it.</summary>
    Public Class FillInMetadataSource
        Private ReadOnly _task As TaskSettings2

        Public Sub New(ByVal task As TaskSettings2)
            _task = task
        End Sub

        Public Property DataSourcePath As String
            Get
                Return _task.MetadataFileName
            End Get
            Set(ByVal value As String)
                _task.MetadataFileName = value
                _task.MappingMetadata.MetadataFile = value
            End Set
        End Property

        Public Property SheetOrTableName As String
            Get
                Return _task.MetadataSheetName
            End Get
            Set(ByVal value As String)
                _task.MetadataSheetName = value
                _task.MappingMetadata.MetadataSheet = value
            End Set
        End Property

        Public Property DateFormat As String
            Get
                Return _task.MappingMetadata.DateFormat
            End Get
            Set(ByVal value As String)
                _task.MappingMetadata.DateFormat = value
            End Set
        End Property

        Public Property TimeFormat As String
            Get
                Return _task.MappingMetadata.TimeFormat
            End Get
            Set(ByVal value As String)
                _task.MappingMetadata.TimeFormat = value
            End Set
        End Property

        Public Property AllowNewValueForChoice As Pelvera.Dockit.Importing.Model.FillInFieldAppendType
            Get
                Return _task.MappingMetadata.FillInFieldAppendType
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.FillInFieldAppendType)
                _task.MappingMetadata.FillInFieldAppendType = value
            End Set
        End Property

        Public Property UseBatchFileAsMetadata As Boolean
            Get
                Return _task.UseBatchFileAsMetadata
            End Get
            Set(ByVal value As Boolean)
                _task.UseBatchFileAsMetadata = value
            End Set
        End Property

        ''' <summary>Whether the metadata is extracted already (the extracted table has columns).</summary>
        Public ReadOnly Property HasColumn As Boolean
            Get
                Dim table As System.Data.DataTable = _task.ExtractedMetadataTable()
                Return table IsNot Nothing AndAlso table.Columns.Count > 0
            End Get
        End Property
    End Class

    ''' <summary>The task's batch file as the page's source.</summary>
    Public Class BatchDataSource
        Private ReadOnly _batchFile As Pelvera.Dockit.Importing.Model.BatchFile

        Public Sub New(ByVal batchFile As Pelvera.Dockit.Importing.Model.BatchFile)
            _batchFile = batchFile
        End Sub

        Public ReadOnly Property SourcePath As String
            Get
                Return _batchFile.BatchFileName
            End Get
        End Property
    End Class

    ''' <summary>Whether items with errors are left out of the import (010's FileOptions.DoNotImportWithErrors).</summary>
    Public Class ImportErrorSupport
        Private ReadOnly _options As Pelvera.Dockit.Importing.Model.FileOptions

        Public Sub New(ByVal options As Pelvera.Dockit.Importing.Model.FileOptions)
            _options = options
        End Sub

        Public Property HasNoAuthentication As Boolean
            Get
                Return _options.DoNotImportWithErrors
            End Get
            Set(ByVal value As Boolean)
                _options.DoNotImportWithErrors = value
            End Set
        End Property
    End Class

End Namespace

Namespace Contracts

    Public Interface IFillInTaskSettings
        ReadOnly Property MetadataFileName As String
        ReadOnly Property ImportFileType As Pelvera.Dockit.Importing.ImportFileType
    End Interface

    Partial Public Interface ITaskSettings
        Inherits IFillInTaskSettings
    End Interface

    Partial Public NotInheritable Class ConnectionStringBuilder
        Public Shared Function GetWorksheetNameList(ByVal filePath As String) As List(Of String)
            Return GetSheetNames(filePath)
        End Function
    End Class

End Namespace
