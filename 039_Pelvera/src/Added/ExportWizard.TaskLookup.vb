' The task's date settings as the publish wizard's date page (ExportWizard.DateImportPage) reads them: another version
' kept them on the task's lookup (Pelvera.XPlica.Model.TaskLookup; declared here in the page's namespace, since a
' namespace Pelvera.XPlica.Model would hide the Model namespace that Pelvera.XPlica.UIManagement's files name), this
' one keeps them in the task's column mapping
' template (the engine reads MappingSettings.CreateInstance(Lookup.ColumnMappingTemplate).MetadataSettings, 018
' ListDetailsCache/TaskRunnerCore.BeginExportProcess). A TaskLookup is the task's lookup (LookupDataFile) with its template: each date
' member hands on to the template's MetadataSettings, and a change is saved into the template at once.
Namespace ExportWizard

    Public Class TaskLookup

        Private ReadOnly lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile
        Private ReadOnly template As Pelvera.XPlica.MappingSettings

        Public Sub New(ByVal lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile)
            Me.lookup = lookup
            Me.template = Pelvera.XPlica.MappingSettings.CreateInstance(lookup.ColumnMappingTemplate, False)
        End Sub

        Public Shared Widening Operator CType(ByVal lookup As Pelvera.XPlica.Exporting.Model.LookupDataFile) As TaskLookup
            Return New TaskLookup(lookup)
        End Operator

        Private ReadOnly Property Dates() As Pelvera.XPlica.MetadataSettings
            Get
                Return template.MetadataSettings
            End Get
        End Property

        ''' <summary>A task without a template has nowhere the engine reads the dates from: nothing is written.</summary>
        Private Sub SaveTemplate()
            If lookup.ColumnMappingTemplate <> "" Then
                template.Save()
            End If
        End Sub

        Public ReadOnly Property MetadataFile() As String
            Get
                Return lookup.MetadataFile
            End Get
        End Property

        Public Property ImportFolderCreatedDate() As Boolean
            Get
                Return Dates.ImportFolderCreatedDate
            End Get
            Set(ByVal value As Boolean)
                Dates.ImportFolderCreatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property ImportFolderModifiedDate() As Boolean
            Get
                Return Dates.ImportFolderModifiedDate
            End Get
            Set(ByVal value As Boolean)
                Dates.ImportFolderModifiedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property ImportFileCreatedDate() As Boolean
            Get
                Return Dates.ImportFileCreatedDate
            End Get
            Set(ByVal value As Boolean)
                Dates.ImportFileCreatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property ImportFileModifiedDate() As Boolean
            Get
                Return Dates.ImportFileModifiedDate
            End Get
            Set(ByVal value As Boolean)
                Dates.ImportFileModifiedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property ImportDiscussionBoardLastUpdatedDate() As Boolean
            Get
                Return Dates.ImportDiscussionBoardLastUpdatedDate
            End Get
            Set(ByVal value As Boolean)
                Dates.ImportDiscussionBoardLastUpdatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property FolderCreatedDate() As String
            Get
                Return Dates.FolderCreatedDate
            End Get
            Set(ByVal value As String)
                Dates.FolderCreatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property FolderModifiedDate() As String
            Get
                Return Dates.FolderModifiedDate
            End Get
            Set(ByVal value As String)
                Dates.FolderModifiedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property FileCreatedDate() As String
            Get
                Return Dates.FileCreatedDate
            End Get
            Set(ByVal value As String)
                Dates.FileCreatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property FileModifiedDate() As String
            Get
                Return Dates.FileModifiedDate
            End Get
            Set(ByVal value As String)
                Dates.FileModifiedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property DiscussionBoardLastUpdatedDate() As String
            Get
                Return Dates.DiscussionBoardLastUpdatedDate
            End Get
            Set(ByVal value As String)
                Dates.DiscussionBoardLastUpdatedDate = value
                SaveTemplate()
            End Set
        End Property

        Public Property FolderCreatedDateOptions() As Pelvera.XPlica.SystemDateUpdateOptions
            Get
                Return Dates.FolderCreatedDateOptions
            End Get
            Set(ByVal value As Pelvera.XPlica.SystemDateUpdateOptions)
                Dates.FolderCreatedDateOptions = value
                SaveTemplate()
            End Set
        End Property

        Public Property FolderModifiedDateOptions() As Pelvera.XPlica.SystemDateUpdateOptions
            Get
                Return Dates.FolderModifiedDateOptions
            End Get
            Set(ByVal value As Pelvera.XPlica.SystemDateUpdateOptions)
                Dates.FolderModifiedDateOptions = value
                SaveTemplate()
            End Set
        End Property

        Public Property FileCreatedDateOptions() As Pelvera.XPlica.SystemDateUpdateOptions
            Get
                Return Dates.FileCreatedDateOptions
            End Get
            Set(ByVal value As Pelvera.XPlica.SystemDateUpdateOptions)
                Dates.FileCreatedDateOptions = value
                SaveTemplate()
            End Set
        End Property

        Public Property FileModifiedDateOptions() As Pelvera.XPlica.SystemDateUpdateOptions
            Get
                Return Dates.FileModifiedDateOptions
            End Get
            Set(ByVal value As Pelvera.XPlica.SystemDateUpdateOptions)
                Dates.FileModifiedDateOptions = value
                SaveTemplate()
            End Set
        End Property

        Public Property DiscussionBoardLastUpdatedDateOptions() As Pelvera.XPlica.SystemDateUpdateOptions
            Get
                Return Dates.DiscussionBoardLastUpdatedDateOptions
            End Get
            Set(ByVal value As Pelvera.XPlica.SystemDateUpdateOptions)
                Dates.DiscussionBoardLastUpdatedDateOptions = value
                SaveTemplate()
            End Set
        End Property

    End Class

    ''' <summary>The task's type and name, as the date and content type pages ask for them.</summary>
    Friend Module TaskSettingsValues

        <System.Runtime.CompilerServices.Extension()>
        Friend Function GetTaskType(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings) As String
            Return settings.TaskType
        End Function

        ''' <summary>The task's name, as the content type page asks for it.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Friend Function GetDisplayName(ByVal settings As Pelvera.XPlica.Exporting.Model.TaskSettings) As String
            Return settings.TaskName
        End Function

    End Module

End Namespace
