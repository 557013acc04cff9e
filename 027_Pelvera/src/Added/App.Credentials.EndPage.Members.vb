' What App/Credentials/EndPage (the last page of the navigator set PageSets/DocumentSourceWizard; its twin in the task
' wizard's navigators is App/Filters/ActivityLogPage) calls and no file holds, written from its calls and joined to
' what the twin calls at the same places:
' - ProjectController() = the page's wizard (the page set) as SourceModels.SourceProject: its current document = the set's
'   context, its ProjectSettingsPathManager = the wizard's session (TaskConfigurator), as the twin's Wizard.Controller;
'   SetProjectManagerBusyState = the twin's Status (the wait cursor);
' - DocumentWithMacro.SetFolderContentManagerPath / GetApplicationPath = the context task's ActivityLogPath /
'   ApplicationPath, and AppDirectories.GetScanFolderPath = CredentialLookup.GetDirectoryPath, which the twin writes
'   there; GetDocumentsInAllList = the source paths of the task's items to import (010 ItemsToImport), full paths, so
'   GetSourcePath (the folder they are relative to) is empty;
' - the document evaluation (Start): Dialogs.EvaluationProgressDialog reads the documents (a folder's files below it),
'   the given percentage of them (AppDirectories.SetExtractPercentage; -1 = all), and logs each one's size and dates
'   (the activity log) or why it can't be read (the error log); ApplicationHost.ProjectOptions.EvaluationType (which of
'   the document's metadata the evaluation reads: Pelvera.DocKIT.EvalTypeEnum) – no file sets it;
' - View details: ActivityExport.ActivityLogViewer (the two logs' grid pages, 020's ActivityPageView2) and
'   ActivityLogController (the run's entry: ActivityExport.ActivityLogItem with the run's times and counts) in
'   Dialogs.ActivityLogViewerDialog = the twin's SharePointConnection.ActivityLogDialog (HelpTopic: its help key).
Imports System.Data

Namespace ApplicationHost

    ''' <summary>A page of the project (import) wizard: its controller is the wizard showing it.</summary>
    Public Interface IProjectPage
    End Interface

    ''' <summary>The activity log viewer dialog's data (the twin's AppEnvironmentHost.IActivityLogController).</summary>
    Public Interface IActivityLogController
        Inherits AppEnvironmentHost.IActivityLogController
    End Interface

    ''' <summary>The activity log viewer dialog's viewer (the twin's AppEnvironmentHost.IActivityLogViewer).</summary>
    Public Interface IActivityLogViewer
        Inherits AppEnvironmentHost.IActivityLogViewer
    End Interface

    ''' <summary>The project's evaluation options.</summary>
    Public NotInheritable Class ProjectOptions
        Private Sub New()
        End Sub

        ''' <summary>Which of a document's metadata the evaluation reads.</summary>
        Public Shared Property EvaluationType As Pelvera.DocKIT.EvalTypeEnum = Pelvera.DocKIT.EvalTypeEnum.DocumentsOnly
    End Class

    Partial Public NotInheritable Class AppDirectories

        Private Shared _extractPercentage As Integer = -1

        ''' <summary>The root of the runs' activity folders (the twin's CredentialLookup.GetDirectoryPath).</summary>
        Public Shared Function GetScanFolderPath() As String
            Return AppEnvironmentHost.CredentialLookup.GetDirectoryPath()
        End Function

        ''' <summary>The share of the documents an evaluation reads, in percent (-1 = all).</summary>
        Public Shared Sub SetExtractPercentage(ByVal value As Integer)
            _extractPercentage = value
        End Sub

        Public Shared Function GetExtractPercentage() As Integer
            Return _extractPercentage
        End Function

    End Class

    Partial Public Class DocumentWithMacro

        Public Overridable Sub SetFolderContentManagerPath(ByVal path As String)
        End Sub

        Public Overridable Function GetApplicationPath() As String
            Return AppEnvironmentHost.CredentialLookup.GetApplicationPath()
        End Function

        Public Overridable Function GetDocumentsInAllList() As List(Of String)
            Return New List(Of String)
        End Function

        Public Overridable Function GetSourcePath() As String
            Return String.Empty
        End Function

    End Class

End Namespace

Namespace Pelvera.DocKIT

    ''' <summary>Which of a document's metadata an evaluation reads.</summary>
    Public Enum EvalTypeEnum
        DocumentsOnly
        DatesAndContentType
        AllMetadata
    End Enum

