Imports System.Reflection
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.UIManagement.Wizard
Imports Pelvera.Dockit.UIManagement.Wizard.Pages
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.UI

''' <summary>
''' The metadata column-mapping page as the blank / metadata-file wizards' navigators show it (NavigatorBase in the
''' WizardContainer): it lists the task's selected metadata columns as mapped rows, and Next writes the rows to the task.
''' </summary>
Public Class ColumnMappingPageTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "column-mapping-" & Guid.NewGuid().ToString("N"))

    Private NotInheritable Class MappingNavigator
        Inherits NavigatorBase
        Implements IFilesystemImporttoLibrary

        Public Sub New(ByVal panel As Panel, ByVal task As TaskSettings)
            MyBase.New(panel)
            Tasksettings = task
        End Sub

        Public Property Tasksettings As TaskSettings Implements IFilesystemImporttoLibrary.Tasksettings

        Protected Overrides Sub Initialize()
            ViewNames.AddLast("Column Mapping")
            ViewNames.AddLast("Task Settings")
        End Sub

        Protected Overrides Function CreateFormView(ByVal viewName As String) As FormView
            If viewName = "Column Mapping" Then Return New ColumnMappingPage(viewName, Tasksettings)
            Return New LastView(viewName)
        End Function
    End Class

    Private NotInheritable Class LastView
        Inherits FormView
        Implements IWizardViewTransition

        Public Sub New(ByVal viewName As String)
            MyBase.New(viewName)
        End Sub
        Public ReadOnly Property SupportsNext As Boolean Implements IWizardView.SupportsNext
        Public ReadOnly Property SupportsBack As Boolean = True Implements IWizardView.SupportsBack
        Public ReadOnly Property SupportsFinish As Boolean = True Implements IWizardView.SupportsFinish
        Public ReadOnly Property SupportsCancel As Boolean = True Implements IWizardView.SupportsCancel
        Public ReadOnly Property ValidateOnBack As Boolean Implements IWizardView.ValidateOnBack
    End Class

    Private NotInheritable Class NewTaskSession
        Implements ITaskWizardSession
        Public Property TaskName As String Implements DocumentTools.ITaskWizard.TaskName
        Public Property ApplicationPath As String Implements DocumentTools.ITaskWizard.ApplicationPath
        Public Property TaskType As String Implements DocumentTools.ITaskWizard.TaskType
        Public Property ISNewTask As Boolean = True Implements DocumentTools.ITaskWizard.ISNewTask
        Public Property TemplateMgr As Pelvera.DMS.ITemplateManager Implements ITaskWizardSession.TemplateMgr
        Public Function ShowWizard() As DialogResult Implements DocumentTools.ITaskWizard.ShowWizard
            Return DialogResult.None
        End Function
    End Class

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_root, "log"))
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Path.Combine(_root, "data"))
        ErrorLog.CreateErrorLogWriter(LogFileType.Text).ErrorLogPath = Path.Combine(_root, "log")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ErrorLog.CloseErrorLogWriter(ErrorLog.ActiveErrorLogWriter)
        Environment.SetEnvironmentVariable("PELVERA_DATA_ROOT", Nothing)
        Try
            Directory.Delete(_root, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Return CType(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' Job 2 (metadata-file wizard): a new task whose metadata file has Title and Project selected shows the file-name
    ''' row, the two columns mapped to themselves and a blank row; mapping Project to another column in the blank row and
    ''' Next writes the rows to the task's column mapping.
    ''' </summary>
    <Fact>
    Public Sub NextWritesTheMappedColumnsToTheTask()
        Dim metadataFile As String = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(metadataFile, "Path,Title,Project" & Environment.NewLine & "C:\docs\a.txt,First,Apollo" & Environment.NewLine)
        Dim task As New TaskSettings("", "MetadataImport")
        task.MetadataFileName = metadataFile
        task.ReadMetadataFile(1)
        task.MappingMetadata.SelectedColumns.AddColumn("Title")
        task.MappingMetadata.SelectedColumns.AddColumn("Project")

        Using form As New WizardContainer() With {.WizardBaseObject = New NewTaskSession(), .TaskSettings = task}
            Dim navigator As New MappingNavigator(form.ContainerPanel, task)
            form.Navigator = navigator
            form.Show()
            Application.DoEvents()

            Dim page As ColumnMappingPage = DirectCast(form.ContainerPanel.Controls(0), ColumnMappingPage)
            Dim rows As Control.ControlCollection = Field(Of FlowLayoutPanel)(page, "ControlPanel").Controls
            Assert.Equal(16, rows.Count)
            Assert.Equal("Title", rows(5).Text)
            Assert.Equal("Project", rows(9).Text)

            Dim source As Pelvera.DocKIT.Controls.GroupingCombobox = DirectCast(rows(12), Pelvera.DocKIT.Controls.GroupingCombobox)
            Dim project As GroupingColumns = DirectCast(rows(8), ComboBox).SelectedItem
            source.SelectedItem = (From item As GroupingColumns In source.Items Where item.Group = project.Group And item.Display = "Project").Single()
            rows(13).Text = "Programme"
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using

        Dim mapped = (From row As DataRow In task.MappingMetadata.MappingColumns.Rows
                      Select Source = row(MetadataMappingColumns.SourceColumn).ToString(), Target = row(MetadataMappingColumns.DestinationColumn).ToString(),
                             Type = row(MetadataMappingColumns.SourceTypeColumn).ToString()).ToList()
        Dim title = mapped.Single(Function(row) row.Target = "Title")
        Dim programme = mapped.Single(Function(row) row.Target = "Programme")
        Assert.Equal("Project", programme.Source)
        Assert.Equal(title.Type, programme.Type)
        Assert.Contains(mapped, Function(row) row.Target = "Project" And row.Source = "Project")
        Assert.Equal(MetadataOptions.MetadataFile, task.MappingMetadata.MetadataOption)
    End Sub
End Class
