' What the other-version metadata file page (App/Scheduling/MetadataFilePage: the metadata file and sheet of the task,
' its date and time formats, the columns to import) calls and no file holds, joined to 010's task model as its built twin
' (Wizard/Pages/MappingLoadPage) reads it:
' - TaskSettings2.GetMetadataSettings = the metadata file (MetadataFileName/MetadataSheetName, and MappingMetadata's
'   MetadataFile/MetadataSheet, DateFormat, TimeFormat, the selected Columns as its column
'   filter), ExtractMetadata = IsValidMetadataTable (an OLE DB read: see README), GetRecordCount = TotalMeatadataCount,
'   IsMetadataExtracted = an extracted table is held; GetBatchSettings/GetBatchFilePath = the batch file (BatchFile),
'   IsBatchMode = the task's batch-file flag (_isBatchFile), ITaskSettings.GetTaskType = TaskType;
' - its record viewer ActivityDialogs.ComputationDialog = the twin's ShowMetadataForm (same constructor and members), its
'   details dialog MetadataDetailsDialog (in no file; opened by a handler nothing joins) = the same viewer on the task's
'   metadata file; GridHelper.ReleaseMemory = the painting lock (LockWindowPainting); ConnectionStringBuilder.GetSheetNames = 020's
'   FileInfoFetcher.GetSheetNames; AppPaths.TemporaryFolderPath / ApplicationPath;
' - the page's constants module (the other product's task types DBA/Category/Forms and names: placeholders; ext/ext0 the
'   Excel extensions, as its comment says: sheet lookup only for them), its string table Literals (placeholders).
Namespace App.Scheduling

    Friend Module MetadataFilePageConstants
        Public ReadOnly DBA As String = NameOf(DBA)
        Public ReadOnly Category As String = NameOf(Category)
        Public ReadOnly Forms As String = NameOf(Forms)
        Public ReadOnly MetadataCopy As String = NameOf(MetadataCopy)
        Public ReadOnly RFID As String = "rfid"
        Public ReadOnly ext As String = ".xlsx"
        Public ReadOnly ext0 As String = ".xls"
    End Module

    Friend NotInheritable Class Literals
        Private Sub New()
        End Sub

        Public Shared ReadOnly ChangeFileMessage As String = NameOf(ChangeFileMessage)
        Public Shared ReadOnly ChangeSheetMessage As String = NameOf(ChangeSheetMessage)
        Public Shared ReadOnly FetchingSchema As String = NameOf(FetchingSchema)
        Public Shared ReadOnly FetchingWorksheets As String = NameOf(FetchingWorksheets)
        Public Shared ReadOnly HiddenSheetAction As String = NameOf(HiddenSheetAction)
        Public Shared ReadOnly HiddenSheetMessage As String = NameOf(HiddenSheetMessage)
        Public Shared ReadOnly InvalidFile As String = NameOf(InvalidFile)
        Public Shared ReadOnly RecordsLoaded As String = NameOf(RecordsLoaded)
        Public Shared ReadOnly SelectFileMessage As String = NameOf(SelectFileMessage)
        Public Shared ReadOnly SelectSheetMessage As String = NameOf(SelectSheetMessage)

        Friend NotInheritable Class ProcessName
            Private Sub New()
            End Sub

            Public Shared ReadOnly ExtractMetadataProcess As String = NameOf(ExtractMetadataProcess)
            Public Shared ReadOnly GetSheetNamesProcess As String = NameOf(GetSheetNamesProcess)
        End Class
    End Class

End Namespace

Namespace ActivityDialogs

    Friend Class ComputationDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.ShowMetadataForm

        Public Sub New(ByVal isMetadataFile As Boolean)
            MyBase.New(isMetadataFile)
        End Sub
    End Class

    Friend Class MetadataDetailsDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.ShowMetadataForm

        Public Sub New(ByVal settings As Pelvera.Dockit.Importing.Model.TaskSettings)
            MyBase.New(True)
            PagewiseReader = settings
            m_tasksettings = settings
            PrepareRecordCountByItself = True
        End Sub
    End Class

End Namespace

Namespace App2

    Partial Public Class TaskSettings2
        Implements Contracts.IMetadataTaskSettings

        ''' <summary>Whether the page chose the batch file as the metadata file.</summary>
        Public Property UseBatchFileAsMetadata As Boolean

        ''' <summary>Whether the metadata file was changed since the task was opened.</summary>
        Public Property MetadataFileModified As Boolean

        Public Function GetMetadataSettings() As MetadataFileSettings
            Return New MetadataFileSettings(Me)
        End Function

        Public Function GetBatchSettings() As BatchFileSettings
            Return New BatchFileSettings(BatchFile)
        End Function

        Public Function GetTaskType() As String Implements Contracts.IMetadataTaskSettings.GetTaskType
            Return TaskType
        End Function

        Public Function GetBatchFilePath() As String Implements Contracts.IMetadataTaskSettings.GetBatchFilePath
            Return BatchFile.BatchFileName
        End Function

        Public Function IsBatchMode() As Boolean
            Return _isBatchFile
        End Function

        Public Function IsMetadataFileModified() As Boolean
            Return MetadataFileModified
        End Function

        Public Function ExtractMetadata() As Boolean
            Return IsValidMetadataTable()
        End Function

        Public Function GetRecordCount() As Long
            Return TotalMeatadataCount
        End Function
    End Class

    ''' <summary>The task's metadata file as the page reads and sets it.</summary>
    Public Class MetadataFileSettings
        Private ReadOnly _task As TaskSettings2

        Public Sub New(ByVal task As TaskSettings2)
            _task = task
        End Sub

        Public Function GetMetadataFilePath() As String
            Return _task.MetadataFileName
        End Function

        Public Sub SetMetadataFilePath(ByVal value As String)
            If Not String.Equals(_task.MetadataFileName, value) Then _task.MetadataFileModified = True
            _task.MetadataFileName = value
            _task.MappingMetadata.MetadataFile = value
        End Sub

        Public Function GetSheetName() As String
            Return _task.MetadataSheetName
        End Function

        Public Sub SetSheetName(ByVal value As String)
            _task.MetadataSheetName = value
            _task.MappingMetadata.MetadataSheet = value
        End Sub

        Public Function GetDateFormat() As String
            Return _task.MappingMetadata.DateFormat
        End Function

        Public Sub SetDateFormat(ByVal value As String)
            _task.MappingMetadata.DateFormat = value
        End Sub

        Public Function GetTimeFormat() As String
            Return _task.MappingMetadata.TimeFormat
        End Function

        Public Sub SetTimeFormat(ByVal value As String)
            _task.MappingMetadata.TimeFormat = value
        End Sub

        Public Function IsMetadataExtracted() As Boolean
            Return _task.ExtractedMetadataTable() IsNot Nothing
        End Function

        Public Sub SetUseBatchFileAsMetadata(ByVal value As Boolean)
            _task.UseBatchFileAsMetadata = value
        End Sub

        Public Function GetColumnFilter() As MetadataColumnFilter
            Return New MetadataColumnFilter(_task.MappingMetadata.Columns)
        End Function
    End Class

    ''' <summary>The metadata columns chosen for the import (010's MetadataColumns).</summary>
    Public Class MetadataColumnFilter
        Private ReadOnly _columns As Pelvera.Dockit.Importing.Model.MetadataColumns

        Public Sub New(ByVal columns As Pelvera.Dockit.Importing.Model.MetadataColumns)
            _columns = columns
        End Sub

        Public Sub Clear()
            _columns.Clear()
        End Sub

        Public Sub AddColumn(ByVal columnName As String)
            _columns.Add(columnName)
        End Sub

        Public Sub Commit()
            _columns.Save()
        End Sub

        Public Function GetColumns() As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            Return _columns.SelectedColumns()
        End Function
    End Class

    ''' <summary>The task's batch file as the page reads it.</summary>
    Public Class BatchFileSettings
        Private ReadOnly _batchFile As Pelvera.Dockit.Importing.Model.BatchFile

        Public Sub New(ByVal batchFile As Pelvera.Dockit.Importing.Model.BatchFile)
            _batchFile = batchFile
        End Sub

        Public Function GetMetadataFilePath() As String
            Return _batchFile.BatchFileName
        End Function

        Public Function GetSheetName() As String
            Return _batchFile.BatchSheetName
        End Function
    End Class

End Namespace

Namespace Contracts

    Public Interface IMetadataTaskSettings
        Function GetTaskType() As String
        Function GetBatchFilePath() As String
    End Interface

    Partial Public Interface ITaskSettings
        Inherits IMetadataTaskSettings
    End Interface

    Partial Public NotInheritable Class GridHelper
        Public Shared Sub ReleaseMemory(ByVal handle As IntPtr)
            LockWindowPainting(handle)
        End Sub
    End Class

    Partial Public NotInheritable Class ConnectionStringBuilder
        Public Shared Function GetSheetNames(ByVal filePath As String) As List(Of String)
            Return Pelvera.DocKIT.FileInfoFetcher.GetSheetNames(filePath)
        End Function
    End Class

End Namespace
