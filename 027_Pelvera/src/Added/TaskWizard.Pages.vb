' What the task wizard's pages (App/Credentials: FillInFieldPage = the navigators' TaskPage, ImportSourcePage2 =
' SourcePage) call and that no file holds: written from their calls, on the built classes of this version.
Imports Pelvera.Windows.Application.UI

Namespace WizardViews

    Partial Public Class BackgroundTask

        ''' <summary>The named process runs (FillInFieldPage does its load in the handler while the status dialog shows).</summary>
        Public Event Completed(ByVal sender As Object, ByVal e As ProgressEventArgs)
        ''' <summary>Raised before the named process runs; a handler may cancel it.</summary>
        Public Event TaskStarting(ByVal sender As Object, ByVal e As TaskStartingEventArgs)

        Private Sub OnProcessStartCompleted(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles MyBase.ProcessStart
            Dim starting As New TaskStartingEventArgs(e.ProcessName)
            RaiseEvent TaskStarting(sender, starting)
            If Not starting.Cancel Then RaiseEvent Completed(sender, New ProgressEventArgs(e.ProcessName, e.ProcessStartInfo))
        End Sub

        ''' <summary>Shows (True) or hides the progress bar of the status dialog.</summary>
        Public Sub ShowProgress(ByVal show As Boolean)
            MyBase.ShowProgressBar = show
        End Sub

    End Class

    Partial Public Class ProgressEventArgs

        ''' <summary>The name of the process that runs (the page's command).</summary>
        Public ReadOnly Property Command As String
            Get
                Return ProcessName
            End Get
        End Property

    End Class

    ''' <summary>The process about to run; SetCancel(True) keeps it from running.</summary>
    Public Class TaskStartingEventArgs
        Inherits EventArgs

        Private ReadOnly _processName As String
        Private _cancel As Boolean

        Public Sub New(ByVal processName As String)
            _processName = processName
        End Sub

        Public ReadOnly Property ProcessName As String
            Get
                Return _processName
            End Get
        End Property

        Public ReadOnly Property Cancel As Boolean
            Get
                Return _cancel
            End Get
        End Property

        Public Sub SetCancel(ByVal value As Boolean)
            _cancel = value
        End Sub

    End Class

End Namespace

' The hand-over between the task wizard's navigators (TaskWizard2), which hold the task as an ImportModel.ContentSource
' (010's TaskSettings), and the App/Credentials pages, which read a SourceModels.WizardContext (their twin navigator set
' PageSets/DocumentSourceWizard hands them one): one context per task, which reads and writes that task.
Namespace ImportModel

    Partial Public Class ContentSource

        Private _wizardContext As SourceModels.WizardContext

        ''' <summary>The wizard context of this task (one per task: every page handed the task shares it).</summary>
        Public ReadOnly Property WizardContext As SourceModels.WizardContext
            Get
                If _wizardContext Is Nothing Then _wizardContext = New SourceModels.WizardContext(Me)
                Return _wizardContext
            End Get
        End Property

    End Class

End Namespace

Namespace SourceModels

    ''' <summary>The wizard of the fill-in (task) page: the navigator showing it – the task whose source it edits.</summary>
    Public Interface FillInWizard
        ReadOnly Property SelectedFillInfield As ApplicationHost.Document
        Sub SetDirty(ByVal page As WizardFramework.WizardPageBase)
    End Interface

    Partial Public Class WizardContext

        Private ReadOnly _task As ImportModel.ContentSource

        Public Sub New()
        End Sub

        ''' <summary>The context of a task the wizard's navigator holds.</summary>
        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        ''' <summary>The task the context reads and writes (Nothing for a context of no task).</summary>
        Public ReadOnly Property Task As ImportModel.ContentSource
            Get
                Return _task
            End Get
        End Property

        ''' <summary>The navigators hand the pages their task; a page reads it through its context.</summary>
        Public Shared Widening Operator CType(ByVal task As ImportModel.ContentSource) As WizardContext
            If task Is Nothing Then Return Nothing
            Return task.WizardContext
        End Operator

        ''' <summary>Whether the wizard restores a saved job (the tasks folder is then the program's).</summary>
        Public Property P_IsJobRestoring As Boolean

        Private ReadOnly _jobTaskSettings As New JobTaskList()
        Private ReadOnly _sourceTasks As New JobTaskList()
        Private ReadOnly _jobOptions As New JobOptions()
        Private ReadOnly _jobInfo As New JobInfo()

        ''' <summary>The job's tasks (ImportSourcePage2's table, filled from the tasks database).</summary>
        Public ReadOnly Property JobTaskSettings As JobTaskList
            Get
                Return _jobTaskSettings
            End Get
        End Property

        Public Function SourceTasks() As JobTaskList
            Return _sourceTasks
        End Function

        Public ReadOnly Property JobOptions As JobOptions
            Get
                Return _jobOptions
            End Get
        End Property

        Public ReadOnly Property JobInfo As JobInfo
            Get
                Return _jobInfo
            End Get
        End Property

    End Class

    ''' <summary>A list of a job's tasks (the tasks library and its table of rows).</summary>
    Public Class JobTaskList
        Private ReadOnly _table As New DataTable()

        Public Property P_JobTasksLibrary As String = String.Empty
        Public Property P_JobDownloadedTasksFile As String = String.Empty

        Public ReadOnly Property P_JobTaskData As DataTable
            Get
                Return _table
            End Get
        End Property

        Public Function GetTaskTable() As DataTable
            Return _table
        End Function

        Public Sub ClearTasks()
            _table.Rows.Clear()
        End Sub

        ''' <summary>Adds a row of the given values (a column for each value the rows hold).</summary>
        Public Sub AddJobTaskRow(ByVal ParamArray values() As Object)
            While _table.Columns.Count < values.Length
                _table.Columns.Add()
            End While
            _table.Rows.Add(values)
        End Sub
    End Class

    Public Class JobOptions
        Public Property P_IsTaskConfiguredIndividually As Boolean
        Public Property P_RepetitionPattern As Boolean
        Public Property P_CreateTaskHistory As Boolean
        Public Property P_UseSourceLists As Boolean

        Public Sub SetRepetitionPattern(ByVal value As Boolean)
            P_RepetitionPattern = value
        End Sub

        Public Sub SetCreateTaskHistory(ByVal value As Boolean)
            P_CreateTaskHistory = value
        End Sub
    End Class

    Public Class JobInfo
        Private ReadOnly _metadataTable As New DataTable()

        Public Property PJobName As String = String.Empty

        Public Function GetMetadataTable() As DataTable
            Return _metadataTable
        End Function
    End Class

End Namespace

Namespace ApplicationHost

    ''' <summary>The data source of a fill-in field: a file (its path), the sheet (list) read, its key columns and how
    ''' values are added.</summary>
    Public Class FillInSource
        Private _fileName As String = String.Empty
        Private _listName As String = String.Empty
        Private _appendType As Pelvera.Dockit.Importing.Model.FillInFieldAppendType = Pelvera.Dockit.Importing.Model.FillInFieldAppendType.UseSharePointDefault

        Public Overridable Property CSVFileName As String
            Get
                Return _fileName
            End Get
            Set(ByVal value As String)
                _fileName = value
            End Set
        End Property

        Public Overridable Property MicrosoftListName As String
            Get
                Return _listName
            End Get
            Set(ByVal value As String)
                _listName = value
            End Set
        End Property

        Public Property KeyColumn As String = String.Empty
        Public Property DBKeyColumn As String = String.Empty

        Public Overridable Property FillInFieldAppendType As Pelvera.Dockit.Importing.Model.FillInFieldAppendType
            Get
                Return _appendType
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.FillInFieldAppendType)
                _appendType = value
            End Set
        End Property
    End Class

    ''' <summary>A task's metadata file as the fill-in page's source: the file, its sheet and the append mode are the
    ''' task's (010 Metadata: MetadataFile, MetadataSheet, FillInFieldAppendType).</summary>
    Public Class TaskMetadataSource
        Inherits FillInSource

        Private ReadOnly _task As ImportModel.ContentSource

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        Public Overrides Property CSVFileName As String
            Get
                Return If(_task.MetadataFileName, String.Empty)
            End Get
            Set(ByVal value As String)
                _task.MetadataFileName = value
            End Set
        End Property

        Public Overrides Property MicrosoftListName As String
            Get
                Return If(_task.MetadataSheetName, String.Empty)
            End Get
            Set(ByVal value As String)
                _task.MetadataSheetName = value
            End Set
        End Property

        Public Overrides Property FillInFieldAppendType As Pelvera.Dockit.Importing.Model.FillInFieldAppendType
            Get
                Return _task.Metadata.FillInFieldAppendType
            End Get
            Set(ByVal value As Pelvera.Dockit.Importing.Model.FillInFieldAppendType)
                _task.Metadata.FillInFieldAppendType = value
            End Set
        End Property
    End Class

    Public Class FillInOptions
        Public Property ShowValues As Boolean
    End Class

    Partial Public Class Document

        Private _ffName As FillInSource
        Private ReadOnly _defaultSource As New FillInSource()
        Private ReadOnly _options As New FillInOptions()
        Private _fileName As String = String.Empty
        Private _listName As String = String.Empty

        ''' <summary>The field's own source: for a task's context, the task's metadata file.</summary>
        Public ReadOnly Property ffName As FillInSource
            Get
                If _ffName Is Nothing Then
                    Dim context As SourceModels.WizardContext = TryCast(Me, SourceModels.WizardContext)
                    If context IsNot Nothing AndAlso context.Task IsNot Nothing Then
                        _ffName = New TaskMetadataSource(context.Task)
                    Else
                        _ffName = New FillInSource()
                    End If
                End If
                Return _ffName
            End Get
        End Property

        Public ReadOnly Property DefaultSource As FillInSource
            Get
                Return _defaultSource
            End Get
        End Property

        Public ReadOnly Property Options As FillInOptions
            Get
                Return _options
            End Get
        End Property

        Public Property IsFromDB As Boolean
        Public Property IsBoundToList As Boolean
        Public Property SourceKind As String = String.Empty

        ''' <summary>Reads the data file's sheet (a delimited text or .xlsx file, 020's MetadataFileHelper); throws with
        ''' the reader's message when it can't be read.</summary>
        Public Function LoadData(ByVal filePath As String, ByVal sheetName As String) As Boolean
            Return DocumentTools.MetadataFileHelper.LoadMetadataTable(filePath, sheetName, True)
        End Function

        Public Function LoadData(ByVal filePath As String, ByVal sheetName As String, ByVal keyId As Long) As Boolean
            Return LoadData(filePath, sheetName)
        End Function

        ''' <summary>The rows read by the last LoadData.</summary>
        Public Function GetData() As DataTable
            Return DocumentTools.MetadataFileHelper.GetMetadataTable()
        End Function

        Public Sub SetFileName(ByVal fileName As String)
            _fileName = fileName
        End Sub

        Public Sub SetListName(ByVal listName As String)
            _listName = listName
        End Sub

        Public Function GetFileName() As String
            Return _fileName
        End Function

        Public Function GetListName() As String
            Return _listName
        End Function

    End Class

    Partial Public Class DocumentWithMacro

        ''' <summary>The kind of data file the document writes (compared with the page's file kinds).</summary>
        Public Property DocumentType As String = String.Empty
        Public Property MacroName As String = String.Empty

        ''' <summary>The folder of the job's tasks: a task's settings folder.</summary>
        Public ReadOnly Property TasksFolderPath As String
            Get
                Dim context As SourceModels.WizardContext = TryCast(Me, SourceModels.WizardContext)
                If context IsNot Nothing AndAlso context.Task IsNot Nothing Then Return context.Task.TaskSettingsPath
                Return String.Empty
            End Get
        End Property

        ''' <summary>The type of the task the document belongs to.</summary>
        Public Function GetTaskType() As String
            Dim context As SourceModels.WizardContext = TryCast(Me, SourceModels.WizardContext)
            If context IsNot Nothing AndAlso context.Task IsNot Nothing Then Return context.Task.TaskType
            Return String.Empty
        End Function

    End Class

    Partial Public NotInheritable Class AppDirectories

        Public Shared ReadOnly Property TempFolder As String
            Get
                Return System.IO.Path.GetTempPath()
            End Get
        End Property

        Public Shared ReadOnly Property ApplicationFolder As String
            Get
                Return System.Windows.Forms.Application.StartupPath
            End Get
        End Property

    End Class

    ''' <summary>The sheet names of a workbook (020's FileInfoFetcher).</summary>
    Public NotInheritable Class SheetNameLoader
        Private Sub New()
        End Sub

        Public Shared Function GetSheetNames(ByVal filePath As String) As List(Of String)
            Return Pelvera.DocKIT.FileInfoFetcher.GetSheetNames(filePath)
        End Function
    End Class

End Namespace

Namespace LoggerProvider

    Partial Public NotInheritable Class LogManager
        Public Shared Function GetLogger() As Pelvera.Windows.Application.Logging.IErrorLogWriter
            Return Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter
        End Function
    End Class

End Namespace

Namespace TextUtilities

    Partial Public NotInheritable Class FilterQuoter
        Public Shared Function Quote(ByVal value As Object) As String
            Return Pelvera.Windows.Application.Text.StringFormat.Quotes(value)
        End Function
    End Class

End Namespace

Namespace ReportData

    Partial Public Class WizardPageBase

        ''' <summary>The wizard (navigator) that shows the page: set when the navigator adds it.</summary>
        Public Property Wizard As SourceModels.FillInWizard

    End Class

End Namespace

Namespace WizardViews

    Partial Public Class ProgressEventArgs

        ''' <summary>The name of the process that runs (the page's message id).</summary>
        Public ReadOnly Property P_MessageID As String
            Get
                Return ProcessName
            End Get
        End Property

    End Class

End Namespace

Namespace ConnectionTypes

    Partial Public Class ClientConnection

        ''' <summary>A property name as the job's tables compare it: without surrounding blanks.</summary>
        Public Shared Function NormalizePropertyName(ByVal propertyName As String) As String
            If propertyName Is Nothing Then Return String.Empty
            Return propertyName.Trim()
        End Function

    End Class

End Namespace

Namespace App.Credentials

    ''' <summary>The settings of the toolkit the job runs in (ImportSourcePage2): its folder and the wizard's task type.</summary>
    Friend NotInheritable Class pvcJobFolder
        Private Sub New()
        End Sub

        Private Shared ReadOnly _toolkitSettings As New ToolkitSettings()

        Public Shared ReadOnly Property P_ToolkitSettings As ToolkitSettings
            Get
                Return _toolkitSettings
            End Get
        End Property
    End Class

    Friend NotInheritable Class ToolkitSettings
        Public ReadOnly Property ApplicationPath As String
            Get
                Return AppEnvironmentHost.CredentialLookup.GetApplicationPath()
            End Get
        End Property

        Public Property TaskType As String = String.Empty
    End Class

    Partial Class FillInFieldPage

        ''' <summary>The help key of the page (its designer sets it).</summary>
        Private _resourceKey As String = String.Empty

        Private Sub SetResourceKey(ByVal key As String)
            _resourceKey = key
        End Sub

        Private Sub SetPageChanged(ByVal changed As Boolean)
            SetDirty(changed)
        End Sub

        ''' <summary>The task's type, as the navigators hand it (their twin page sets hand it as DisplayText).</summary>
        Public Property TaskType As String
            Get
                Return DisplayText
            End Get
            Set(ByVal value As String)
                DisplayText = value
            End Set
        End Property

    End Class

    Partial Class ImportSourcePage2

        ''' <summary>The help keywords of the page (its designer sets them).</summary>
        Public Property Implicits As String = String.Empty

        Private Property P_IsPageModified As Boolean
            Get
                Return IsDirty
            End Get
            Set(ByVal value As Boolean)
                SetDirty(value)
            End Set
        End Property

    End Class

End Namespace

Namespace Dialogs

    ''' <summary>The preview of a fill-in source's data (FillInFieldPage's Edit button): this version's metadata viewer
    ''' ShowMetadataForm, reading the task's metadata file a page at a time.</summary>
    Friend Class ImportPreviewDialog
        Inherits Pelvera.Dockit.UIManagement.Dialogs.ShowMetadataForm

        Private _data As ApplicationHost.Document

        Public Sub New(ByVal isMetadataFile As Boolean)
            MyBase.New(isMetadataFile)
        End Sub

        Public Property KeyId As Long

        Public Property Data As ApplicationHost.Document
            Get
                Return _data
            End Get
            Set(ByVal value As ApplicationHost.Document)
                _data = value
                Dim context As SourceModels.WizardContext = TryCast(value, SourceModels.WizardContext)
                If context IsNot Nothing AndAlso context.Task IsNot Nothing Then
                    context.Task.IsValidMetadataTable()
                    ShowComputation = False
                    RecordCount = context.Task.TotalMeatadataCount
                    PagewiseReader = context.Task
                    m_tasksettings = context.Task
                End If
            End Set
        End Property
    End Class

    ''' <summary>The details of a fill-in source's data (FillInFieldPage's Design button): the same viewer.</summary>
    Friend Class DetailsDialog
        Inherits ImportPreviewDialog

        Public Sub New(ByVal data As ApplicationHost.Document)
            MyBase.New(True)
            Me.Data = data
        End Sub
    End Class

    ''' <summary>The editor of a job's task list (ImportSourcePage2's Add/Edit buttons): the source tasks or the job's
    ''' tasks of the wizard's context in a grid, under the fields' text.</summary>
    Friend Class TaskEditorDialog
        Inherits System.Windows.Forms.Form

        Public Sub New(ByVal taskType As String, ByVal tasksFolder As String, ByVal context As SourceModels.WizardContext, ByVal fieldsText As String, ByVal sourceMode As Boolean)
            Dim grid As New System.Windows.Forms.DataGridView With {.Dock = System.Windows.Forms.DockStyle.Fill}
            grid.DataSource = If(sourceMode, context.SourceTasks().GetTaskTable(), context.JobTaskSettings.P_JobTaskData)
            Text = fieldsText
            Controls.Add(grid)
        End Sub
    End Class

End Namespace
