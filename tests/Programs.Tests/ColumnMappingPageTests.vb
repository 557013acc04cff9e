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

    ''' <summary>A metadata-file task with its file read and the given columns selected, as the mapping-load page leaves it.</summary>
    Private Function MetadataTask(ByVal name As String, ByVal ParamArray selected As String()) As TaskSettings
        Dim metadataFile As String = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(metadataFile, "Path,Title,Project" & Environment.NewLine & "C:\docs\a.txt,First,Apollo" & Environment.NewLine)
        Dim task As New TaskSettings("", "MetadataImport") With {.TaskName = name}
        task.MetadataFileName = metadataFile
        task.ReadMetadataFile(1)
        For Each column As String In selected
            task.MappingMetadata.SelectedColumns.AddColumn(column)
        Next
        Return task
    End Function

    ''' <summary>Opens the navigator's first page (the mapping page) in the wizard's form, as the wizard's launcher does.</summary>
    Private Shared Function ShowWizard(ByVal task As TaskSettings, ByRef navigator As MappingNavigator, Optional ByVal isNewTask As Boolean = True) As WizardContainer
        Dim form As New WizardContainer() With {.WizardBaseObject = New NewTaskSession() With {.ISNewTask = isNewTask}, .TaskSettings = task}
        navigator = New MappingNavigator(form.ContainerPanel, task)
        form.Navigator = navigator
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>The mapping panel's controls, four a row: source, target, alternate value, add/remove button.</summary>
    Private Shared Function Rows(ByVal form As WizardContainer) As Control.ControlCollection
        Return Field(Of FlowLayoutPanel)(form.ContainerPanel.Controls(0), "ControlPanel").Controls
    End Function

    ''' <summary>Maps a column of the metadata file (the group of row 1's source) into a target in the row at that index.</summary>
    Private Shared Sub MapRow(ByVal rows As Control.ControlCollection, ByVal index As Integer, ByVal source As String, ByVal target As String)
        Dim metadataGroup As String = DirectCast(DirectCast(rows(4), ComboBox).SelectedItem, GroupingColumns).Group
        Dim combo As ComboBox = DirectCast(rows(index), ComboBox)
        combo.SelectedItem = (From item As GroupingColumns In combo.Items Where item.Group = metadataGroup And item.Display = source).Single()
        rows(index + 1).Text = target
    End Sub

    ''' <summary>The task's mapped columns: source, target, source group.</summary>
    Private Shared Function MappedRows(ByVal task As TaskSettings) As List(Of Tuple(Of String, String, String))
        Return (From row As DataRow In task.MappingMetadata.MappingColumns.Rows
                Select Tuple.Create(row(MetadataMappingColumns.SourceColumn).ToString(), row(MetadataMappingColumns.DestinationColumn).ToString(),
                                    row(MetadataMappingColumns.SourceTypeColumn).ToString())).ToList()
    End Function

    ''' <summary>Answers the template-name dialog with the name and closes the message that confirms the save.</summary>
    Private Shared Sub AnswerDialogs(ByVal templateName As String)
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf open Is Pelvera.Dockit.UIManagement.Dialogs.SaveTemplateDialog Then
                open.Controls.Find("txtDestinationName", True)(0).Text = templateName
                DirectCast(open.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            ElseIf open.GetType().Name = "MessageBoxForm" Then
                open.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Job 2 (metadata-file wizard): a new task whose metadata file has Title and Project selected shows the file-name
    ''' row, the two columns mapped to themselves and a blank row; mapping Project to another column in the blank row and
    ''' Next writes the rows to the task's column mapping.
    ''' </summary>
    <Fact>
    Public Sub NextWritesTheMappedColumnsToTheTask()
        Dim task As TaskSettings = MetadataTask("", "Title", "Project")
        Dim navigator As MappingNavigator = Nothing
        Using form As WizardContainer = ShowWizard(task, navigator)
            Dim panel As Control.ControlCollection = Rows(form)
            Assert.Equal(16, panel.Count)
            Assert.Equal("Title", panel(5).Text)
            Assert.Equal("Project", panel(9).Text)
            MapRow(panel, 12, "Project", "Programme")
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using

        Dim mapped As List(Of Tuple(Of String, String, String)) = MappedRows(task)
        Dim title As Tuple(Of String, String, String) = mapped.Single(Function(row) row.Item2 = "Title")
        Dim programme As Tuple(Of String, String, String) = mapped.Single(Function(row) row.Item2 = "Programme")
        Assert.Equal("Project", programme.Item1)
        Assert.Equal(title.Item3, programme.Item3)
        Assert.Contains(mapped, Function(row) row.Item2 = "Project" And row.Item1 = "Project")
        Assert.Equal(MetadataOptions.MetadataFile, task.MappingMetadata.MetadataOption)
    End Sub

    ''' <summary>
    ''' Job 6, mapping templates: the page's Save button stores the mapping as a named template; another new task's page
    ''' lists that template, loading it brings its rows back, and Next writes them and the template's name to the task.
    ''' </summary>
    <Fact>
    Public Sub SavedTemplateLoadsIntoAnotherTask()
        Dim navigator As MappingNavigator = Nothing
        Using form As WizardContainer = ShowWizard(MetadataTask("", "Title", "Project"), navigator)
            MapRow(Rows(form), 12, "Project", "Programme")
            Using answer As New Timer() With {.Interval = 100}
                AddHandler answer.Tick, Sub() AnswerDialogs("Invoices")
                answer.Start()
                Field(Of Button)(form.ContainerPanel.Controls(0), "btnSaveNewColumnTemplate").PerformClick()
            End Using
        End Using

        Dim task As TaskSettings = MetadataTask("Quarterly")
        Using form As WizardContainer = ShowWizard(task, navigator)
            Dim templates As ComboBox = Field(Of ComboBox)(form.ContainerPanel.Controls(0), "columnMappingCombo")
            Assert.Contains("Invoices", templates.Items.Cast(Of Object)().Select(Function(item) item.ToString()))
            Assert.Equal(8, Rows(form).Count)
            templates.SelectedItem = "Invoices"
            Application.DoEvents()
            Dim targets As List(Of String) = (From control As Control In Rows(form).Cast(Of Control)() Where control.Name.StartsWith("cbotarget") Select control.Text).ToList()
            Assert.Contains("Programme", targets)
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using

        Assert.Equal("Invoices", task.MappingMetadata.TemplateName)
        Assert.Contains(MappedRows(task), Function(row) row.Item1 = "Project" And row.Item2 = "Programme")
    End Sub

    ''' <summary>
    ''' Job 2, editing a saved task: the page of a reopened task shows the mapped columns saved with it (not the default
    ''' rows), and a changed target is written back on Next.
    ''' </summary>
    <Fact>
    Public Sub EditedTaskShowsItsSavedMapping()
        Dim navigator As MappingNavigator = Nothing
        Dim created As TaskSettings = MetadataTask("Yearly", "Title", "Project")
        Using form As WizardContainer = ShowWizard(created, navigator)
            MapRow(Rows(form), 12, "Project", "Programme")
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using
        Assert.True(created.Save(False))

        Dim task As New TaskSettings("Yearly", "MetadataImport")
        task.ReadMetadataFile(1)
        Using form As WizardContainer = ShowWizard(task, navigator, False)
            Dim panel As Control.ControlCollection = Rows(form)
            Dim programme As Control = panel.Cast(Of Control)().Single(Function(control) control.Name.StartsWith("cbotarget") And control.Text = "Programme")
            Assert.Equal("Project", panel(panel.IndexOf(programme) - 1).Text)
            programme.Text = "Programme name"
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using

        Dim mapped As List(Of Tuple(Of String, String, String)) = MappedRows(task)
        Assert.Contains(mapped, Function(row) row.Item1 = "Project" And row.Item2 = "Programme name")
        Assert.DoesNotContain(mapped, Function(row) row.Item2 = "Programme")
    End Sub

    ''' <summary>
    ''' Job 6, mapping templates: a task saved with a template whose name starts the basic template's name ("Basic",
    ''' listed after the basic template) shows that template again when it is reopened, and Next keeps its name.
    ''' </summary>
    <Fact>
    Public Sub EditedTaskKeepsATemplateWhoseNameStartsTheBasicTemplates()
        Dim navigator As MappingNavigator = Nothing
        Using form As WizardContainer = ShowWizard(MetadataTask("", "Title", "Project"), navigator)
            MapRow(Rows(form), 12, "Project", "Programme")
            Using answer As New Timer() With {.Interval = 100}
                AddHandler answer.Tick, Sub() AnswerDialogs("Basic")
                answer.Start()
                Field(Of Button)(form.ContainerPanel.Controls(0), "btnSaveNewColumnTemplate").PerformClick()
            End Using
        End Using

        Dim created As TaskSettings = MetadataTask("Monthly")
        Using form As WizardContainer = ShowWizard(created, navigator)
            Field(Of ComboBox)(form.ContainerPanel.Controls(0), "columnMappingCombo").SelectedItem = "Basic"
            Application.DoEvents()
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using
        Assert.Equal("Basic", created.MappingMetadata.TemplateName)
        Assert.True(created.Save(False))

        Dim task As New TaskSettings("Monthly", "MetadataImport")
        task.ReadMetadataFile(1)
        Using form As WizardContainer = ShowWizard(task, navigator, False)
            Assert.Equal("Basic", Field(Of ComboBox)(form.ContainerPanel.Controls(0), "columnMappingCombo").SelectedItem)
            Assert.True(navigator.Navigate(WizardNavigationTypes.Next))
        End Using
        Assert.Equal("Basic", task.MappingMetadata.TemplateName)
    End Sub

    ''' <summary>
    ''' Job 6, mapping templates: when the template cannot be saved (a file stands where its folder goes), the page does
    ''' not list the name as a template.
    ''' </summary>
    <Fact>
    Public Sub TemplateThatCannotBeSavedIsNotListed()
        Dim navigator As MappingNavigator = Nothing
        Using form As WizardContainer = ShowWizard(MetadataTask("", "Title", "Project"), navigator)
            Directory.CreateDirectory(Pelvera.DMS.TaskManager.ColumnMappingFolderPath)
            File.WriteAllText(Pelvera.DMS.TaskManager.ColumnMappingFolderPath & "\Invoices", "")
            MapRow(Rows(form), 12, "Project", "Programme")
            Using answer As New Timer() With {.Interval = 100}
                AddHandler answer.Tick, Sub() AnswerDialogs("Invoices")
                answer.Start()
                Field(Of Button)(form.ContainerPanel.Controls(0), "btnSaveNewColumnTemplate").PerformClick()
            End Using
            Dim templates As ComboBox = Field(Of ComboBox)(form.ContainerPanel.Controls(0), "columnMappingCombo")
            Assert.DoesNotContain("Invoices", templates.Items.Cast(Of Object)().Select(Function(item) item.ToString()))
        End Using
    End Sub
End Class
