Imports System.Reflection
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Windows.Application.Logging

''' <summary>
''' The new-task wizard's 027 App/Filters pages as the TaskWizard2 navigators add them (AddPage, then the form's page
''' panel shows the first page; Next checks and writes it back): each job's page writes its choices into the task.
''' </summary>
Public Class ImportWizardPagesTests
    Implements IDisposable

    Private ReadOnly _root As String = Path.Combine(Path.GetTempPath(), "wizard-pages-" & Guid.NewGuid().ToString("N"))

    ''' <summary>A navigator of the wizard's frame holding the task, as the TaskWizard2 navigators are.</summary>
    Private NotInheritable Class PageNavigator
        Inherits AppEnvironmentHost.IWizardPageNavigator
        Implements ImportModel.ITaskSettingsOwner, ActivityExport.IImportView

        Private ReadOnly _pages As WizardFramework.WizardPageBase()

        Public Sub New(ByVal task As ImportModel.ContentSource, ByVal ParamArray pages As WizardFramework.WizardPageBase())
            Tasksettings = task
            _pages = pages
        End Sub

        Public Overrides Sub Initialize()
            For Each page As WizardFramework.WizardPageBase In _pages
                AddPage(page)
            Next
        End Sub

        Public Property Tasksettings As ImportModel.ContentSource Implements ImportModel.ITaskSettingsReceiver.Tasksettings

        Public Property Web As Global.RemoteSiteModel.SiteDataResult Implements ActivityExport.IImportView.Web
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
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim member As PropertyInfo = owner.GetType().GetProperty(name, flags)
        If member IsNot Nothing Then Return CType(member.GetValue(owner), T)
        Return CType(owner.GetType().GetField(name, flags).GetValue(owner), T)
    End Function

    ''' <summary>The wizard's form: it holds the task the pages edit, as TaskWizardForm does.</summary>
    Private NotInheritable Class WizardHost
        Inherits Form
        Implements ImportModel.TaskManagementMainForm

        Private ReadOnly _task As ImportModel.ContentSource

        Public Sub New(ByVal task As ImportModel.ContentSource)
            _task = task
        End Sub

        Public ReadOnly Property Tasksettings As ImportModel.ContentSource Implements ImportModel.TaskManagementMainForm.Tasksettings
            Get
                Return _task
            End Get
        End Property
    End Class

    ''' <summary>Shows the navigator's first page in the wizard form's panel, as TaskWizardForm does.</summary>
    Private Shared Function ShowWizard(ByVal navigator As PageNavigator) As Form
        Dim host As New WizardHost(navigator.Tasksettings)
        Dim panel As New Panel With {.Dock = DockStyle.Fill}
        host.Controls.Add(panel)
        host.Show()
        navigator.Initialize()
        navigator.PopulatePageContainerPanelControls(panel)
        Application.DoEvents()
        Return host
    End Function

    ''' <summary>
    ''' Shows the navigator's first page in TaskWizardForm's page panel, the form a wizard opened for an existing task
    ''' (TaskConfigurator, not a new task) – the form the destination page reads its session and credential from.
    ''' </summary>
    Private Shared Function ShowInTaskWizardForm(ByVal navigator As PageNavigator) As TaskWizard.TaskWizardForm
        Dim form As New TaskWizard.TaskWizardForm()
        form.WizardBaseObject = New TaskWizard.TaskConfigurator() With {.ISNewTask = False}
        navigator.Initialize()
        navigator.PopulatePageContainerPanelControls(Field(Of Panel)(form, "WizardPageContainerPanel"))
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Job 1/2, the destination (MainTaskPage's site page) of an edited task: it shows the task's site and its sign-in
    ''' (the logged-on user), and Next, with nothing changed, keeps the site as it was and hands the wizard's form the
    ''' logged-on user's credential.
    ''' </summary>
    <Fact>
    Public Sub SitePageKeepsAnEditedTasksSite()
        Dim siteUrl As String = "http://127.0.0.1:9/sites/importer"
        Dim task As New ImportModel.ContentSource("", TaskTypes.MigrationTask)
        task.Site.URL = siteUrl
        task.Site.UseCurrentlyLoggedOnUser = True

        Dim page As New App.Filters.WebProfilePage()
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Using form As TaskWizard.TaskWizardForm = ShowInTaskWizardForm(navigator)
            Assert.Equal(siteUrl, Field(Of ComboBox)(page, "URLComboBox").Text)
            Assert.Equal(Environment.UserDomainName & "\" & Environment.UserName, Field(Of ComboBox)(page, "ProfileList").Text)
            Assert.True(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Next))
            Assert.Same(System.Net.CredentialCache.DefaultNetworkCredentials, form.Credential)
        End Using

        Assert.Equal(siteUrl, task.Site.URL)
        Assert.True(task.Site.UseCurrentlyLoggedOnUser)
        Assert.False(task.Site.SaveCredentials)
    End Sub

    ''' <summary>
    ''' Job 1, a metadata-file task: the metadata page (DynamicTaskPage's first page) reads the task's metadata file,
    ''' checks it as a run reads it (View enabled), and Next writes the file and the chosen move of it back.
    ''' </summary>
    <Fact>
    Public Sub MetadataFilePageChecksTheFileAndKeepsTheMove()
        Dim metadataFile As String = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(metadataFile, "Path,Title" & Environment.NewLine & "C:\docs\a.txt,First" & Environment.NewLine)
        Dim target As String = Path.Combine(_root, "done")
        Dim task As New ImportModel.ContentSource("", TaskTypes.MetadataTask)
        task.MetadataFileName = metadataFile

        Dim page As New App.Filters.ExcelMetadataPage(False, "task")
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Using host As Form = ShowWizard(navigator)
            Assert.Equal(metadataFile, Field(Of TextBox)(page, "txtFileName").Text)
            Assert.True(Field(Of Button)(page, "cmdViewExtractedMetadata").Enabled)

            Field(Of RadioButton)(page, "MoveYes").Checked = True
            Field(Of ComboBox)(page, "cboFileOption").SelectedIndex = 1
            Field(Of TextBox)(page, "txtTargetLocation").Text = target
            Assert.True(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Next))
        End Using

        Dim reader As ImportModel.IPagewiseReader = task
        Assert.Equal(metadataFile, task.MetadataFileName)
        Assert.Equal(ImportModel.FileMoveConstants.MoveOptions.MetadataAndSourceFile, reader.MoveOption.MoveFilePost)
        Assert.Equal(target, reader.MoveOption.TargetLocation)
    End Sub

    ''' <summary>
    ''' The metadata page with a file that isn't there: the fetch fails, the file box gets the error mark (no message box
    ''' stops the wizard) and Next stays on the page, leaving the task's file as it was.
    ''' </summary>
    <Fact>
    Public Sub MetadataFilePageRefusesAMissingFile()
        Dim missing As String = Path.Combine(_root, "gone.csv")
        Dim task As New ImportModel.ContentSource("", TaskTypes.MetadataTask)
        task.MetadataFileName = missing

        Dim page As New App.Filters.ExcelMetadataPage(False, "task")
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Using host As Form = ShowWizard(navigator)
            Assert.False(Field(Of Button)(page, "cmdViewExtractedMetadata").Enabled)
            Assert.False(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Next))
            Assert.Same(page, navigator.CurrentPage)
            Assert.NotEqual("", Field(Of ErrorProvider)(page, "FormViewError").GetError(Field(Of TextBox)(page, "txtFileName")))
        End Using
        Assert.Equal(missing, task.MetadataFileName)
    End Sub

    ''' <summary>
    ''' The metadata page after a good fetch, its path then typed over with another file and not fetched again: Next
    ''' stays on the page (View is off until a fetch of the new path), and the task keeps the file it had.
    ''' </summary>
    <Fact>
    Public Sub MetadataFilePageRefusesAPathEditedAfterTheFetch()
        Dim metadataFile As String = Path.Combine(_root, "metadata.csv")
        File.WriteAllText(metadataFile, "Path,Title" & Environment.NewLine & "C:\docs\a.txt,First" & Environment.NewLine)
        Dim otherFile As String = Path.Combine(_root, "other.csv")
        File.WriteAllText(otherFile, "Path,Title" & Environment.NewLine & "C:\docs\b.txt,Second" & Environment.NewLine)
        Dim task As New ImportModel.ContentSource("", TaskTypes.MetadataTask)
        task.MetadataFileName = metadataFile

        Dim page As New App.Filters.ExcelMetadataPage(False, "task")
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Using host As Form = ShowWizard(navigator)
            Assert.True(Field(Of Button)(page, "cmdViewExtractedMetadata").Enabled)

            Field(Of TextBox)(page, "txtFileName").Text = otherFile
            Assert.False(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Next))
            Assert.Same(page, navigator.CurrentPage)
        End Using
        Assert.Equal(metadataFile, task.MetadataFileName)
    End Sub

    ''' <summary>
    ''' Job 6, filters and rules: the rule page (all four navigators add it) lists the task's file rule and, with
    ''' "don't apply" chosen, Next leaves the task's file and folder rules unapplied.
    ''' </summary>
    <Fact>
    Public Sub RulePageListsTheRulesAndKeepsTheChoice()
        Dim task As New ImportModel.ContentSource("", TaskTypes.MigrationTask)
        task.Rule.Rules.AddRule("Name contains report", "Name LIKE '%report%'")
        task.Rule.ApplyImportCondition = True
        task.FolderRule.ApplyImportCondition = True

        Dim page As New App.Filters.AdvancedFilterPage()
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Using host As Form = ShowWizard(navigator)
            Dim fileRules As ListBox = Field(Of ListBox)(page, "FileRuleListBox")
            Assert.Equal(1, fileRules.Items.Count)
            Assert.Equal("Name contains report", fileRules.Items(0).ToString())
            Assert.True(Field(Of RadioButton)(page, "ApplyRadioButton").Checked)
            Field(Of RadioButton)(page, "DontApplyRadioButton").Checked = True
            Assert.True(navigator.Navigate(Pelvera.DocKIT.PageNavigation.Next))
        End Using

        Assert.False(task.Rule.ApplyImportCondition)
        Assert.False(task.FolderRule.ApplyImportCondition)
        Assert.Equal("Name LIKE '%report%'", task.Rule.Rules.Rules()(0))
    End Sub

    ''' <summary>
    ''' Job 6, filters and rules: with rules applied, the rule page's file Conditions… opens the rule editor; a date field
    ''' gets the date picker and Between, a rule on a date added and OK put it into the page's list and the task's file rules.
    ''' </summary>
    <Fact>
    Public Sub RuleEditorAddsADateRuleToThePage()
        Dim task As New ImportModel.ContentSource("", TaskTypes.MigrationTask)
        Dim page As New App.Filters.AdvancedFilterPage()
        Dim navigator As New PageNavigator(task, page, New App.Filters.SettingsPage(task))
        Dim datePicked As Boolean = False
        Dim betweenOffered As Boolean = False
        Dim driven As Boolean = False
        Using host As Form = ShowWizard(navigator)
            Field(Of RadioButton)(page, "ApplyRadioButton").Checked = True
            Using answer As New Timer() With {.Interval = 100}
                AddHandler answer.Tick,
                    Sub()
                        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If TypeOf open Is SharePointConnection.RuleEditorForm AndAlso Not driven Then
                                driven = True
                                Dim fields As ComboBox = Field(Of ComboBox)(open, "FieldCombo")
                                Dim operators As ComboBox = Field(Of ComboBox)(open, "OperatorCombo")
                                Dim value As DateTimePicker = Field(Of DateTimePicker)(open, "ValueDate")
                                fields.SelectedItem = fields.Items.Cast(Of Object)().First(Function(item) item.ToString().StartsWith("Effective Date "))
                                GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fields, New Object() {EventArgs.Empty})
                                datePicked = value.Visible AndAlso Not Field(Of TextBox)(open, "ValueText").Visible
                                betweenOffered = operators.Items.Contains(SharePointConnection.FilterConstants.Between)
                                operators.SelectedItem = SharePointConnection.FilterConstants.Greater
                                value.Value = New DateTime(2026, 1, 31)
                                Field(Of Button)(open, "AndToFilterButton").PerformClick()
                                Field(Of Button)(open, "OKButton").PerformClick()
                            ElseIf open.GetType().Name = "MessageBoxForm" OrElse TypeOf open Is SharePointConnection.RuleEditorForm Then
                                open.Close()
                            End If
                        Next
                    End Sub
                answer.Start()
                Field(Of Button)(page, "FileCondition").PerformClick()
            End Using
            Assert.True(datePicked)
            Assert.True(betweenOffered)
            Dim fileRules As ListBox = Field(Of ListBox)(page, "FileRuleListBox")
            Assert.Equal(1, fileRules.Items.Count)
            Assert.Contains("Effective Date", fileRules.Items(0).ToString())
        End Using

        Dim rule As String = Assert.Single(task.Rule.Rules.Rules())
        Assert.Contains("Effective Date", rule)
        Assert.Contains("01/31/2026", rule)
    End Sub

End Class