End Namespace

Namespace SourceModels

    ''' <summary>The project (import) wizard as its pages read it.</summary>
    Public Interface SourceProject
        Function GetCurrentDocument() As ApplicationHost.DocumentBase
        Function ProjectSettingsPathManager() As TaskWizard.TaskConfigurator
    End Interface

    Partial Public Class WizardContext

        Public Overrides Sub SetFolderContentManagerPath(ByVal path As String)
            If Task IsNot Nothing Then Task.ActivityLogPath = path
        End Sub

        Public Overrides Function GetApplicationPath() As String
            If Task Is Nothing Then Return MyBase.GetApplicationPath()
            Return Task.ApplicationPath
        End Function

        Public Overrides Function GetDocumentsInAllList() As List(Of String)
            Dim documents As New List(Of String)
            If Task Is Nothing OrElse Task.ItemsToImport Is Nothing Then Return documents
            For Each row As DataRow In Task.ItemsToImport.ContentTable.Rows
                documents.Add(CStr(row(Pelvera.Dockit.Importing.Model.Res.COL_SOURCE_PATH)))
            Next
            Return documents
        End Function

    End Class

End Namespace

Namespace PageSets

    Partial Public Class PageSetBase
        Implements SourceModels.SourceProject

        Public Function GetCurrentDocument() As ApplicationHost.DocumentBase Implements SourceModels.SourceProject.GetCurrentDocument
            Return GetContext()
        End Function

        Public Function ProjectSettingsPathManager() As TaskWizard.TaskConfigurator Implements SourceModels.SourceProject.ProjectSettingsPathManager
            Return TryCast(WizardBaseObject, TaskWizard.TaskConfigurator)
        End Function

    End Class

End Namespace

Namespace App.Credentials

    Partial Public Class EndPage

        Private _helpKeyword As String = String.Empty

        Private Sub SetHelpKeyword(ByVal keyword As String)
            _helpKeyword = keyword
        End Sub

        ''' <summary>The wizard showing the page (its page set).</summary>
        Private Function ProjectController() As SourceModels.SourceProject
            Return CType(Wizard, SourceModels.SourceProject)
        End Function

        ''' <summary>Marks the page busy (wait cursor) from its check until its values are written back.</summary>
        Private Sub SetProjectManagerBusyState(ByVal busy As Boolean)
            UseWaitCursor = busy
        End Sub

    End Class

End Namespace

Namespace Dialogs

    ''' <summary>The activity log dialog (SharePointConnection.ActivityLogDialog) with its help key.</summary>
    Public Class ActivityLogViewerDialog
        Inherits SharePointConnection.ActivityLogDialog

        Public Sub New(ByVal controller As ApplicationHost.IActivityLogController, ByVal viewer As ApplicationHost.IActivityLogViewer)
            MyBase.New(controller, viewer)
        End Sub

        Public Property HelpTopic As String = String.Empty
    End Class

    ''' <summary>
    ''' Evaluates the documents of an import: each document (a folder: its files below it), the set share of them,
    ''' is read – its size and dates go to the activity log, a document that can't be read to the error log.
    ''' </summary>
    Public Class EvaluationProgressDialog
        Inherits Form

        Private ReadOnly _documents As New List(Of String)
        Private ReadOnly StatusLabel As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New(ByVal document As ApplicationHost.DocumentBase)
            Text = App.Wizard.Strings2.elx()
            Size = New Size(400, 120)
            StartPosition = FormStartPosition.CenterParent
            Controls.Add(StatusLabel)
            ActivityLog = New DataTable("ActivityLog")
            ActivityLog.Columns.Add("Document")
            ActivityLog.Columns.Add("Size", GetType(Long))
            ActivityLog.Columns.Add("Created", GetType(DateTime))
            ActivityLog.Columns.Add("Modified", GetType(DateTime))
            ErrorLog = New DataTable("ErrorLog")
            ErrorLog.Columns.Add("Document")
            ErrorLog.Columns.Add("Message")
        End Sub

        Public ReadOnly Property ActivityLog As DataTable
        Public ReadOnly Property ErrorLog As DataTable
        Public Property StartTime As DateTime
        Public Property EndTime As DateTime
        Public Property ProcessedCount As Integer
        Public Property TotalCount As Integer
        Public Property Result As Pelvera.DocKIT.RunTaskResult = Pelvera.DocKIT.RunTaskResult.Incomplete

        ''' <summary>The documents to read (relative to sourcePath when it is given); False when there are none.</summary>
        Public Function Initialize(ByVal documents As List(Of String), ByVal sourcePath As String) As Boolean
            _documents.Clear()
            For Each document As String In documents
                Dim path As String = If(String.IsNullOrEmpty(sourcePath), document, System.IO.Path.Combine(sourcePath, document))
                If System.IO.Directory.Exists(path) Then
                    _documents.AddRange(System.IO.Directory.GetFiles(path, "*", System.IO.SearchOption.AllDirectories))
                Else
                    _documents.Add(path)
                End If
            Next
            Return _documents.Count > 0
        End Function

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Evaluate()
            DialogResult = DialogResult.OK
        End Sub

        Private Sub Evaluate()
            StartTime = DateTime.Now
            Dim percentage As Integer = ApplicationHost.AppDirectories.GetExtractPercentage()
            Dim count As Integer = _documents.Count
            If percentage > 0 AndAlso percentage < 100 Then count = Math.Max(1, CInt(Math.Ceiling(_documents.Count * percentage / 100.0)))
            TotalCount = count
            ProcessedCount = 0
            For index As Integer = 0 To count - 1
                Dim path As String = _documents(index)
                StatusLabel.Text = path
                Try
                    Dim info As New System.IO.FileInfo(path)
                    ActivityLog.Rows.Add(path, info.Length, info.CreationTime, info.LastWriteTime)
                    ProcessedCount += 1
                Catch ex As Exception
                    ErrorLog.Rows.Add(path, ex.Message)
                End Try
            Next
            EndTime = DateTime.Now
            Result = If(ErrorLog.Rows.Count > 0, Pelvera.DocKIT.RunTaskResult.SuccessWithWarnings, Pelvera.DocKIT.RunTaskResult.Completed)
        End Sub
    End Class

End Namespace

Namespace ActivityExport

    ''' <summary>The two logs of an evaluation in grid pages.</summary>
    Public Class ActivityLogViewer
        Inherits AppEnvironmentHost.FormBase
        Implements ApplicationHost.IActivityLogViewer

        Private ReadOnly _logs As New Dictionary(Of String, DataTable)

        Public Sub New(ByVal activityLog As DataTable, ByVal errorLog As DataTable)
            AddPage(App.Wizard.Strings2.ela(), activityLog)
            AddPage(App.Wizard.Strings2.elb(), errorLog)
        End Sub

        Private Sub AddPage(ByVal viewName As String, ByVal log As DataTable)
            _logs(viewName) = log
            TaskActivityPages.Add(New ActivityViews.ActivityPageView2(viewName))
        End Sub

        Public Overrides Sub Load(ByVal pageViewName As String)
            For Each page As Pelvera.DocKIT.Controls.IActivityPageView In TaskActivityPages
                If page.PageViewName = pageViewName Then DirectCast(page.ContentView, DataGridView).DataSource = _logs(pageViewName)
            Next
        End Sub
    End Class

    ''' <summary>The evaluation run's entry (its times and counts) as the activity log dialog shows it.</summary>
    Friend Class ActivityLogController
        Inherits ActivityLogItem
        Implements ApplicationHost.IActivityLogController

        Friend Sub New(ByVal activityLog As DataTable, ByVal errorLog As DataTable, ByVal startTime As String, ByVal endTime As String,
                       ByVal duration As String, ByVal processedCount As Integer, ByVal totalCount As Integer)
            MyBase.New(String.Empty, String.Empty, startTime, endTime, duration, String.Empty, String.Empty)
            Me.ProcessedCount = processedCount
            Me.TotalCount = totalCount
        End Sub

        Public ReadOnly Property ProcessedCount As Integer
        Public ReadOnly Property TotalCount As Integer
    End Class

End Namespace
